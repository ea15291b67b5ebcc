' Loads, saves and deletes a journal voucher that carries TDS and GST amounts. It keeps one header
' row in T_JV_GST in step with ledger rows in TABLE_TRANDATA and an optional row in T_TDS_BOOK.
' SaveDataObj copies an Obj_T_Jv_Tds_entry onto a header DataRow and settles the entry number. It
' then builds the TDS row and a set of mirrored debit/credit ledger rows in memory, and only
' afterwards hands all three tables to SaveFinal_ROLL, which writes them inside one SQL
' transaction. Ledger and TDS rows carry sp_type 1JVGST and the header's entry number, and the
' rewrite on save and DataDelete_ROLL use those two values to find them again.
Option Strict Off
Option Explicit On
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils
Imports SybeLor.DataAccess
Imports EltaNex
Namespace BusinessLogic
''' <summary>
''' The only instance state is the DataAccess field, the two remark fields and TCurEntNo; saves and
''' deletes open their own SqlConnection on each call.
''' </summary>
Public Class BLogic_T_Jv_Tds_entry


#Region " Class Members "

    ''' <summary>
    ''' Used only by GetDataObj; SaveDataObj declares a local variable of the same name that hides
    ''' this field and creates its own DataAccess.
    ''' </summary>
    Private Obj_DataAccess As DataAccess
    ''' <summary>
    ''' Header table written by SaveDataObj and the first table cleared by DataDelete_ROLL.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_JV_GST"
    ''' <summary>
    ''' Bill detail table; this class only deletes from it, in DataDelete_ROLL, by entry number.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_JV_GST_BILL"
    Private Shared ReadOnly TABLE_VW_NAME As String = "VW_T_JV_GST"
    ''' <summary>
    ''' TDS book; its rows point back to the header through XX_ENT, while its own ENT_NO is numbered
    ''' separately from GetMaxID on this table.
    ''' </summary>
    Private Shared ReadOnly TABLE_TDS_NAME As String = "T_TDS_BOOK"
    ''' <summary>
    ''' sp_type tag written on every ledger and TDS row built here; each delete uses it to limit
    ''' itself to rows of this voucher type, and it also filters t_cash_rpd when the pend flag is
    ''' worked out.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1JVGST"
    ''' <summary>
    ''' tr_type for the TDS, GST and round-off ledger rows; the two main ledger rows use the
    ''' voucher's own V_TYPE instead.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "JVGST"
    ''' <summary>
    ''' Ledger remarks shared between steps of SaveDataObj: REMARK_1 clipped to 50 characters, and
    ''' the note adjustment bill number; their order on each ledger row depends on P_Exp_Income.
    ''' </summary>
    Private T_TranData_REMARK_1 As String
    Private T_TranData_REMARK_2 As String
    ''' <summary>
    ''' Entry number of the header after the last SaveDataObj call. It is set once the header is
    ''' prepared and before the ledger rows are built, so it still holds the number if a later step
    ''' fails.
    ''' </summary>
    Public TCurEntNo As Integer

#End Region

#Region " New Method "

    ''' <summary>
    ''' Creates the DataAccess used by GetDataObj.
    ''' </summary>
    Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

#End Region

#Region " Get Obj Method "

    ''' <summary>
    ''' Runs the query through the field DataAccess and maps only the first returned row onto a new
    ''' object, returning Nothing when no row comes back. The result must contain every column read
    ''' below, including DR_NAME, CR_NAME, TDS_NAME and GST_TYPE_AC, which SaveDataObj never writes,
    ''' or the DataRow indexer throws.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Jv_Tds_entry

        Dim TableData As New DataTable
        TableData = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim objAddress As New Obj_T_Jv_Tds_entry()
        If TableData.Rows.Count > 0 Then
            objAddress.T_CO_PATH = TableData.Rows(0)("CO_PATH").ToString()
            ' Numeric columns go through ToString then Val, so a DBNull or empty value becomes 0
            ' instead of throwing; Val also stops at the first character it cannot read, so text
            ' such as 12abc gives 12.
            objAddress.T_ENT_NO = Val(TableData.Rows(0)("ENT_NO").ToString())
            objAddress.T_V_TYPE = TableData.Rows(0)("V_TYPE").ToString()
            objAddress.T_VOU_NO = TableData.Rows(0)("VOU_NO").ToString()
            objAddress.T_ENT_DATE = TableData.Rows(0)("ENT_DATE").ToString()
            objAddress.T_DR_CODE = Val(TableData.Rows(0)("DR_CODE").ToString())
            objAddress.T_CR_CODE = Val(TableData.Rows(0)("CR_CODE").ToString())
            objAddress.T_DR_AMOUNT = TableData.Rows(0)("DR_AMOUNT").ToString()
            objAddress.T_CR_AMOUNT = TableData.Rows(0)("CR_AMOUNT").ToString()
            objAddress.T_REMARK_1 = TableData.Rows(0)("REMARK_1").ToString()
            objAddress.T_REMARK_2 = TableData.Rows(0)("REMARK_2").ToString()
            objAddress.T_CHEQUE_NO = TableData.Rows(0)("CHEQUE_NO").ToString()
            objAddress.T_TDS_CODE = Val(TableData.Rows(0)("TDS_CODE").ToString())
            objAddress.T_TDS_PER = Val(TableData.Rows(0)("TDS_PER").ToString())
            objAddress.T_TDS_AMT = Val(TableData.Rows(0)("TDS_AMT").ToString())
            objAddress.T_TDS_REMARK = TableData.Rows(0)("TDS_REMARK").ToString()

            objAddress.T_GST_CODE = Val(TableData.Rows(0)("GST_CODE").ToString())
            objAddress.T_SGST_PER = Val(TableData.Rows(0)("SGST_PER").ToString())
            objAddress.T_SGST_AMT = Val(TableData.Rows(0)("SGST_AMT").ToString())
            objAddress.T_CGST_PER = Val(TableData.Rows(0)("CGST_PER").ToString())
            objAddress.T_CGST_AMT = Val(TableData.Rows(0)("CGST_AMT").ToString())
            objAddress.T_IGST_PER = Val(TableData.Rows(0)("IGST_PER").ToString())
            objAddress.T_IGST_AMT = Val(TableData.Rows(0)("IGST_AMT").ToString())
            objAddress.T_TOTGST_PER = Val(TableData.Rows(0)("TOTGST_PER").ToString())

            objAddress.T_TOTGST_AMT = Val(TableData.Rows(0)("TOTGST_AMT").ToString())
            objAddress.T_NET_AMOUNT = Val(TableData.Rows(0)("NET_AMOUNT").ToString())
            objAddress.T_NCBILL_NO = TableData.Rows(0)("NCBILL_NO").ToString()
            objAddress.T_RVRS_CHRG_YN = TableData.Rows(0)("RVRS_CHRG_YN").ToString()
            objAddress.T_RVRS_CHRG_AMT = Val(TableData.Rows(0)("RVRS_CHRG_AMT").ToString())
            objAddress.T_FINAL_AMT = Val(TableData.Rows(0)("FINAL_AMT").ToString())
            ' The GST_TYPE column is loaded into T_ITC_GST_TYPE, and SaveDataObj writes that
            ' property back to the same column.
            objAddress.T_ITC_GST_TYPE = TableData.Rows(0)("GST_TYPE").ToString()
            objAddress.T_HSN_CODE = TableData.Rows(0)("HSN_CODE").ToString()
            objAddress.T_EXP_INC = TableData.Rows(0)("EXP_INC").ToString()
            objAddress.T_ROUND_OFF = Val(TableData.Rows(0)("ROUND_OFF").ToString())
            objAddress.T_OPEN_CLOSE = TableData.Rows(0)("open_close").ToString()
            objAddress.T_NOTE_ADJ_BILLNO = TableData.Rows(0)("NOTE_ADJ_BILLNO").ToString()
            objAddress.T_TO_ADJUSTED_ENTNO = TableData.Rows(0)("TO_ADJUSTED_ENTNO").ToString()
            objAddress.T_SL_PU = TableData.Rows(0)("SL_PU").ToString()
            objAddress.T_Reason_IssNote = TableData.Rows(0)("Reason_IssNote").ToString()
            objAddress.T_BILL_DATE = TableData.Rows(0)("BILL_DATE").ToString()
            objAddress.T_QUC = TableData.Rows(0)("Quc").ToString()
            objAddress.T_PARTY_VNO = TableData.Rows(0)("PARTY_VNO").ToString()
            objAddress.T_PARTY_VDT = TableData.Rows(0)("PARTY_VDT").ToString()
            objAddress.T_TDS_DATE = TableData.Rows(0)("TDS_DATE").ToString()

            objAddress.T_DR_NAME = TableData.Rows(0)("DR_NAME").ToString()
            objAddress.T_CR_NAME = TableData.Rows(0)("CR_NAME").ToString()
            objAddress.T_TDS_NAME = TableData.Rows(0)("TDS_NAME").ToString()
            objAddress.T_GST_TYPE_AC = TableData.Rows(0)("GST_TYPE_AC").ToString()

            objAddress.T_A2_BILLNO = TableData.Rows(0)("A2_BILLNO").ToString()
        Else
            ' Callers must check for Nothing before using the result.
            objAddress = Nothing
        End If
        Return objAddress
    End Function


#End Region

#Region " PutDataObjToBox Method "


#End Region

#Region " SaveDataObj Method "

    Public Function SaveDataObj(ByVal objAddress As Obj_T_Jv_Tds_entry, _
                                ByVal P_BtnClick As Integer, _
                                ByVal P_Exp_Income As String, _
                                ByVal P_Sl_Pu As String) As Integer
        Dim Dt_Main_Table As DataTable
        Dim Dr As DataRow
        ' Local DataAccess that hides the class field; it is created fresh inside the first Try.
        Dim Obj_DataAccess As DataAccess = Nothing
        Dim DaTa As DataTable
        Dim Dt_tran_Data As DataTable
        Dim Dt_Tds_Table As DataTable
        Dim Dr1 As DataRow
        Dim TDr As DataRow
        Dim CurEntNo As Integer
        Dim HasErr As Boolean
        Dim Tcbj As String
        Dim Obj_TdsBook As Obj_T_Tds_Book

        Dim TRound_off As Decimal
        Dim TNetAmt As Decimal
        Dim TDiff_Tds_Amt As Decimal

        Try
            Obj_DataAccess = New DataAccess()
            ' A non-zero entry number means the header already exists and its row is edited in
            ' place; zero means a new row built from the table's schema.
            If objAddress.T_ENT_NO <> 0 Then
                Dt_Main_Table = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString())
                If Dt_Main_Table Is Nothing OrElse Dt_Main_Table.Rows.Count = 0 Then
                    ' -1 tells the caller the entry to update was not found, distinct from the 0
                    ' used for errors.
                    Return -1
                End If
                Dr = Dt_Main_Table.Rows(0)
            Else
                Dt_Main_Table = Obj_DataAccess.GetSchema(TABLE_NAME)
                Dr = Dt_Main_Table.NewRow()
            End If
            ' ccc_co_path and ccc_co_code are set outside this class and are written on every
            ' header, TDS and ledger row built here.
            Dr("CO_PATH") = ccc_co_path
            Dr("CO_CODE") = ccc_co_code

            ' For a new entry this writes 0 for now; the real number is set below once GetMaxID
            ' has been read.
            Dr("ENT_NO") = objAddress.T_ENT_NO
            Dr("V_TYPE") = objAddress.T_V_TYPE
            Dr("VOU_NO") = objAddress.T_VOU_NO
            Dr("ENT_DATE") = objAddress.T_ENT_DATE
            Dr("CHEQUE_NO") = objAddress.T_CHEQUE_NO
            Dr("DR_CODE") = objAddress.T_DR_CODE
            Dr("CR_CODE") = objAddress.T_CR_CODE

            Dr("DR_AMOUNT") = objAddress.T_DR_AMOUNT
            Dr("CR_AMOUNT") = objAddress.T_CR_AMOUNT
            Dr("REMARK_1") = objAddress.T_REMARK_1
            Dr("REMARK_2") = objAddress.T_REMARK_2
            Dr("TDS_CODE") = objAddress.T_TDS_CODE
            Dr("TDS_PER") = objAddress.T_TDS_PER
            Dr("TDS_AMT") = objAddress.T_TDS_AMT
            Dr("TDS_REMARK") = objAddress.T_TDS_REMARK
            Dr("GST_CODE") = objAddress.T_GST_CODE
            Dr("SGST_PER") = objAddress.T_SGST_PER
            Dr("SGST_AMT") = objAddress.T_SGST_AMT
            Dr("CGST_PER") = objAddress.T_CGST_PER
            Dr("CGST_AMT") = objAddress.T_CGST_AMT
            Dr("IGST_PER") = objAddress.T_IGST_PER
            Dr("IGST_AMT") = objAddress.T_IGST_AMT
            ' The total percentage is recomputed from the three parts instead of taken from
            ' T_TOTGST_PER, so 9 + 9 + 0 stores 18 whatever the object held.
            Dr("TOTGST_PER") = objAddress.T_SGST_PER + objAddress.T_CGST_PER + objAddress.T_IGST_PER
            Dr("TOTGST_AMT") = objAddress.T_TOTGST_AMT
            Dr("NET_AMOUNT") = objAddress.T_NET_AMOUNT
            Dr("NCBILL_NO") = objAddress.T_NCBILL_NO
            Dr("RVRS_CHRG_YN") = objAddress.T_RVRS_CHRG_YN
            Dr("RVRS_CHRG_AMT") = objAddress.T_RVRS_CHRG_AMT
            Dr("FINAL_AMT") = objAddress.T_FINAL_AMT
            Dr("ROUND_OFF") = objAddress.T_ROUND_OFF
            Dr("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            Dr("NOTE_ADJ_BILLNO") = objAddress.T_NOTE_ADJ_BILLNO
            Dr("TO_ADJUSTED_ENTNO") = objAddress.T_TO_ADJUSTED_ENTNO
            Dr("GST_TYPE") = objAddress.T_ITC_GST_TYPE
            Dr("HSN_CODE") = objAddress.T_HSN_CODE
            Dr("EXP_INC") = objAddress.T_EXP_INC
            Dr("SL_PU") = objAddress.T_SL_PU
            Dr("Reason_IssNote") = objAddress.T_Reason_IssNote
            Dr("BILL_DATE") = objAddress.T_BILL_DATE
            Dr("TY_CODE") = objAddress.T_TY_CODE
            Dr("A2_BILLNO") = objAddress.T_A2_BILLNO
            Dr("Quc") = objAddress.T_QUC
            Dr("PARTY_VNO") = objAddress.T_PARTY_VNO
            Dr("PARTY_VDT") = objAddress.T_PARTY_VDT
            Dr("TDS_DATE") = objAddress.T_TDS_DATE

            ' Ledger remarks are limited to 50 characters: a 60-character remark keeps its first
            ' 50, and one of 50 or fewer is kept whole.
            If objAddress.T_REMARK_1.ToString.Length >= 50 Then
                T_TranData_REMARK_1 = objAddress.T_REMARK_1.ToString.Substring(0, 50).ToString()
            Else
                T_TranData_REMARK_1 = objAddress.T_REMARK_1
            End If
            T_TranData_REMARK_2 = objAddress.T_NOTE_ADJ_BILLNO
            ' A new entry takes the GetMaxID value plus one, so 41 gives 42, and only then is the
            ' row added so the adapter will insert it; an edited row is already in its table and
            ' is updated. T_ENT_NO on the object keeps the GetMaxID value itself, so CurEntNo is
            ' the number every later row uses.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                Dr("ENT_NO") = objAddress.T_ENT_NO + 1
                CurEntNo = objAddress.T_ENT_NO + 1
                Dt_Main_Table.Rows.Add(Dr)
            Else
                CurEntNo = objAddress.T_ENT_NO
            End If
        Catch ex As Exception
            ' A failure while filling the header shows the message and returns 0 before anything
            ' is written.
            MsgBox(ex.Message)
            Return 0
        End Try
        TCurEntNo = CurEntNo
        ' pend flag for E rows: it stays P unless this entry's cash adjustments add up exactly to
        ' the debit amount, then it becomes C. Adjust totals of 1000 with 0 discount and DR_AMOUNT
        ' 1000 give C; a DR_AMOUNT of 900 gives P.
        Tcbj = "P"
        DaTa = New DataTable
        ' The sums cover only t_cash_rpd rows with this company path, this sp_type, this entry and
        ' new = N. With no such rows SUM yields NULL, which ToString and Val turn into 0, so a
        ' zero debit amount also gives C.
        DaTa = Obj_DataAccess.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path='" & ccc_co_path & "' and sp_type = '" & TABLE_SPTYPE & "' and xx_ent = " & CurEntNo & " and new='N'", Nothing)
        If DaTa.Rows.Count > 0 Then
            If objAddress.T_DR_AMOUNT = Val(DaTa.Rows(0)("Adjust_Amt").ToString()) Then
                Tcbj = "C"
            End If
        End If
        DaTa = Nothing

        'from here tds 
        Dt_Tds_Table = Nothing
        Obj_TdsBook = New Obj_T_Tds_Book

        ' A TDS book row is only built for E or C with a non-zero TDS amount; otherwise
        ' Dt_Tds_Table stays Nothing and SaveFinal_ROLL skips that table.
        If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
            '------------------if tds applicable----
            If objAddress.T_TDS_AMT <> 0 Then
                Dt_Tds_Table = Nothing
                Dim TTdsEntNo As Integer = 0
                Dim TdsSraNo As Integer = 0
                Try
                    Dt_Tds_Table = Obj_DataAccess.GetSchema(TABLE_TDS_NAME)
                    ' With P_BtnClick 2 the stored TDS row for this entry, found by XX_ENT and
                    ' sp_type, is reused and updated in place, keeping its ENT_NO and SRAL_NO. If
                    ' none exists, or for any other button value, a new row is prepared.
                    If P_BtnClick = 2 Then
                        ' The literal here is the same text as TABLE_SPTYPE.
                        Dt_Tds_Table = Obj_DataAccess.GetRecordsByQuery(TABLE_TDS_NAME, "XX_ENT = " & CurEntNo & " and sp_type = '" & "1JVGST" & "'")
                        If Dt_Tds_Table Is Nothing OrElse Dt_Tds_Table.Rows.Count = 0 Then
                            Dt_Tds_Table = Obj_DataAccess.GetSchema(TABLE_TDS_NAME)
                            TDr = Dt_Tds_Table.NewRow()
                            TTdsEntNo = 0
                            ' A new row's SRAL_NO is the GetMaxID value plus one; its ENT_NO is
                            ' fetched the same way just before the row is added.
                            TdsSraNo = Obj_DataAccess.GetMaxID(TABLE_TDS_NAME, "SRAL_NO")
                            TdsSraNo = TdsSraNo + 1
                        Else
                            TDr = Dt_Tds_Table.Rows(0)
                            TTdsEntNo = Dt_Tds_Table.Rows(0)("ENT_NO")
                        End If
                    Else
                        Dt_Tds_Table = Obj_DataAccess.GetSchema(TABLE_TDS_NAME)
                        TDr = Dt_Tds_Table.NewRow()
                        TTdsEntNo = 0
                        TdsSraNo = Obj_DataAccess.GetMaxID(TABLE_TDS_NAME, "SRAL_NO")
                        TdsSraNo = TdsSraNo + 1
                    End If

                    TDr("CO_PATH") = ccc_co_path
                    TDr("CO_CODE") = ccc_co_code
                    ' 0 marks a new row and is replaced below; an existing row just gets its own
                    ' number written back.
                    TDr("ENT_NO") = TTdsEntNo
                    If TTdsEntNo = 0 Then TDr("SRAL_NO") = TdsSraNo
                    TDr("ENT_DATE") = objAddress.T_TDS_DATE
                    TDr("AC_CODE") = objAddress.T_CR_CODE
                    TDr("HD_CODE") = objAddress.T_TDS_CODE
                    ' The TDS base is the full debit amount, and the surcharge and education parts
                    ' are always written as zero.
                    TDr("AMOUNT") = objAddress.T_DR_AMOUNT
                    TDr("TDS_P") = objAddress.T_TDS_PER
                    TDr("SUR_P") = 0.0
                    TDr("EDU_P") = 0.0
                    TDr("TDS_A") = objAddress.T_TDS_AMT
                    TDr("SUR_A") = 0.0
                    TDr("EDU_A") = 0.0
                    TDr("TDS_PER") = objAddress.T_TDS_PER
                    TDr("TDS_AMT") = objAddress.T_TDS_AMT
                    ' XX_ENT links the TDS row to the header's entry number; the rewrite and
                    ' delete code find it by this field together with sp_type.
                    TDr("XX_ENT") = CurEntNo
                    TDr("SP_TYPE") = TABLE_SPTYPE
                    TDr("NCBILL_NO") = objAddress.T_NCBILL_NO
                    TDr("REMARK_1") = ""
                    TDr("CHALLAN_CP") = "C"
                    ' Only when P_BtnClick is 1 are the challan fields cleared and the pay and
                    ' create dates set to the TDS date; with 2 a reused row keeps its stored
                    ' values for these fields.
                    If P_BtnClick = 1 Then
                        TDr("CHQ_DDNO") = ""
                        TDr("BSR_CODE") = ""
                        TDr("TRNS_VOU") = ""
                        TDr("TAX_CD") = ""
                        TDr("PAY_DATE") = objAddress.T_TDS_DATE
                        TDr("CRT_DT") = objAddress.T_TDS_DATE
                    End If
                    ' A new row gets ENT_NO as GetMaxID plus one and is added so the adapter
                    ' inserts it; a reused row is already in its table and is updated.
                    If TTdsEntNo = 0 Then
                        TTdsEntNo = Obj_DataAccess.GetMaxID(TABLE_TDS_NAME, "ENT_NO")
                        TDr("ENT_NO") = TTdsEntNo + 1
                        Dt_Tds_Table.Rows.Add(TDr)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                    ' Returning here also means the header prepared above is never saved.
                    Return 0
                End Try
            End If
        End If
        '--------------------Tds table ends--------------------------


        'From Hereon the Calculation for Round_Of The Entries Begin
        TRound_off = 0.0
        TNetAmt = 0.0

        ' TInvDate and TRoundOffDt are set outside this class. From TRoundOffDt onward the stored
        ' round-off is split out: NET 1000.40 with ROUND_OFF 0.40 gives TNetAmt 1000.00 plus a
        ' separate 0.40 row. For earlier dates TRound_off is 0, the whole net amount stays in
        ' TNetAmt and no round-off row is written.
        TInvDate = objAddress.T_ENT_DATE
        If Not TInvDate < TRoundOffDt Then
            TRound_off = Val(objAddress.T_ROUND_OFF)
            TNetAmt = Val(objAddress.T_NET_AMOUNT) - TRound_off
        Else
            TRound_off = 0.0
            TNetAmt = Val(objAddress.T_NET_AMOUNT)
        End If
        'From Hereon the Calculation for Round_Of box values is over
        Dt_tran_Data = Nothing
        Try
            ' Every ledger row is a new row on an empty schema table; for an edit, SaveFinal_ROLL
            ' deletes the stored ones before these are inserted.
            Dt_tran_Data = Obj_DataAccess.GetSchema(TABLE_TRANDATA)

            ' Row sr_no 0 is posted with tr_code as the debit account and ac_code as the credit
            ' account; row sr_no 1 mirrors it with the codes swapped.
            Dr1 = Dt_tran_Data.NewRow()
            Dr1("co_path") = ccc_co_path
            Dr1("co_code") = ccc_co_code
            Dr1("ent_no") = CurEntNo
            Dr1("ent_date") = objAddress.T_ENT_DATE
            Dr1("tr_type") = objAddress.T_V_TYPE
            Dr1("sr_no") = 0
            Dr1("ncbill_no") = objAddress.T_NCBILL_NO
            Dr1("tr_code") = objAddress.T_DR_CODE
            Dr1("ac_code") = objAddress.T_CR_CODE

            If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                Dr1("dr_amount") = 0.0
                Dr1("cr_amount") = objAddress.T_NET_AMOUNT
            End If
            If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                Dr1("dr_amount") = objAddress.T_NET_AMOUNT
                Dr1("cr_amount") = 0.0
            End If
            ' Only E puts the clipped remark first and the note bill number second; every other
            ' value swaps them.
            If P_Exp_Income = "E" Then  '------------------if tds applicable----
                Dr1("remark_1") = T_TranData_REMARK_1
                Dr1("remark_2") = T_TranData_REMARK_2
            Else
                Dr1("remark_1") = T_TranData_REMARK_2
                Dr1("remark_2") = T_TranData_REMARK_1
            End If
            Dr1("sp_type") = TABLE_SPTYPE
            Dr1("chq_dd_no") = objAddress.T_CHEQUE_NO
            ' E rows get cbj TABLE_PU and the pend flag from above; other types get acc_pay from
            ' T_ACC_BILL with blank cbj and pend.
            If P_Exp_Income = "E" Then  '------------------if tds applicable----
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = Tcbj
            Else
                Dr1("acc_pay") = objAddress.T_ACC_BILL
                Dr1("cbj") = ""
                Dr1("pend") = ""
            End If
            ' Val reads E as an exponent, so 1E3 would become 1000; bill numbers containing E or e
            ' are stored as 0 instead. Others store Val of the text, so A12 gives 0 and 12A gives
            ' 12.
            If objAddress.T_NCBILL_NO.ToString.Contains("E") Or objAddress.T_NCBILL_NO.ToString.Contains("e") Then
                Dr1("bill_no") = 0
            Else
                Dr1("bill_no") = Val(objAddress.T_NCBILL_NO)
            End If
            Dr1("chq_sele") = 0
            Dr1("cr_amt") = 0
            Dr1("db_amt") = 0
            Dr1("chq_code") = 0
            Dr1("cb_ent") = 0
            Dr1("tik_un") = 0
            Dr1("tds_amt") = objAddress.T_TDS_AMT
            ' sral_no carries the voucher number on both main rows.
            Dr1("sral_no") = objAddress.T_VOU_NO
            Dt_tran_Data.Rows.Add(Dr1)


            ' Mirror of the row above, with account codes swapped and the amount on the opposite
            ' side. It uses TNetAmt, so the round-off row can make up the difference.
            Dr1 = Dt_tran_Data.NewRow()
            Dr1("co_path") = ccc_co_path
            Dr1("co_code") = ccc_co_code
            Dr1("ent_no") = CurEntNo
            Dr1("ent_date") = objAddress.T_ENT_DATE
            Dr1("tr_type") = objAddress.T_V_TYPE
            Dr1("sr_no") = 1
            Dr1("ncbill_no") = objAddress.T_NCBILL_NO
            Dr1("tr_code") = objAddress.T_CR_CODE
            Dr1("ac_code") = objAddress.T_DR_CODE

            If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                Dr1("dr_amount") = TNetAmt
                Dr1("cr_amount") = 0.0
            End If
            If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                Dr1("dr_amount") = 0.0
                Dr1("cr_amount") = TNetAmt
            End If
            If P_Exp_Income = "E" Then  '------------------if tds applicable----
                Dr1("remark_1") = T_TranData_REMARK_1
                Dr1("remark_2") = T_TranData_REMARK_2
            Else
                Dr1("remark_1") = T_TranData_REMARK_2
                Dr1("remark_2") = T_TranData_REMARK_1
            End If
            Dr1("sp_type") = TABLE_SPTYPE
            Dr1("chq_dd_no") = objAddress.T_CHEQUE_NO
            If P_Exp_Income = "E" Then  '------------------if tds applicable----
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = Tcbj
            Else
                Dr1("acc_pay") = objAddress.T_ACC_BILL
                Dr1("cbj") = ""
                Dr1("pend") = ""
            End If
            If objAddress.T_NCBILL_NO.ToString.Contains("E") Or objAddress.T_NCBILL_NO.ToString.Contains("e") Then
                Dr1("bill_no") = 0
            Else
                Dr1("bill_no") = Val(objAddress.T_NCBILL_NO)
            End If
            Dr1("chq_sele") = 0
            Dr1("cr_amt") = 0
            Dr1("db_amt") = 0
            Dr1("chq_code") = 0
            Dr1("cb_ent") = 0
            Dr1("tik_un") = 0
            Dr1("tds_amt") = objAddress.T_TDS_AMT
            Dr1("sral_no") = objAddress.T_VOU_NO
            Dt_tran_Data.Rows.Add(Dr1)

            'from here GST Amount Jv entry 

            Dim ParCode As Integer


            ' ParCode picks the TDS posting direction: 1 for S or P combined with D, and for any
            ' P_Sl_Pu of I; every other mix, such as P with E, gives 2.
            If P_Sl_Pu = "S" And P_Exp_Income = "D" Then
                ParCode = 1
            ElseIf P_Sl_Pu = "P" And P_Exp_Income = "D" Then
                ParCode = 1
            ElseIf P_Sl_Pu = "I" Then
                ParCode = 1
            Else
                ParCode = 2
            End If


            ' Also passed to SaveFinal_ROLL, where 0 causes the stored TDS rows of an edited entry
            ' to be deleted.
            TDiff_Tds_Amt = objAddress.T_TDS_AMT

            'For Tds purpose
            If TDiff_Tds_Amt <> 0 Then
                ' Rows 21 and 22 are a mirrored pair between the credit account and the TDS
                ' account, dated with T_TDS_DATE. ParCode 1 debits row 21 and credits row 22, and
                ' ParCode 2 does the reverse. Both rows carry the voucher number as ncbill_no and
                ' bill_no.
                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_TDS_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 21
                Dr1("tr_code") = objAddress.T_CR_CODE
                Dr1("ac_code") = objAddress.T_TDS_CODE
                If ParCode = 1 Then
                    Dr1("dr_amount") = TDiff_Tds_Amt
                    Dr1("cr_amount") = 0.0
                Else
                    Dr1("dr_amount") = 0.0
                    Dr1("cr_amount") = TDiff_Tds_Amt
                End If
                ' TDS rows take REMARK_2 as it stands, without the 50-character clip used on the
                ' main rows.
                Dr1("remark_1") = objAddress.T_REMARK_2
                Dr1("remark_2") = ""
                '---Statndard--
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)

                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_TDS_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 22
                Dr1("tr_code") = objAddress.T_TDS_CODE
                Dr1("ac_code") = objAddress.T_CR_CODE

                If ParCode = 1 Then
                    Dr1("dr_amount") = 0.0
                    Dr1("cr_amount") = TDiff_Tds_Amt
                Else
                    Dr1("dr_amount") = TDiff_Tds_Amt
                    Dr1("cr_amount") = 0.0
                End If
                Dr1("remark_1") = objAddress.T_REMARK_2
                Dr1("remark_2") = ""
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)
            End If
            'for tds

            'For Gst 
            Dim GsTotAmt As Decimal = 0.0
            Dim GsSgstAmt As Decimal = 0.0
            Dim GsCgstAmt As Decimal = 0.0
            Dim GsIgstAmt As Decimal = 0.0
            GsTotAmt = objAddress.T_SGST_AMT + objAddress.T_CGST_AMT + objAddress.T_IGST_AMT
            GsSgstAmt = objAddress.T_SGST_AMT
            GsCgstAmt = objAddress.T_CGST_AMT
            GsIgstAmt = objAddress.T_IGST_AMT

            '========== IGST =============
            If GsIgstAmt <> 0 Then
                ' IGST pair, sr_no 11 and 12. Without reverse charge the amount moves between
                ' fixed account 77 and the debit account; with T_RVRS_CHRG_YN exactly Yes it moves
                ' between fixed accounts 78 and 79 instead. Row 12 repeats row 11 with codes and
                ' sides swapped.
                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_ENT_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 11
                ' The test is for the exact text Yes; any other value, including yes, takes the
                ' branch without reverse charge.
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                        Dr1("tr_code") = 79
                        Dr1("ac_code") = 78
                    Else
                        Dr1("tr_code") = 78
                        Dr1("ac_code") = 79
                    End If
                Else
                    Dr1("tr_code") = 77
                    Dr1("ac_code") = objAddress.T_DR_CODE
                End If

                If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = GsIgstAmt
                        Dr1("cr_amount") = 0.0
                    Else
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsIgstAmt
                    End If
                End If
                If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsIgstAmt
                    Else
                        Dr1("dr_amount") = GsIgstAmt
                        Dr1("cr_amount") = 0.0
                    End If
                End If
                ' GST and round-off remarks are the trimmed debit name, the text BlNo. and the
                ' trimmed bill number.
                Dr1("remark_1") = objAddress.T_DR_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr1("remark_2") = ""
                '---Statndard--
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)

                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_ENT_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 12
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                        Dr1("tr_code") = 78
                        Dr1("ac_code") = 79
                    Else
                        Dr1("tr_code") = 79
                        Dr1("ac_code") = 78
                    End If
                Else
                    Dr1("tr_code") = objAddress.T_DR_CODE
                    Dr1("ac_code") = 77
                End If
                If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsIgstAmt
                    Else
                        Dr1("dr_amount") = GsIgstAmt
                        Dr1("cr_amount") = 0.0
                    End If
                End If
                If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = GsIgstAmt
                        Dr1("cr_amount") = 0.0
                    Else
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsIgstAmt
                    End If
                End If
                Dr1("remark_1") = objAddress.T_DR_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr1("remark_2") = ""
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)
            End If

            '========== SGST =============
            If GsSgstAmt <> 0 Then
                ' The SGST pair uses fixed account 71, or 72 and 73 with reverse charge, under the
                ' same sr_no 11 and 12 as IGST. An entry with both taxes therefore holds two rows
                ' of each number, told apart by their account codes.
                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_ENT_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 11
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    If P_Exp_Income = "E" Or P_Exp_Income = "C" Then '------------------if tds applicable----
                        Dr1("tr_code") = 73
                        Dr1("ac_code") = 72
                    Else
                        Dr1("tr_code") = 72
                        Dr1("ac_code") = 73
                    End If
                Else
                    Dr1("tr_code") = 71
                    Dr1("ac_code") = objAddress.T_DR_CODE
                End If

                If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsSgstAmt
                    Else
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsSgstAmt
                    End If
                End If
                If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsSgstAmt
                    Else
                        Dr1("dr_amount") = GsSgstAmt
                        Dr1("cr_amount") = 0.0
                    End If
                End If
                Dr1("remark_1") = objAddress.T_DR_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr1("remark_2") = ""
                '---Statndard--
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)

                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_ENT_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 12
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                        Dr1("tr_code") = 72
                        Dr1("ac_code") = 73
                    Else
                        Dr1("tr_code") = 73
                        Dr1("ac_code") = 72
                    End If
                Else
                    Dr1("tr_code") = objAddress.T_DR_CODE
                    Dr1("ac_code") = 71
                End If
                If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = GsSgstAmt
                        Dr1("cr_amount") = 0.0
                    Else
                        Dr1("dr_amount") = GsSgstAmt
                        Dr1("cr_amount") = 0.0
                    End If
                End If
                If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = GsSgstAmt
                        Dr1("cr_amount") = 0.0
                    Else
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsSgstAmt
                    End If
                End If
                Dr1("remark_1") = objAddress.T_DR_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr1("remark_2") = ""
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)

                '========== CGST =============
                Dr1 = Dt_tran_Data.NewRow()
                ' The CGST pair, sr_no 13 and 14, uses account 74, or 75 and 76 with reverse
                ' charge. It sits inside the SGST block, so it is only written when the SGST
                ' amount is non-zero.
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_ENT_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 13
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                        Dr1("tr_code") = 76
                        Dr1("ac_code") = 75
                    Else
                        Dr1("tr_code") = 75
                        Dr1("ac_code") = 76
                    End If
                Else
                    Dr1("tr_code") = 74
                    Dr1("ac_code") = objAddress.T_DR_CODE
                End If

                If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsCgstAmt
                    Else
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsCgstAmt
                    End If
                End If
                If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsCgstAmt
                    Else
                        Dr1("dr_amount") = GsCgstAmt
                        Dr1("cr_amount") = 0.0
                    End If
                End If
                Dr1("remark_1") = objAddress.T_DR_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr1("remark_2") = ""
                '---Statndard--
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)

                ' Row 14 mirrors row 13 with codes and sides swapped.
                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_ENT_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 14
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                        Dr1("tr_code") = 75
                        Dr1("ac_code") = 76
                    Else
                        Dr1("tr_code") = 76
                        Dr1("ac_code") = 75
                    End If
                Else
                    Dr1("tr_code") = objAddress.T_DR_CODE
                    Dr1("ac_code") = 74
                End If
                If P_Exp_Income = "E" Or P_Exp_Income = "C" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = GsCgstAmt
                        Dr1("cr_amount") = 0.0
                    Else
                        Dr1("dr_amount") = GsCgstAmt
                        Dr1("cr_amount") = 0.0
                    End If
                End If
                If P_Exp_Income = "I" Or P_Exp_Income = "D" Then  '------------------if tds applicable----
                    If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                        Dr1("dr_amount") = GsCgstAmt
                        Dr1("cr_amount") = 0.0
                    Else
                        Dr1("dr_amount") = 0.0
                        Dr1("cr_amount") = GsCgstAmt
                    End If
                End If
                Dr1("remark_1") = objAddress.T_DR_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr1("remark_2") = ""
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)

            End If

            'Code added for Round_Off
            If TRound_off <> 0 Then
                Dr1 = Dt_tran_Data.NewRow()
                Dr1("co_path") = ccc_co_path
                Dr1("co_code") = ccc_co_code
                Dr1("ent_no") = CurEntNo
                Dr1("ent_date") = objAddress.T_ENT_DATE
                Dr1("tr_type") = TABLE_TRTYPE
                Dr1("ncbill_no") = objAddress.T_VOU_NO.ToString
                Dr1("sr_no") = 31
                Dr1("tr_code") = objAddress.T_DR_CODE
                Dr1("ac_code") = 83
                If P_Exp_Income = "I" Or P_Exp_Income = "D" Then
                    Dr1("dr_amount") = 0.0
                    Dr1("cr_amount") = TRound_off
                Else
                    Dr1("dr_amount") = TRound_off
                    Dr1("cr_amount") = 0.0
                End If
                Dr1("remark_1") = objAddress.T_DR_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr1("remark_2") = ""
                '---Statndard--
                Dr1("sp_type") = TABLE_SPTYPE
                Dr1("cbj") = TABLE_PU
                Dr1("pend") = ""
                Dr1("bill_no") = Val(objAddress.T_VOU_NO)
                Dr1("chq_sele") = 0
                Dr1("cr_amt") = 0
                Dr1("db_amt") = 0
                Dr1("chq_code") = 0
                Dr1("cb_ent") = 0
                Dr1("tik_un") = 0
                Dt_tran_Data.Rows.Add(Dr1)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ' All three tables are saved together; HasErr comes back True if the transaction was
        ' rolled back.
        HasErr = False
        SaveFinal_ROLL(Dt_Main_Table, Dt_tran_Data, Dt_Tds_Table, CurEntNo, P_BtnClick, HasErr, TDiff_Tds_Amt)
        If HasErr Then Return 0
        Return 1
    End Function

    'Can Save more Than one Table in this Method
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, ByVal P_Dt_TranData_Table As Object, ByVal P_Dt_Tds_Table As Object, ByVal P_EntNo As Object, ByVal P_BtnClick As Object, ByRef p_HasError As Object, ByVal P_TdsAmt As Object)
        Dim sSQL_Strg As String = All_sSQL_Strg
        Dim oThis_SqlConnection As New SqlClient.SqlConnection(sSQL_Strg)
        Dim oThis_SqlDataAdapter As New SqlClient.SqlDataAdapter
        Dim oThis_SqlCommandBuilder As New SqlClient.SqlCommandBuilder
        Dim oThis_SqlTransaction As SqlClient.SqlTransaction
        Dim oThis_SqlCommand As SqlClient.SqlCommand = oThis_SqlConnection.CreateCommand
        ' Open and BeginTransaction sit outside the Try, so an exception from them reaches the
        ' caller instead of setting p_HasError.
        oThis_SqlConnection.Open()
        oThis_SqlTransaction = oThis_SqlConnection.BeginTransaction
        Try
            ' Every adapter reuses this one command, so each statement runs inside the
            ' transaction; SqlCommandBuilder derives the insert, update and delete commands from
            ' the select text.
            oThis_SqlCommand.Transaction = oThis_SqlTransaction
            oThis_SqlCommand.CommandType = CommandType.Text
            oThis_SqlCommand.CommandText = "select * from " & TABLE_NAME & ""
            oThis_SqlDataAdapter = New SqlClient.SqlDataAdapter(oThis_SqlCommand)
            oThis_SqlCommandBuilder = New SqlClient.SqlCommandBuilder(oThis_SqlDataAdapter)
            ' The adapter acts on each row's RowState, so only the new or changed header row is
            ' written.
            oThis_SqlDataAdapter.Update(P_Dt_Main_Table)
            If P_BtnClick = 2 Then
                ' Deleting the stored ledger rows before the update below is what makes an edit
                ' replace them; without it the old and new rows for the entry would both remain.
                oThis_SqlCommand.CommandText = "delete from " & TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                oThis_SqlCommand.ExecuteNonQuery()
                ' When the edited entry no longer has a TDS amount its TDS rows are removed; when
                ' it still has one, the row reused by SaveDataObj is updated further down.
                If P_TdsAmt = 0 Then
                    oThis_SqlCommand.CommandText = "delete from " & TABLE_TDS_NAME & " where " & ccc_co_query & " and xx_ent=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                    oThis_SqlCommand.ExecuteNonQuery()
                End If
            End If
            oThis_SqlCommand.CommandType = CommandType.Text
            oThis_SqlCommand.CommandText = "select * from " & TABLE_TRANDATA & ""
            oThis_SqlDataAdapter = New SqlClient.SqlDataAdapter(oThis_SqlCommand)
            oThis_SqlCommandBuilder = New SqlClient.SqlCommandBuilder(oThis_SqlDataAdapter)
            oThis_SqlDataAdapter.Update(P_Dt_TranData_Table)

            If P_Dt_Tds_Table IsNot Nothing Then
                oThis_SqlCommand.CommandType = CommandType.Text
                oThis_SqlCommand.CommandText = "select * from " & TABLE_TDS_NAME & ""
                oThis_SqlDataAdapter = New SqlClient.SqlDataAdapter(oThis_SqlCommand)
                oThis_SqlCommandBuilder = New SqlClient.SqlCommandBuilder(oThis_SqlDataAdapter)
                oThis_SqlDataAdapter.Update(P_Dt_Tds_Table)
            End If

            ' Commit runs only after all tables have been written.
            oThis_SqlTransaction.Commit()
        Catch Tex As Exception
            oThis_SqlTransaction.Rollback()
            p_HasError = True
            MsgBox(Tex.Message)
        Finally
            ' The connection is closed whether the save committed or rolled back.
            If oThis_SqlConnection IsNot Nothing Then
                oThis_SqlConnection.Close()
                oThis_SqlConnection = Nothing
            End If
        End Try
    End Sub

#End Region

#Region " DataDeleteMethod "

    ''' <summary>
    ''' Removes an entry from the header, bill detail, TDS and ledger tables in one transaction and
    ''' returns 1, or rolls back and returns 0 without showing a message. Header and detail rows are
    ''' matched by ccc_co_query and ent_no alone; TDS rows by xx_ent and ledger rows by ent_no, both
    ''' limited to sp_type 1JVGST. As in SaveFinal_ROLL, an exception from Open or BeginTransaction
    ''' is not caught here.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Integer) As Integer
        Dim sSQL_Strg As String = All_sSQL_Strg
        Dim oThis_SqlConnection As New SqlClient.SqlConnection(sSQL_Strg)
        Dim oThis_SqlDataAdapter As New SqlClient.SqlDataAdapter
        Dim oThis_SqlCommandBuilder As New SqlClient.SqlCommandBuilder
        Dim oThis_SqlTransaction As SqlClient.SqlTransaction
        Dim oThis_SqlCommand As SqlClient.SqlCommand = oThis_SqlConnection.CreateCommand
        oThis_SqlConnection.Open()
        oThis_SqlTransaction = oThis_SqlConnection.BeginTransaction
        Try
            oThis_SqlCommand.Transaction = oThis_SqlTransaction
            oThis_SqlCommand.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            oThis_SqlCommand.ExecuteNonQuery()
            oThis_SqlCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            oThis_SqlCommand.ExecuteNonQuery()

            oThis_SqlCommand.CommandText = "delete from " & TABLE_TDS_NAME & " where " & ccc_co_query & " and xx_ent=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
            oThis_SqlCommand.ExecuteNonQuery()

            oThis_SqlCommand.CommandText = "delete from " & TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
            oThis_SqlCommand.ExecuteNonQuery()

            oThis_SqlTransaction.Commit()
            Return 1
        Catch Tex As Exception
            oThis_SqlTransaction.Rollback()
            Return 0
        Finally
            If oThis_SqlConnection IsNot Nothing Then
                oThis_SqlConnection.Close()
                oThis_SqlConnection = Nothing
            End If
        End Try
    End Function

#End Region

End Class
End Namespace
