' Saves, deletes and reverses cash payment entries together with their bill, cheque and ledger
' rows. GetDataObj loads one header row into an Obj_T_Agency_Cash_Mn. SaveData_ROLL copies the
' header object and the two grids into in-memory DataTables, then hands them to SaveFinal_ROLL,
' which writes them and updates the linked bills inside one SqlTransaction. DataDelete_ROLL and
' Cheq_Return_Data undo those writes in their own transactions. The grid-reading methods skip the
' last grid row, and SaveFinal_ROLL reads T_Bill_To_OnAccount, which SaveData_ROLL sets, so the
' two must run in that order on the same instance.
Imports SybeLor.LibAlveZo.Utils
Imports SybeLor.LibAlveZo.Objects
Imports Js_DataGridView
Imports System.Data.SqlClient
Imports EltaNex.EltaNex
Namespace BusinessLogic
Public Class BLogic_T_Agcy_CashMn_NewPay

    ''' <summary>
    ''' Header, bill-detail and cheque-detail tables. All three are keyed by the ccc_co_query
    ''' condition plus ENT_NO in every delete and update below.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_AGENCY_CASH_MN"
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_AGENCY_CASH_RPD"
    Private Shared ReadOnly TABLE_NAME_DTLCHQ As String = "T_AGENCY_CHQDETAIL"
    ''' <summary>
    ''' Every ledger row this class writes carries this sp_type. Ledger deletes filter on it, so
    ''' rows from other sources with the same ent_no are left alone.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1VOU"
    Private Shared ReadOnly TABLE_TRTYPE As String = "VOU"
    Private Shared ReadOnly TABLE_OSBILL As String = "T_AGENCY_OS_BILL"

    ''' <summary>
    ''' Used only by GetDataObj. SaveData_ROLL builds its own DataAccess.
    ''' </summary>
    Private Obj_DataAccess As New DataAccess
    Dim T_Receipt_Payment As String = ""
    Dim T_Old_Acc_Bill As String = ""
    Dim T_New_Acc_Bill As String = ""
    ''' <summary>
    ''' Set to "Y" by SaveData_ROLL only when an edited entry changes ACC_BILL from "B" to "A".
    ''' While it is "Y", SaveFinal_ROLL writes no bill-detail or add/less ledger rows and sets
    ''' linked bills to pend 'P'. It keeps its last value between calls on one instance.
    ''' </summary>
    Dim T_Bill_To_OnAccount As String = "N"
    ''' <summary>
    ''' Entry number of the entry being saved. SaveData_ROLL sets it before building the add/less
    ''' rows, and Save_AddLess_Entery_To_Trandata stamps it on every row it creates.
    ''' </summary>
    Dim T_EntNo As Integer = 0
    Dim T_Cash_Adjust As Integer = 0
    Dim TT_LastYear_Get_AcCode As Integer = 0
    ''' <summary>
    ''' Nothing in this class changes it from "Y", so the open/close update in SaveFinal_ROLL always
    ''' runs.
    ''' </summary>
    Dim TNewForm As String = "Y"
    ''' <summary>
    ''' Runs P_Query against P_Table and maps the first row, if any, onto a new header object. Any
    ''' further rows are ignored. Returns Nothing when the query yields no rows, so callers must
    ''' check for Nothing before reading fields.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As SybeLor.LibAlveZo.Objects.Obj_T_Agency_Cash_Mn
        Dim P_Dtable As New DataTable
        P_Dtable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim OK_Obj_T_Agency_Cash_Mn As New Obj_T_Agency_Cash_Mn
        If P_Dtable.Rows.Count > 0 Then
            OK_Obj_T_Agency_Cash_Mn.T_CO_PATH = P_Dtable.Rows(0)("co_path").ToString()
            ' Val parses the leading numeric part of the text and gives 0 for blank or non-numeric
            ' text, so a null column becomes 0 rather than an error.
            OK_Obj_T_Agency_Cash_Mn.T_ENT_NO = Val(P_Dtable.Rows(0)("ent_no").ToString())
            OK_Obj_T_Agency_Cash_Mn.T_SRAL_NO = Val(P_Dtable.Rows(0)("sral_no").ToString())
            OK_Obj_T_Agency_Cash_Mn.T_CSRAL_NO = P_Dtable.Rows(0)("csral_no").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_NCSRAL_NO = P_Dtable.Rows(0)("ncsral_no").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_REC_PAY = P_Dtable.Rows(0)("rec_pay").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_TR_CODE = Val(P_Dtable.Rows(0)("tr_code").ToString())
            OK_Obj_T_Agency_Cash_Mn.T_AC_CODE = Val(P_Dtable.Rows(0)("ac_code").ToString())
            OK_Obj_T_Agency_Cash_Mn.T_REC_DATE = P_Dtable.Rows(0)("rec_date").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_REC_AMT = Val(P_Dtable.Rows(0)("rec_amt").ToString())
            OK_Obj_T_Agency_Cash_Mn.T_ACC_BILL = P_Dtable.Rows(0)("acc_bill").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_REMARK_1 = P_Dtable.Rows(0)("remark_1").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_REMARK_2 = P_Dtable.Rows(0)("remark_2").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_CHQ_NO = P_Dtable.Rows(0)("chq_no").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_CHQ_DATE = P_Dtable.Rows(0)("chq_date").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_CHQ_CODE = Val(P_Dtable.Rows(0)("chq_code").ToString())
            OK_Obj_T_Agency_Cash_Mn.T_CHQ_STK = P_Dtable.Rows(0)("chq_stk").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_SLIP_NO = P_Dtable.Rows(0)("slip_no").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_CHQ_RETURN = P_Dtable.Rows(0)("chq_return").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_RT_DATE = P_Dtable.Rows(0)("rt_date").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_PEND = P_Dtable.Rows(0)("pend").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_INT_BRANCH_NO = P_Dtable.Rows(0)("int_branch_no").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_OPEN_CLOSE = P_Dtable.Rows(0)("open_close").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_REC_UNPAID = P_Dtable.Rows(0)("Rec_UnPaid").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_To_Adjusted_EntNo = P_Dtable.Rows(0)("To_Adjusted_EntNo").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_Lock_Entry = P_Dtable.Rows(0)("Lock_Entry").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_SUP_CODE = Val(P_Dtable.Rows(0)("sup_code").ToString())
            OK_Obj_T_Agency_Cash_Mn.T_COMMI_PER = P_Dtable.Rows(0)("commi_per").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_COMMI_AMT = P_Dtable.Rows(0)("commi_amt").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_COMMI_PAID = P_Dtable.Rows(0)("commi_paid").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_REC_UNPAID = P_Dtable.Rows(0)("REC_UNPAID").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_GST_AMT = P_Dtable.Rows(0)("gst_amt").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_COMMI_DATE = P_Dtable.Rows(0)("commi_date").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_TDS_AMT = P_Dtable.Rows(0)("tds_amt").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_ONACC_SRNO = P_Dtable.Rows(0)("ONACC_SRNO").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_ONACC_AMT = P_Dtable.Rows(0)("ONACC_AMT").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_NewCbForm = P_Dtable.Rows(0)("NewCbForm").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_ONCOMMI_AMT = P_Dtable.Rows(0)("ONCOMMI_AMT").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_ONACCOUNT = P_Dtable.Rows(0)("ONACCOUNT").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_CPAID_NCVOU_NO = P_Dtable.Rows(0)("CPAID_NCVOU_NO").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_BRK_AC_CODE = Val(P_Dtable.Rows(0)("BRK_AC_CODE").ToString())

            OK_Obj_T_Agency_Cash_Mn.T_NCBILL_NO = P_Dtable.Rows(0)("ncbill_no").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_COMMI_PAID_DTL = P_Dtable.Rows(0)("COMMI_PAID_DTL").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_BOOK_NAME = P_Dtable.Rows(0)("book").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_AC_NAME = P_Dtable.Rows(0)("ac_name").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_SUP_NAME = P_Dtable.Rows(0)("supplier").ToString()
            OK_Obj_T_Agency_Cash_Mn.T_PARTY_BANK = P_Dtable.Rows(0)("pbank").ToString()

            OK_Obj_T_Agency_Cash_Mn.T_BRK_AC_NAME = P_Dtable.Rows(0)("BRK_AC_NAME").ToString()
        Else
            ' No matching row means the caller gets Nothing rather than an empty object.
            OK_Obj_T_Agency_Cash_Mn = Nothing
        End If
        Return OK_Obj_T_Agency_Cash_Mn
    End Function

    ''' <summary>
    ''' Builds the header row, bill-detail rows, cheque rows and ledger rows in memory, then calls
    ''' SaveFinal_ROLL to write them all in one transaction. P_BtnClick = 2 means an edit, which
    ''' changes the audit columns and the delete-and-reinsert steps. Returns -1 when an edited
    ''' ENT_NO has no header row, 0 when building a table or the final save fails, and 1 on success.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As LibAlveZo.Objects.Obj_T_Agency_Cash_Mn, _
                                  ByVal P_Dgv As Js_DataGridView.Js1_DataGridView, ByVal P_Tmp_Data_Table As DataTable, _
                                  ByVal P_BtnClick As Integer, ByVal P_Receipt_Payment As String, _
                                  ByVal p_adls_cd1 As Integer, ByVal p_adls_cd2 As Integer, ByVal p_adls_cd3 As Integer, _
                                  ByVal p_adls_cd4 As Integer, ByVal p_adls_cd5 As Integer, ByVal p_adls_cdBC As Integer, _
                                  ByVal p_adls_cd6 As Integer, ByVal p_adls_cd7 As Integer _
                                  , ByVal p_old_acc_bill As String, ByVal P_Cash_Adjust As Integer, ByVal P_LastYear_Get_AcCode As Integer, _
                                  ByVal P_DgvChqDetail As Js_DataGridView.Js1_DataGridView) As Integer

        ' 1.  Set Variable 
        T_Receipt_Payment = P_Receipt_Payment
        T_Old_Acc_Bill = p_old_acc_bill
        T_New_Acc_Bill = objAddress.T_ACC_BILL
        T_Cash_Adjust = P_Cash_Adjust
        TT_LastYear_Get_AcCode = P_LastYear_Get_AcCode
        T_Bill_To_OnAccount = "N"
        ' Example: editing an entry whose old ACC_BILL was "B" and whose object now holds "A"
        ' gives "Y". A new entry, or any other pair of values, leaves "N".
        If P_BtnClick = 2 Then
            If T_Old_Acc_Bill = "B" Then
                If T_New_Acc_Bill = "A" Then
                    T_Bill_To_OnAccount = "Y"
                End If
            End If
        End If
        Dim DtlRow As DataRow
        Dim DtlTable As DataTable = Nothing
        Dim Obj_DtlDataAccess As New DataAccess
        ' 
        Dim DetailTable As DataTable
        Dim DtlRow2 As DataRow
        Dim _DtlData As Obj_T_Agency_Cash_Rpd

        '-----------------------------------------------
        ' Save Detail
        '-----------------------------------------------        
        Dim DtlTableChq As DataTable
        Dim DtlRowChq As DataRow
        Dim _DtlDataChq As Obj_T_Agency_ChqDetail

        '-----------------------------------------------
        ' Insert into T_Trandata Table
        '-----------------------------------------------
        Dim Dt_TranData1_Table As DataTable
        Dim Dt_TranData1_Row As DataRow
        '-----------------------------------------------
        Dim _NewTabData As DataTable
        '----------------------------------------

        Dim pm1, pm2, pm3, pm4, pm5, pm6, pm7 As String
        Dim v_amt1, v_amt2, v_amt3, v_amt4, v_amt5, v_amt6, v_amt7, VAmtBC As Decimal
        Dim v_Per1, v_Per2, v_Per3, v_Per4, v_Per5, v_Per6, v_Per7, vPerBC As Decimal
        ' 
        Dim InvoiceNo, RG_PEND, RD_PEND, RC_REM As String
        Dim ac_addless6_code, ac_addless7_code As Integer
        Dim I22, TGridNo As Integer
        ' 
        Try
            ' A nonzero ENT_NO is an edit. The existing row is loaded, and changing its columns
            ' makes the adapter in SaveFinal_ROLL issue an UPDATE instead of an INSERT.
            If objAddress.T_ENT_NO <> 0 Then
                DtlTable = Obj_DtlDataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString())
                If DtlTable Is Nothing OrElse DtlTable.Rows.Count = 0 Then
                    ' The header row for this ENT_NO no longer exists, so nothing is built or
                    ' written.
                    Return -1
                End If
                DtlRow = DtlTable.Rows(0)
            Else
                ' A new entry starts from an empty row shaped by the table schema. It is added to
                ' the table only after its ENT_NO is assigned below.
                DtlTable = Obj_DtlDataAccess.GetSchema(TABLE_NAME)
                DtlRow = DtlTable.NewRow()
            End If

            DtlRow("CO_PATH") = ccc_co_path
            DtlRow("ENT_NO") = objAddress.T_ENT_NO
            DtlRow("SRAL_NO") = objAddress.T_SRAL_NO
            DtlRow("CSRAL_NO") = objAddress.T_CSRAL_NO
            DtlRow("NCSRAL_NO") = objAddress.T_NCSRAL_NO
            DtlRow("REC_PAY") = objAddress.T_REC_PAY
            DtlRow("TR_CODE") = objAddress.T_TR_CODE
            DtlRow("AC_CODE") = objAddress.T_AC_CODE
            DtlRow("REC_DATE") = objAddress.T_REC_DATE
            DtlRow("REC_AMT") = objAddress.T_REC_AMT
            DtlRow("ACC_BILL") = objAddress.T_ACC_BILL
            DtlRow("REMARK_1") = objAddress.T_REMARK_1
            DtlRow("REMARK_2") = objAddress.T_REMARK_2
            DtlRow("CHQ_NO") = objAddress.T_CHQ_NO
            DtlRow("CHQ_DATE") = objAddress.T_CHQ_DATE
            DtlRow("CHQ_CODE") = objAddress.T_CHQ_CODE
            DtlRow("CHQ_STK") = objAddress.T_CHQ_STK
            DtlRow("SLIP_NO") = objAddress.T_SLIP_NO
            DtlRow("CHQ_RETURN") = objAddress.T_CHQ_RETURN
            DtlRow("RT_DATE") = objAddress.T_RT_DATE
            DtlRow("PEND") = objAddress.T_PEND
            DtlRow("INT_BRANCH_NO") = objAddress.T_INT_BRANCH_NO
            DtlRow("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            DtlRow("Rec_UnPaid") = objAddress.T_REC_UNPAID
            DtlRow("SUP_CODE") = objAddress.T_SUP_CODE
            DtlRow("COMMI_PAID_DTL") = objAddress.T_COMMI_PAID_DTL
            DtlRow("COMMI_PER") = objAddress.T_COMMI_PER
            DtlRow("COMMI_AMT") = objAddress.T_COMMI_AMT
            DtlRow("COMMI_PAID") = objAddress.T_COMMI_PAID
            DtlRow("REC_UNPAID") = objAddress.T_REC_UNPAID
            DtlRow("GST_AMT") = objAddress.T_GST_AMT
            DtlRow("ONACC_SRNO") = objAddress.T_ONACC_SRNO
            DtlRow("ONACC_AMT") = objAddress.T_ONACC_AMT
            DtlRow("TDS_AMT") = objAddress.T_TDS_AMT
            DtlRow("NewCbForm") = objAddress.T_NewCbForm

            DtlRow("ONCOMMI_AMT") = objAddress.T_ONCOMMI_AMT
            DtlRow("CPAID_NCVOU_NO") = objAddress.T_CPAID_NCVOU_NO
            ' A COMMI_DATE whose first character is a space is stored as NULL. Substring needs at
            ' least one character, so an empty value throws, and the Catch turns that into a 0
            ' return.
            If objAddress.T_COMMI_DATE.ToString.Substring(0, 1) = " " Then
                DtlRow("COMMI_DATE") = DBNull.Value
            Else
                DtlRow("COMMI_DATE") = objAddress.T_COMMI_DATE
            End If
            DtlRow("To_Adjusted_EntNo") = objAddress.T_To_Adjusted_EntNo
            DtlRow("Lock_Entry") = objAddress.T_Lock_Entry
            DtlRow("ONACCOUNT") = objAddress.T_ONACCOUNT
            DtlRow("BRK_AC_CODE") = objAddress.T_BRK_AC_CODE
            ' An edit stamps only the MODIFY columns and leaves the CREATED columns on the loaded
            ' row as they were. A new entry stamps only the CREATED columns.
            If P_BtnClick = 2 Then
                DtlRow("MODIFY_BY") = objAddress.T_MODIFY_BY
                DtlRow("MODIFY_TIME") = objAddress.T_MODIFY_TIME
            Else
                DtlRow("CREATED_BY") = objAddress.T_CREATED_BY
                DtlRow("CREATED_TIME") = objAddress.T_CREATED_TIME
            End If
            ' The new number is one above the value GetMaxID returns. For example, a return of 57
            ' gives the row ENT_NO 58, while objAddress.T_ENT_NO keeps 57. The row, TGridNo and
            ' T_EntNo all read the number from the row.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = Obj_DtlDataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                DtlRow("ENT_NO") = objAddress.T_ENT_NO + 1
                DtlTable.Rows.Add(DtlRow)
            End If
            ' TGridNo keys the detail, cheque and cash/party ledger rows below. T_EntNo keys the
            ' add/less ledger rows, so both must be set before those tables are built.
            TGridNo = DtlRow("ent_no").ToString()
            Me.T_EntNo = DtlRow("ent_no").ToString()

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try
        '-------------------------------------------------------
        ' Bill detail rows
        '--------------------------------------------------------
        _DtlData = New Obj_T_Agency_Cash_Rpd
        DetailTable = Nothing

        Try
            ' The last grid row is never read. A grid with one row or none builds no detail table,
            ' so DetailTable stays Nothing and SaveFinal_ROLL skips the detail insert.
            For I22 = 0 To P_Dgv.Rows.Count - 2

                ' The schema is fetched on the first pass only, and every later row is added to
                ' that same table.
                If I22 = 0 Then
                    DetailTable = Obj_DtlDataAccess.GetSchema(TABLE_NAME_DTL)
                End If
                DtlRow2 = DetailTable.NewRow()


                DtlRow2("CO_PATH") = ccc_co_path
                DtlRow2("ENT_NO") = TGridNo
                ' NO_SR is the zero-based grid index, so the first bill is stored as 0.
                DtlRow2("NO_SR") = I22
                DtlRow2("STATUS") = P_Dgv("col_cp", I22).Value.ToString()

                DtlRow2("NEW") = P_Dgv("col_nw_old", I22).Value
                DtlRow2("INVOICE") = P_Dgv("col_invno", I22).Value
                DtlRow2("BILL_DATE") = P_Dgv("col_date", I22).Value
                DtlRow2("BILL_AMT") = Val(P_Dgv("col_invamt", I22).Value)
                DtlRow2("REC_AMT") = Val(P_Dgv("col_part_rec", I22).Value)
                DtlRow2("PART_RECRG") = Val(P_Dgv("col_part_recRg", I22).Value)
                DtlRow2("TDS_AMT") = Val(P_Dgv("col_tds_amt", I22).Value)
                DtlRow2("OUT_AMT") = Val(P_Dgv("col_osamt", I22).Value)
                DtlRow2("ADJUST") = Val(P_Dgv("col_adj", I22).Value)
                DtlRow2("TOT_DISC") = Val(P_Dgv("col_total_Addless", I22).Value)
                DtlRow2("SP_TYPE") = P_Dgv("col_sp_type", I22).Value
                DtlRow2("XX_ENT") = Val(P_Dgv("col_xx_ent", I22).Value)
                ' ----------------------------------------------------------
                DtlRow2("PER_1") = Val(P_Dgv("col_per1", I22).Value)
                DtlRow2("AMT_1") = Val(P_Dgv("col_amt1", I22).Value)
                '-----------------
                DtlRow2("PER_2") = Val(P_Dgv("col_per2", I22).Value)
                DtlRow2("AMT_2") = Val(P_Dgv("col_amt2", I22).Value)
                '----------------

                DtlRow2("PER_3") = Val(P_Dgv("col_per3", I22).Value)
                DtlRow2("AMT_3") = Val(P_Dgv("col_amt3", I22).Value)
                '-------------
                DtlRow2("PER_4") = Val(P_Dgv("col_per4", I22).Value)
                DtlRow2("AMT_4") = Val(P_Dgv("col_amt4", I22).Value)
                '-------------
                DtlRow2("PER_5") = Val(P_Dgv("col_per5", I22).Value)
                DtlRow2("AMT_5") = Val(P_Dgv("col_amt5", I22).Value)
                '-------------
                DtlRow2("PER_6") = Val(P_Dgv("col_per6", I22).Value)
                DtlRow2("AMT_6") = Val(P_Dgv("col_amt6", I22).Value)
                '-----------
                DtlRow2("PER_7") = Val(P_Dgv("col_per7", I22).Value)
                DtlRow2("AMT_7") = Val(P_Dgv("col_amt7", I22).Value)
                '------------
                DtlRow2("ac_adls_code6") = Val(P_Dgv("col_addless6_code", I22).Value)
                DtlRow2("ac_adls_code7") = Val(P_Dgv("col_addless7_code", I22).Value)
                ' ----------------------------------------------------------
                DtlRow2("RG_PEND") = P_Dgv("col_rg_pend", I22).Value.ToString()
                DtlRow2("RD_PEND") = P_Dgv("col_rd_pend", I22).Value.ToString()
                DtlRow2("RC_REM") = P_Dgv("col_note", I22).Value.ToString()
                DtlRow2("SELEC") = ""

                DtlRow2("PM_1") = P_Dgv("col_pm1", I22).Value
                DtlRow2("PM_2") = P_Dgv("col_pm2", I22).Value
                DtlRow2("PM_3") = P_Dgv("col_pm3", I22).Value
                DtlRow2("PM_4") = P_Dgv("col_pm4", I22).Value
                DtlRow2("PM_5") = P_Dgv("col_pm5", I22).Value
                DtlRow2("PM_6") = P_Dgv("col_pm6", I22).Value
                DtlRow2("PM_7") = P_Dgv("col_pm7", I22).Value

                DtlRow2("Per_BC") = Val(P_Dgv("Col_PerBC", I22).Value)
                DtlRow2("Amt_BC") = Val(P_Dgv("Col_AmtBC", I22).Value)

                DtlRow2("CloseBill") = P_Dgv("Col_CloseBill", I22).Value.ToString()
                DtlRow2("AGCY_SRNO") = Val(P_Dgv("Col_AgcySrNo", I22).Value)

                DtlRow2("RD_TO_PCS") = Val(P_Dgv("Col_Rd_pcs", I22).Value.ToString())
                DtlRow2("RD_TO_QTY") = Val(P_Dgv("Col_Rd_qty", I22).Value.ToString())
                DtlRow2("RD_PQ") = P_Dgv("Col_Rd_PQ", I22).Value.ToString()
                DtlRow2("TAXABLE_AMT") = Val(P_Dgv("col_TaxableAmt", I22).Value.ToString())
                ' Source-entry links are copied only for 1VOU, 1JVGST and 1SL_RT rows. Any other
                ' type stores 0 and an empty type. SaveFinal_ROLL and DataDelete_ROLL read the
                ' grid column directly rather than these stored values.
                If P_Dgv("col_sp_type", I22).Value.ToString() = "1VOU" _
                    Or P_Dgv("col_sp_type", I22).Value.ToString() = "1JVGST" Or P_Dgv("col_sp_type", I22).Value.ToString() = "1SL_RT" Then
                    DtlRow2("From_Adjusted_EntNo") = P_Dgv("Col_From_Adjusted_EntNo", I22).Value.ToString()
                    DtlRow2("From_Adjusted_SpType") = P_Dgv("Col_From_Adjusted_SpType", I22).Value.ToString()
                Else
                    DtlRow2("From_Adjusted_EntNo") = 0
                    DtlRow2("From_Adjusted_SpType") = ""
                End If

                DetailTable.Rows.Add(DtlRow2)

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try
        '
        '-------Save Chqdetail ------

        Dim I22_Chq, I_Sr_no As Integer
        _DtlDataChq = New Obj_T_Agency_ChqDetail
        DtlTableChq = Nothing


        P_DgvChqDetail = P_DgvChqDetail
        ' With no cheque grid, DtlTableChq stays Nothing and no cheque rows are inserted. On an
        ' edit, SaveFinal_ROLL still deletes the existing cheque rows.
        If Not P_DgvChqDetail Is Nothing Then
            '----------------------------------------------------------------
            Try
                For I22_Chq = 0 To P_DgvChqDetail.Rows.Count - 2
                    If I22_Chq = 0 Then
                        DtlTableChq = Obj_DtlDataAccess.GetSchema(TABLE_NAME_DTLCHQ)
                    End If
                    DtlRowChq = DtlTableChq.NewRow()


                    DtlRowChq("CO_PATH") = ccc_co_path
                    DtlRowChq("ENT_NO") = TGridNo
                    ' Unlike NO_SR in the bill rows, cheque SR_NO is one-based. For example, the
                    ' first grid row is stored as 1.
                    I_Sr_no = I22_Chq + 1
                    DtlRowChq("SR_NO") = I_Sr_no

                    DtlRowChq("CHQ_NO") = P_DgvChqDetail("col_chqno", I22_Chq).Value.ToString()
                    DtlRowChq("CHQ_DATE") = P_DgvChqDetail("col_chqdate", I22_Chq).Value.ToString()
                    DtlRowChq("CHQ_CODE") = P_DgvChqDetail("Col_ChqBank_Code", I22_Chq).Value.ToString()
                    DtlRowChq("CHQ_BANK") = P_DgvChqDetail("col_chqbank", I22_Chq).Value.ToString()
                    DtlRowChq("CHQ_AMT") = P_DgvChqDetail("col_chqamt", I22_Chq).Value.ToString()


                    DtlTableChq.Rows.Add(DtlRowChq)
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try

        End If

        ' 
        ' --------------------------------------------------------------------------------------------
        ' Begin Save Detail and Bill 
        ' --------------------------------------------------------------------------------------------

        '-----------------------------------------------
        ' Insert into T_Trandata Table
        '-----------------------------------------------
        Dt_TranData1_Table = Nothing
        Try


            ' Two mirrored ledger rows carry the entry total. Row 0 credits REC_AMT with SUP_CODE
            ' as tr_code and AC_CODE as ac_code, and row 1 swaps the two codes and debits the same
            ' amount. sr_no 0 and 1 are reserved for this pair, so the add/less rows start at 2.
            Dt_TranData1_Table = Obj_DtlDataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)
            Dt_TranData1_Row = Dt_TranData1_Table.NewRow()
            Dt_TranData1_Row("co_path") = ccc_co_path
            Dt_TranData1_Row("co_code") = ccc_co_code
            Dt_TranData1_Row("ent_no") = TGridNo
            Dt_TranData1_Row("ent_date") = objAddress.T_REC_DATE
            Dt_TranData1_Row("tr_type") = TABLE_TRTYPE
            Dt_TranData1_Row("sr_no") = 0
            Dt_TranData1_Row("ncbill_no") = objAddress.T_NCSRAL_NO
            Dt_TranData1_Row("tr_code") = objAddress.T_SUP_CODE
            Dt_TranData1_Row("ac_code") = objAddress.T_AC_CODE
            Dt_TranData1_Row("dr_amount") = 0.0
            Dt_TranData1_Row("cr_amount") = objAddress.T_REC_AMT
            ' remark_1 is cut to its first 199 characters. For example, a 250-character remark is
            ' stored as characters 1 to 199, and a remark of 199 characters or fewer is stored
            ' unchanged.
            If objAddress.T_REMARK_1.ToString.Length > 199 Then
                Dt_TranData1_Row("remark_1") = objAddress.T_REMARK_1.ToString.Substring(0, 199)
            Else
                Dt_TranData1_Row("remark_1") = objAddress.T_REMARK_1
            End If
            Dt_TranData1_Row("remark_2") = objAddress.T_REMARK_2
            Dt_TranData1_Row("acc_pay") = objAddress.T_ACC_BILL
            Dt_TranData1_Row("sp_type") = TABLE_SPTYPE
            Dt_TranData1_Row("chq_dd_no") = objAddress.T_CHQ_NO
            Dt_TranData1_Row("cbj") = ""
            Dt_TranData1_Row("pend") = ""

            Dt_TranData1_Row("bill_no") = objAddress.T_SRAL_NO
            Dt_TranData1_Row("chq_sele") = 0
            Dt_TranData1_Row("cr_amt") = 0
            Dt_TranData1_Row("db_amt") = 0

            Dt_TranData1_Row("chq_code") = 0
            Dt_TranData1_Row("cb_ent") = 0
            Dt_TranData1_Row("tik_un") = 0

            Dt_TranData1_Table.Rows.Add(Dt_TranData1_Row)
            ' The second row reuses the first row's fields, with the codes swapped and the amount
            ' moved from credit to debit.
            Dt_TranData1_Row = Dt_TranData1_Table.NewRow()
            Dt_TranData1_Row("co_path") = ccc_co_path
            Dt_TranData1_Row("co_code") = ccc_co_code
            Dt_TranData1_Row("ent_no") = TGridNo
            Dt_TranData1_Row("ent_date") = objAddress.T_REC_DATE
            Dt_TranData1_Row("tr_type") = TABLE_TRTYPE
            Dt_TranData1_Row("sr_no") = 1
            Dt_TranData1_Row("ncbill_no") = objAddress.T_NCSRAL_NO
            Dt_TranData1_Row("tr_code") = objAddress.T_AC_CODE
            Dt_TranData1_Row("ac_code") = objAddress.T_SUP_CODE
            Dt_TranData1_Row("dr_amount") = objAddress.T_REC_AMT
            Dt_TranData1_Row("cr_amount") = 0.0
            If objAddress.T_REMARK_1.ToString.Length > 199 Then
                Dt_TranData1_Row("remark_1") = objAddress.T_REMARK_1.ToString.Substring(0, 199)
            Else
                Dt_TranData1_Row("remark_1") = objAddress.T_REMARK_1
            End If
            Dt_TranData1_Row("remark_2") = objAddress.T_REMARK_2
            Dt_TranData1_Row("acc_pay") = objAddress.T_ACC_BILL
            Dt_TranData1_Row("sp_type") = TABLE_SPTYPE
            Dt_TranData1_Row("chq_dd_no") = objAddress.T_CHQ_NO
            Dt_TranData1_Row("cbj") = ""
            Dt_TranData1_Row("pend") = ""

            Dt_TranData1_Row("bill_no") = objAddress.T_SRAL_NO
            Dt_TranData1_Row("chq_sele") = 0
            Dt_TranData1_Row("cr_amt") = 0
            Dt_TranData1_Row("db_amt") = 0
            Dt_TranData1_Row("chq_code") = 0
            Dt_TranData1_Row("cb_ent") = 0
            Dt_TranData1_Row("tik_un") = 0
            Dt_TranData1_Table.Rows.Add(Dt_TranData1_Row)

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try
        '-------------------------- Add In Trandata First for Cash and party-----------'
        '----------------------------------------- ROLL CODE NOW START --------------------------
        _NewTabData = Nothing
        ' The add/less ledger rows go into a separate table from the cash/party pair.
        ' SaveFinal_ROLL can then skip them alone when the bill becomes on-account, or skip both
        ' tables when P_Cash_Adjust is nonzero.
        _NewTabData = Obj_DtlDataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)
        InvoiceNo = "" : RG_PEND = "" : RD_PEND = "" : RC_REM = ""
        ' Each grid row gets a block of 18 sr_no values, starting at 2 after the cash/party pair.
        I_Sr_no = 2
        Try
            For I22 = 0 To P_Dgv.Rows.Count - 2
                pm1 = P_Dgv("Col_pm1", I22).Value
                pm2 = P_Dgv("Col_pm2", I22).Value
                pm3 = P_Dgv("Col_pm3", I22).Value
                pm4 = P_Dgv("Col_pm4", I22).Value
                pm5 = P_Dgv("Col_pm5", I22).Value
                pm6 = P_Dgv("Col_pm6", I22).Value
                pm7 = P_Dgv("Col_pm7", I22).Value
                v_amt1 = Val(P_Dgv("Col_amt1", I22).Value)
                v_amt2 = Val(P_Dgv("Col_amt2", I22).Value)
                v_amt3 = Val(P_Dgv("Col_amt3", I22).Value)
                v_amt4 = Val(P_Dgv("Col_amt4", I22).Value)
                v_amt5 = Val(P_Dgv("Col_amt5", I22).Value)
                v_amt6 = Val(P_Dgv("Col_amt6", I22).Value)
                v_amt7 = Val(P_Dgv("Col_amt7", I22).Value)
                VAmtBC = Val(P_Dgv("Col_amtBC", I22).Value)

                v_Per1 = Val(P_Dgv("Col_per1", I22).Value)
                v_Per2 = Val(P_Dgv("Col_per2", I22).Value)
                v_Per3 = Val(P_Dgv("Col_per3", I22).Value)
                v_Per4 = Val(P_Dgv("Col_per4", I22).Value)
                v_Per5 = Val(P_Dgv("Col_per5", I22).Value)
                v_Per6 = Val(P_Dgv("Col_per6", I22).Value)
                v_Per7 = Val(P_Dgv("Col_per7", I22).Value)
                vPerBC = Val(P_Dgv("Col_perBC", I22).Value)

                InvoiceNo = P_Dgv("col_invno", I22).Value.ToString() : RG_PEND = P_Dgv("col_rg_pend", I22).Value.ToString()
                RD_PEND = P_Dgv("col_rd_pend", I22).Value.ToString()
                RC_REM = P_Dgv("col_note", I22).Value.ToString()
                ac_addless6_code = Val(P_Dgv("col_addless6_code", I22).Value)
                If ac_addless6_code = 0 Then ac_addless6_code = 11

                ac_addless7_code = Val(P_Dgv("col_addless7_code", I22).Value)
                ' Each adjustment writes a pair of rows at the offset given and at the offset plus
                ' one. The last argument picks the remark: 1 ReturnGoods, 2 Claim, 3 RateDiff, 4
                ' Discount, 5 Interest and 6 BankCommi. Only amounts 1 to 5 and the
                ' bank-commission amount are posted here.
                Me.Save_AddLess_Entery_To_Trandata(v_amt1, pm1, I_Sr_no, p_adls_cd1, _NewTabData, objAddress, InvoiceNo, v_Per1, 1)
                Me.Save_AddLess_Entery_To_Trandata(v_amt2, pm2, (I_Sr_no + 2), p_adls_cd2, _NewTabData, objAddress, InvoiceNo, v_Per2, 2)
                Me.Save_AddLess_Entery_To_Trandata(v_amt3, pm3, (I_Sr_no + 4), p_adls_cd3, _NewTabData, objAddress, InvoiceNo, v_Per3, 3)
                Me.Save_AddLess_Entery_To_Trandata(v_amt4, pm4, (I_Sr_no + 6), p_adls_cd4, _NewTabData, objAddress, InvoiceNo, v_Per4, 4)
                Me.Save_AddLess_Entery_To_Trandata(v_amt5, pm5, (I_Sr_no + 8), p_adls_cd5, _NewTabData, objAddress, InvoiceNo, v_Per5, 5)

                ' The bank-commission amount always uses the "-" direction, whatever the grid
                ' holds.
                Me.Save_AddLess_Entery_To_Trandata(VAmtBC, "-", (I_Sr_no + 10), p_adls_cdBC, _NewTabData, objAddress, InvoiceNo, vPerBC, 6)

                ' Example: grid row 0 uses sr_no 2 to 13 when all six amounts are nonzero. Row 1
                ' starts at 20 and row 2 at 38. A zero amount leaves its two numbers unused.
                I_Sr_no = I_Sr_no + 18

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        Dim T_HasError As Boolean = False
        ' All tables built above are written in a single transaction. T_HasError comes back ByRef
        ' and is True only if SaveFinal_ROLL caught an exception and rolled back.
        SaveFinal_ROLL(DtlTable, DetailTable, Dt_TranData1_Table, _NewTabData, P_Dgv, TGridNo, P_BtnClick, T_HasError, P_Receipt_Payment, objAddress.T_AC_CODE, T_Cash_Adjust, TT_LastYear_Get_AcCode, DtlTableChq)
        If T_HasError = False Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Adds one pair of ledger rows for a single add/less amount on one bill. The first row puts
    ''' the party code in tr_code and the account code in ac_code, and the second swaps the codes
    ''' and the debit and credit amounts, so the pair always balances. Parameters are untyped and
    ''' late-bound, and P_Srno selects only the remark.
    ''' </summary>
    Private Sub Save_AddLess_Entery_To_Trandata(ByRef P_Amount, ByRef P_Plus_Min, ByRef P_NoSr, ByRef P_Ac_Code, ByRef P_Dt_TranData1_Table, ByRef P_objAddress, ByRef P_InvoiceNo, ByRef P_Per_Tag, ByRef P_Srno)
        ' 1. Amount=0 Then Skip Record
        ' 2. Check Plus or Minus
        ' 3. Insert Addless Information Into Trandta1 Like General Journal
        ' 4. Insert One Party And Ac Entry For Addless
        '==============================================================================
        Dim DR_Amount, CR_Amount As Decimal
        Dim DR_Row As System.Data.DataRow
        Dim p_remark As String
        '--------------------------------------------------------
        ' 1. Amount=0 Then Skip Record
        '--------------------------------------------------------
        If P_Amount = 0 Then Exit Sub
        ' Any tag outside 1 to 6 gives an empty remark_1.
        If P_Srno = 1 Then
            p_remark = "ReturnGoods"
        ElseIf P_Srno = 2 Then
            p_remark = "Claim"
        ElseIf P_Srno = 3 Then
            p_remark = "RateDiff"
        ElseIf P_Srno = 4 Then
            p_remark = "Discount"
        ElseIf P_Srno = 5 Then
            p_remark = "Interest"
        ElseIf P_Srno = 6 Then
            p_remark = "BankCommi"
        Else
            p_remark = ""
        End If
        ' "+" puts a positive amount on the debit side of the first row. Any other sign value puts
        ' it on the credit side. A negative amount flips the side and is stored as its absolute
        ' value. Example: 150 with "-" gives debit 0 and credit 150, while -40 with "+" gives
        ' debit 0 and credit 40.
        If P_Plus_Min = "+" Then
            ' For Plus Entry
            DR_Amount = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
            CR_Amount = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
        Else
            ' For Minus Entry
            DR_Amount = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
            CR_Amount = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
        End If
        ' Insert One Party And Ac Entry
        '--------------------------------------------------------
        DR_Row = P_Dt_TranData1_Table.NewRow()
        DR_Row("co_path") = ccc_co_path
        DR_Row("co_code") = ccc_co_code
        DR_Row("ent_no") = T_EntNo
        DR_Row("ent_date") = P_objAddress.T_REC_DATE
        DR_Row("tr_type") = TABLE_TRTYPE
        DR_Row("sr_no") = P_NoSr

        DR_Row("ncbill_no") = P_objAddress.T_NCSRAL_NO
        DR_Row("tr_code") = P_objAddress.T_SUP_CODE
        DR_Row("ac_code") = P_objAddress.T_AC_CODE
        DR_Row("dr_amount") = DR_Amount
        DR_Row("cr_amount") = CR_Amount
        DR_Row("remark_1") = p_remark
        ' Example: invoice "A12" with a percentage of 2 gives "BillNo.:A12  2%". With a percentage
        ' of 0, the text ends after the two spaces.
        DR_Row("remark_2") = "BillNo.:" + P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString() + "%", "")

        DR_Row("sp_type") = TABLE_SPTYPE
        DR_Row("cbj") = ""
        DR_Row("pend") = ""
        DR_Row("bill_no") = 0

        DR_Row("chq_sele") = 0
        DR_Row("cr_amt") = 0
        DR_Row("db_amt") = 0
        DR_Row("chq_code") = 0
        ' cb_ent is 2 on add/less rows and 0 on the cash/party pair written by SaveData_ROLL.
        DR_Row("cb_ent") = 2
        DR_Row("tik_un") = 0
        P_Dt_TranData1_Table.Rows.Add(DR_Row)
        '****************************************************************************************************'
        DR_Row = P_Dt_TranData1_Table.NewRow()
        DR_Row("co_path") = ccc_co_path
        DR_Row("co_code") = ccc_co_code
        DR_Row("ent_no") = T_EntNo
        DR_Row("ent_date") = P_objAddress.T_REC_DATE
        DR_Row("tr_type") = TABLE_TRTYPE
        DR_Row("sr_no") = (P_NoSr + 1)

        DR_Row("ncbill_no") = P_objAddress.T_NCSRAL_NO
        DR_Row("tr_code") = P_objAddress.T_AC_CODE
        DR_Row("ac_code") = P_objAddress.T_SUP_CODE
        DR_Row("dr_amount") = CR_Amount
        DR_Row("cr_amount") = DR_Amount
        DR_Row("remark_1") = p_remark
        DR_Row("remark_2") = "BillNo.:" + P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString() + "%", "")
        DR_Row("sp_type") = TABLE_SPTYPE
        DR_Row("cbj") = ""
        DR_Row("pend") = ""
        DR_Row("bill_no") = 0
        DR_Row("chq_sele") = 0
        DR_Row("cr_amt") = 0
        DR_Row("db_amt") = 0
        DR_Row("chq_code") = 0
        DR_Row("cb_ent") = 2
        DR_Row("tik_un") = 0
        P_Dt_TranData1_Table.Rows.Add(DR_Row)
        '****************************************************************************************************'
        '-------------------------------------------------------------------------------------------
    End Sub
    '-----------------------------------------------------------------------------------------------------

    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_Dt_TranData1_Table _
                        , ByVal P_Dgv, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError, ByVal P_Receipt_Payment, ByVal P_Ac_Code, ByVal P_Cash_Adjust _
                        , ByVal P_LastYear_Get_AcCode, ByVal P_Dt_ChqDetail_Table)

        ' Writes the prepared tables and the bill status changes through one connection and one
        ' transaction, so either everything is committed or everything is rolled back. Edits
        ' delete the old ledger, detail and cheque rows and reinsert them rather than updating
        ' them in place. Parameters are untyped, so grid and table access are late-bound.
        Dim T_ConString As String = All_sSQL_Strg
        Dim TSC1 As New SqlConnection(T_ConString)
        '-----------------------------------------------
        Dim MyDataAdapter As New SqlDataAdapter
        Dim SCB As New SqlCommandBuilder
        '-----------------------------------------------
        Dim TSqlTran As SqlTransaction
        '-----------------------------------------------
        Dim TSqlCmd As SqlCommand = TSC1.CreateCommand()
        ' Open and BeginTransaction run before the Try, so a failure there is not caught here and
        ' passes up to the caller.
        TSC1.Open()
        'Set transaction
        TSqlTran = TSC1.BeginTransaction()


        Try
            ' Every statement and adapter below is built on this one command, which carries the
            ' transaction.
            TSqlCmd.Transaction = TSqlTran
            TSqlCmd.CommandType = CommandType.Text
            TSqlCmd.CommandText = "select * from " & TABLE_NAME
            MyDataAdapter = New SqlDataAdapter(TSqlCmd)
            SCB = New SqlCommandBuilder(MyDataAdapter)
            ' The header goes first. Each adapter's SqlCommandBuilder derives its INSERT and
            ' UPDATE from the "select *" text, so the DataTable columns must match the table.
            MyDataAdapter.Update(P_Dt_Main_Table)
            ' On an edit, the entry's ledger rows with this sp_type are removed, and the inserts
            ' below rebuild them.
            If P_BtnClick = 2 Then
                ' Delete Data From Table And ReInsert Procees for Trandata
                TSqlCmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & _
                                      P_EntNo & " and sp_type = '" & TABLE_SPTYPE & "'"
                TSqlCmd.ExecuteNonQuery()
            End If
            ' Save Trandata
            If P_Cash_Adjust = 0 Then
                TSqlCmd.CommandType = CommandType.Text
                TSqlCmd.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA
                MyDataAdapter = New SqlDataAdapter(TSqlCmd)
                SCB = New SqlCommandBuilder(MyDataAdapter)
                MyDataAdapter.Update(P_Dt_TranData_Table)

                ' Add/less ledger rows are written only while the bill has not been switched to
                ' on-account.
                If T_Bill_To_OnAccount = "N" Then
                    TSqlCmd.CommandType = CommandType.Text
                    TSqlCmd.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA
                    MyDataAdapter = New SqlDataAdapter(TSqlCmd)
                    SCB = New SqlCommandBuilder(MyDataAdapter)
                    MyDataAdapter.Update(P_Dt_TranData1_Table)
                End If

            End If
            ' Old detail and cheque rows are always removed on an edit, even when no new rows
            ' follow.
            If P_BtnClick = 2 Then

                TSqlCmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & _
                                               P_EntNo & ""
                TSqlCmd.ExecuteNonQuery()
                TSqlCmd.CommandText = "delete from " & TABLE_NAME_DTLCHQ & " where " & ccc_co_query & " and ent_no=" & _
                            P_EntNo & ""
                TSqlCmd.ExecuteNonQuery()

            End If

            ' Cheque rows are reinserted only when SaveData_ROLL received a cheque grid.
            If Not P_Dt_ChqDetail_Table Is Nothing Then
                TSqlCmd.CommandText = "select * from " & TABLE_NAME_DTLCHQ
                MyDataAdapter = New SqlDataAdapter(TSqlCmd)
                SCB = New SqlCommandBuilder(MyDataAdapter)
                MyDataAdapter.Update(P_Dt_ChqDetail_Table)
            End If


            ' On a switch to on-account, the detail rows deleted above are not replaced.
            If T_Bill_To_OnAccount = "N" Then
                If Not P_Dt_Detail_Table Is Nothing Then
                    TSqlCmd.CommandText = "select * from " & TABLE_NAME_DTL
                    MyDataAdapter = New SqlDataAdapter(TSqlCmd)
                    SCB = New SqlCommandBuilder(MyDataAdapter)
                    MyDataAdapter.Update(P_Dt_Detail_Table)
                End If
            End If

            Dim iRow As Integer
            '-----------------------------------------------
            For iRow = 0 To (P_Dgv.Rows.Count - 2)
                ' "N" rows point at ledger entries, and only their sr_no 0 row is updated. The
                ' other rows point at T_AGENCY_OS_BILL.
                If P_Dgv("col_nw_old", iRow).Value = "N" Then
                    If P_Dgv("col_cp", iRow).Value.ToString <> "X" Then
                        ' On a switch to on-account, the bill is set back to 'P' instead of taking
                        ' the value from col_cp.
                        If T_Bill_To_OnAccount = "Y" Then
                            TSqlCmd.Parameters.Clear()
                            TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                            TSqlCmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query _
                                           & " and sp_type=@sp_type and sr_no=0 and ent_no=" & _
                                           Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                        Else
                            TSqlCmd.Parameters.Clear()
                            TSqlCmd.Parameters.AddWithValue("@pend", P_Dgv("col_cp", iRow).Value & "")
                            TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                            TSqlCmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend=@pend" _
                                                & " where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & _
                                                Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                        End If
                    End If
                    TSqlCmd.ExecuteNonQuery()
                Else
                    ' Same rule as above, applied to the outstanding-bill table. Here no sr_no
                    ' filter is needed.
                    If P_Dgv("col_cp", iRow).Value.ToString <> "X" Then
                        If T_Bill_To_OnAccount = "Y" Then
                            TSqlCmd.Parameters.Clear()
                            TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                            TSqlCmd.CommandText = "update " & TABLE_OSBILL & " set pend='P' where " & ccc_co_query _
                                       & " and sp_type=@sp_type and ent_no=" & _
                                       Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                        Else
                            TSqlCmd.Parameters.Clear()
                            TSqlCmd.Parameters.AddWithValue("@pend", P_Dgv("col_cp", iRow).Value & "")
                            TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                            TSqlCmd.CommandText = "update " & TABLE_OSBILL & " set pend=@pend" _
                                            & " where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & _
                                            Val(P_Dgv("col_xx_ent", iRow).Value) & ""

                        End If

                    End If
                    TSqlCmd.ExecuteNonQuery()
                End If
                '---------------------------------------------------------------------------------
                If Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) <> 0 Then
                    If P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1VOU" Then
                        TSqlCmd.CommandText = "update T_AGENCY_CASH_MN  set to_adjusted_Entno=" & P_EntNo _
                                            & ",LOCK_ENTRY='YES' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) _
                                            & ""
                    ElseIf P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1JVGST" Then
                        TSqlCmd.CommandText = "update T_JV_GST   set to_adjusted_Entno=" & P_EntNo _
                                            & " where " & ccc_co_query & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) _
                                            & ""
                    ElseIf P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1UNLST" Then
                        TSqlCmd.CommandText = "update T_AGENCY_UNADJUST set status='C',to_adjusted_Entno=" & P_EntNo _
                                           & " where " & ccc_co_query & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) _
                                           & ""
                    End If

                    TSqlCmd.ExecuteNonQuery()
                    ' The source entry's ledger rows are marked 'X' in ACC_PAY, except for 1UNLST,
                    ' whose source has no ledger rows updated here.
                    If P_Dgv("col_sp_type", iRow).Value.ToString.Trim <> "1UNLST" Then
                        TSqlCmd.Parameters.Clear()
                        TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                        TSqlCmd.CommandText = "update T_TRANDATA set ACC_PAY='X' where " & ccc_co_query _
                                          & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) _
                                          & " AND SP_TYPE=@sp_type"
                        TSqlCmd.ExecuteNonQuery()
                    End If
                End If
            Next
            Dim T_Update_For_General As String = ""
            ' Writes open_close for bills flagged in Col_CloseBill, using the same "N"/"O" split
            ' as the pend update.
            If TNewForm = "Y" Then
                For iRow = 0 To (P_Dgv.Rows.Count - 2)

                    ' Only bills marked "C" or "P" in Col_CloseBill have their open_close written.
                    ' New 1SL and 1PU bills are updated in T_AGENCY and old bills in T_AGENCY_OS_BILL.
                    If P_Dgv("Col_CloseBill", iRow).Value.ToString = "C" Or P_Dgv("Col_CloseBill", iRow).Value.ToString = "P" Then

                        If P_Dgv("col_nw_old", iRow).Value = "N" Then

                            If P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1SL" Or P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1PU" Then
                                T_Update_For_General = "T_AGENCY"
                            End If
                            TSqlCmd.Parameters.Clear()
                            TSqlCmd.Parameters.AddWithValue("@close_bill", P_Dgv("Col_CloseBill", iRow).Value & "")
                            TSqlCmd.CommandText = "Update " & T_Update_For_General & " set open_close = @close_bill" & " where " & ccc_co_query & " and ent_no = " & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                            TSqlCmd.ExecuteNonQuery()
                        Else
                            If P_Dgv("col_nw_old", iRow).Value = "O" Then
                                TSqlCmd.Parameters.Clear()
                                TSqlCmd.Parameters.AddWithValue("@close_bill", P_Dgv("Col_CloseBill", iRow).Value & "")
                                TSqlCmd.CommandText = "update T_AGENCY_OS_BILL set open_close = @close_bill          where " _
                                            & ccc_co_query & " and ent_no = " & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                                TSqlCmd.ExecuteNonQuery()
                            End If
                        End If
                    End If
                Next
            End If
            ' The commit is reached only if every statement succeeded. Otherwise no change from
            ' this call remains.
            TSqlTran.Commit()
        Catch ex As Exception
            ' The failure reaches SaveData_ROLL only through the ByRef flag, which makes it return
            ' 0.
            TSqlTran.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' The connection is closed on success and on failure alike.
            If TSC1 IsNot Nothing Then
                TSC1.Close()
                TSC1 = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes an entry and undoes its effects in one transaction. It deletes the detail, cheque,
    ''' ledger (with this sp_type) and header rows, then returns linked source entries and bills to
    ''' their open state using the grid. Returns 1 on commit and 0 on any error, with no message
    ''' shown.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Integer, ByVal P_Dgv As Js_DataGridView.Js1_DataGridView, _
                            ByVal P_Receipt_Payment As String) As Integer
        T_Receipt_Payment = P_Receipt_Payment
        Dim T_ConString As String = All_sSQL_Strg

        Dim TSC1 As New SqlConnection(T_ConString)
        Dim MyDataAdapter As New SqlDataAdapter
        Dim SCB As New SqlCommandBuilder
        Dim TSqlTran As SqlTransaction
        Dim TSqlCmd As SqlCommand = TSC1.CreateCommand()
        TSC1.Open()
        'Set transaction
        TSqlTran = TSC1.BeginTransaction()
        Try
            ' The delete order is detail, cheque, ledger, then header. Because all four run in one
            ' transaction, a failure on any of them leaves every table unchanged.
            TSqlCmd.Transaction = TSqlTran
            '------------------------------------------------------------------------------------------
            'DELETE CASH
            '------------------------------------------------------------------------------------------
            TSqlCmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            TSqlCmd.ExecuteNonQuery()
            '-------------------------------------------------------------------------------------------
            TSqlCmd.CommandText = "delete from " & TABLE_NAME_DTLCHQ & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            TSqlCmd.ExecuteNonQuery()

            '-------------------------------------------------------------------------------------------
            TSqlCmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
            TSqlCmd.ExecuteNonQuery()

            '-------------------------------------------------------------------------------------------
            TSqlCmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            TSqlCmd.ExecuteNonQuery()
            Dim Xx_SpType As String
            Dim Flag_Unpaid As Integer = 0
            Dim Sp_Table_Name As String = ""
            Dim iRow As Integer
            ' For each grid row with a nonzero Col_From_Adjusted_EntNo, clears the adjustment link
            ' that the save set on the entry that number points to. The type in col_sp_type picks
            ' T_AGENCY_CASH_MN, T_JV_GST or T_AGENCY_UNADJUST.
            For iRow = 0 To (P_Dgv.Rows.Count - 2)
                Xx_SpType = P_Dgv("col_sp_type", iRow).Value.ToString.Trim
                If Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) <> 0 Then
                    If P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1VOU" Then
                        TSqlCmd.CommandText = "update T_AGENCY_CASH_MN  set to_adjusted_Entno=0,LOCK_ENTRY='' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) & ""
                        TSqlCmd.ExecuteNonQuery()
                        Flag_Unpaid = 1
                    ElseIf P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1JVGST" Then
                        TSqlCmd.CommandText = "update T_JV_GST   set to_adjusted_Entno=0 where " & ccc_co_query & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) & ""
                        TSqlCmd.ExecuteNonQuery()
                        Flag_Unpaid = 1
                    ElseIf P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1UNLST" Then
                        TSqlCmd.CommandText = "update T_AGENCY_UNADJUST set status='P',to_adjusted_Entno=0 where " & ccc_co_query & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) & ""
                        TSqlCmd.ExecuteNonQuery()
                    End If
                    ' Only 1VOU and 1JVGST set the flag, so ACC_PAY is reset to 'A' for the source
                    ' entries that SaveFinal_ROLL marked 'X'. 1UNLST is left out, matching the
                    ' save.
                    If Flag_Unpaid = 1 Then
                        TSqlCmd.Parameters.Clear()
                        TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                        TSqlCmd.CommandText = "update T_TRANDATA set ACC_PAY='A' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv("Col_From_Adjusted_EntNo", iRow).Value) & " AND SP_TYPE=@sp_type"
                        TSqlCmd.ExecuteNonQuery()
                        Flag_Unpaid = 0
                    End If
                End If

                Xx_SpType = P_Dgv("col_nw_old", iRow).Value.ToString.Trim
                ' Every linked bill goes back to pend 'P', whatever col_cp held. "N" rows use the
                ' sr_no 0 ledger row and "O" rows use T_AGENCY_OS_BILL.
                If P_Dgv("col_nw_old", iRow).Value = "N" Then
                    TSqlCmd.Parameters.Clear()
                    TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                    TSqlCmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                    TSqlCmd.ExecuteNonQuery()
                ElseIf P_Dgv("col_nw_old", iRow).Value = "O" Then
                    TSqlCmd.Parameters.Clear()
                    TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                    TSqlCmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                    TSqlCmd.ExecuteNonQuery()
                End If

                ' Only bills closed with "C" are reset to 'P'. A bill marked "P" already holds 'P'
                ' from the save.
                If P_Dgv("Col_CloseBill", iRow).Value.ToString = "C" Then
                    If P_Dgv("col_nw_old", iRow).Value = "N" Then
                        If P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1SL" Or P_Dgv("col_sp_type", iRow).Value.ToString.Trim = "1PU" Then
                            Sp_Table_Name = "T_AGENCY"
                        End If
                        TSqlCmd.CommandText = "Update " & Sp_Table_Name & " set open_close = 'P' where " & ccc_co_query & " and ent_no = " & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                        TSqlCmd.ExecuteNonQuery()

                    ElseIf P_Dgv("col_nw_old", iRow).Value = "O" Then
                        TSqlCmd.CommandText = "update T_AGENCY_OS_BILL set open_close = 'P'          where " & ccc_co_query & " and ent_no = " & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                        TSqlCmd.ExecuteNonQuery()
                    End If
                End If

            Next
            ' Reached only after every delete and update has succeeded.
            TSqlTran.Commit()
            Return 1
        Catch ex As Exception
            ' Rolls back everything from this call. Unlike the save path, no message is shown.
            TSqlTran.Rollback()
            Return 0
        Finally
            ' Close connection.
            If Not (TSC1 Is Nothing) Then
                TSC1.Close()
                TSC1 = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Records a cheque return, or cancels one, for an existing entry. It clears the bill-detail
    ''' rows and the add/less ledger rows (sr_no 2 and above), and keeps the cash/party pair at
    ''' sr_no 0 and 1. The header and ledger flags follow the return date, every bill in the grid is
    ''' reopened, and on a return a reversing ledger pair is added. Returns 1 on commit and 0 on
    ''' failure.
    ''' </summary>
    Public Function Cheq_Return_Data(ByVal P_EntNo As Integer, ByVal P_Dgv As Js_DataGridView.Js1_DataGridView, ByVal P_Receipt_Payment As String, ByVal objAddress As Obj_T_Cash_Adjusted_Mn) As Integer

        T_Receipt_Payment = P_Receipt_Payment
        Dim T_ConString As String = All_sSQL_Strg

        Dim TSC1 As New SqlConnection(T_ConString)
        Dim MyDataAdapter As New SqlDataAdapter
        Dim SCB As New SqlCommandBuilder
        Dim TSqlTran As SqlTransaction
        Dim TSqlCmd As SqlCommand = TSC1.CreateCommand()
        TSC1.Open()
        'Set transaction
        TSqlTran = TSC1.BeginTransaction()
        Dim T_Rtn_Date As String = ""
        Try
            ' Swaps the first two parts of the return date. For example, "dd/mm/yyyy" becomes
            ' "mm/dd/yyyy", built from characters 4 to 6, then 1 to 3, then 7 to 10.
            T_Rtn_Date = objAddress.T_RT_DATE.Substring(3, 3) + objAddress.T_RT_DATE.Substring(0, 3) + objAddress.T_RT_DATE.Substring(6, 4)
        Catch ex As Exception
            ' A value shorter than ten characters, or Nothing, makes the Substring calls fail.
            ' "CANCEL" then selects the undo path below instead of a return.
            T_Rtn_Date = "CANCEL"
        End Try
        Try
            TSqlCmd.Transaction = TSqlTran
            '------------------------------------------------------------------------------------------
            'DELETE CASH
            '------------------------------------------------------------------------------------------
            TSqlCmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            TSqlCmd.ExecuteNonQuery()
            '-------------------------------------------------------------------------------------------
            TSqlCmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "' and sr_no>=2"
            TSqlCmd.ExecuteNonQuery()
            ' On a return, the header gets the reordered date and chq_return 1, and all the
            ' entry's ledger rows with this sp_type are marked acc_pay 'X'.
            If T_Rtn_Date <> "CANCEL" Then
                TSqlCmd.Parameters.Clear()
                TSqlCmd.Parameters.AddWithValue("@rt_date", T_Rtn_Date)
                TSqlCmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date=@rt_date,chq_return=1 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                TSqlCmd.ExecuteNonQuery()
                TSqlCmd.Parameters.Clear()
                TSqlCmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set acc_pay='X'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                TSqlCmd.ExecuteNonQuery()
            Else
                ' On a cancel, the header's return date is cleared and chq_return is set to 0, and
                ' the ledger rows go back to acc_pay 'A'.
                TSqlCmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date=null,chq_return=0 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                TSqlCmd.ExecuteNonQuery()
                TSqlCmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set acc_pay='A'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                TSqlCmd.ExecuteNonQuery()

            End If

            Dim iRow As Integer
            ' Every linked bill is reopened to pend 'P', using the same "N" and "O" split as
            ' DataDelete_ROLL.
            For iRow = 0 To (P_Dgv.Rows.Count - 2)
                TSqlCmd.Parameters.Clear()
                TSqlCmd.Parameters.AddWithValue("@sp_type", P_Dgv("col_sp_type", iRow).Value & "")
                If P_Dgv("col_nw_old", iRow).Value = "N" Then
                    TSqlCmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                    TSqlCmd.ExecuteNonQuery()
                Else
                    TSqlCmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv("col_xx_ent", iRow).Value) & ""
                    TSqlCmd.ExecuteNonQuery()
                End If
            Next
            TSqlCmd.Parameters.Clear()
            ' Only a real return adds ledger rows, and a cancel adds none.
            If T_Rtn_Date <> "CANCEL" Then
                '------------------------------------
                Dim Obj_DataAccess As New DataAccess
                Dim Dt_Table As DataTable = Nothing
                Try


                    Dt_Table = Obj_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)
                    Dim Table_Row As DataRow = Dt_Table.NewRow()
                    Table_Row("co_path") = ccc_co_path
                    Table_Row("co_code") = ccc_co_code
                    Table_Row("ent_no") = P_EntNo
                    Table_Row("ent_date") = objAddress.T_RT_DATE
                    Table_Row("tr_type") = TABLE_TRTYPE
                    ' sr_no 102 debits REC_AMT with the same codes that sr_no 0 credited, which
                    ' offsets the original pair. It is dated with the return date.
                    Table_Row("sr_no") = 102
                    Table_Row("ncbill_no") = objAddress.T_NCSRAL_NO
                    Table_Row("tr_code") = objAddress.T_SUP_CODE
                    Table_Row("ac_code") = objAddress.T_AC_CODE
                    Table_Row("dr_amount") = objAddress.T_REC_AMT
                    Table_Row("cr_amount") = 0.0
                    Table_Row("remark_1") = objAddress.T_REMARK_1
                    Table_Row("remark_2") = objAddress.T_REMARK_2
                    Table_Row("acc_pay") = "X"
                    Table_Row("sp_type") = TABLE_SPTYPE
                    Table_Row("chq_dd_no") = objAddress.T_CHQ_NO
                    Table_Row("cbj") = ""
                    Table_Row("pend") = ""
                    Table_Row("bill_no") = objAddress.T_SRAL_NO
                    Table_Row("chq_sele") = 0
                    Table_Row("cr_amt") = 0
                    Table_Row("db_amt") = 0
                    Table_Row("chq_code") = 0
                    Table_Row("cb_ent") = 0
                    Table_Row("tik_un") = 0
                    Dt_Table.Rows.Add(Table_Row)
                    Table_Row = Dt_Table.NewRow()
                    Table_Row("co_path") = ccc_co_path
                    Table_Row("co_code") = ccc_co_code
                    Table_Row("ent_no") = P_EntNo
                    Table_Row("ent_date") = objAddress.T_RT_DATE
                    Table_Row("tr_type") = TABLE_TRTYPE
                    ' sr_no 103 mirrors row 1, crediting REC_AMT with the codes swapped.
                    Table_Row("sr_no") = 103

                    Table_Row("ncbill_no") = objAddress.T_NCSRAL_NO
                    Table_Row("tr_code") = objAddress.T_AC_CODE
                    Table_Row("ac_code") = objAddress.T_SUP_CODE


                    Table_Row("dr_amount") = 0.0
                    Table_Row("cr_amount") = objAddress.T_REC_AMT
                    Table_Row("remark_1") = objAddress.T_REMARK_1
                    Table_Row("remark_2") = objAddress.T_REMARK_2
                    Table_Row("acc_pay") = "X"
                    Table_Row("sp_type") = TABLE_SPTYPE
                    Table_Row("chq_dd_no") = objAddress.T_CHQ_NO
                    Table_Row("cbj") = ""
                    Table_Row("pend") = ""
                    Table_Row("bill_no") = objAddress.T_SRAL_NO
                    Table_Row("chq_sele") = 0
                    Table_Row("cr_amt") = 0
                    Table_Row("db_amt") = 0
                    Table_Row("chq_code") = 0
                    Table_Row("cb_ent") = 0
                    Table_Row("tik_un") = 0
                    Dt_Table.Rows.Add(Table_Row)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    ' Leaves through Finally without calling Commit, so the statements already run
                    ' are never committed.
                    Return 0
                End Try
                TSqlCmd.CommandType = CommandType.Text
                TSqlCmd.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA
                MyDataAdapter = New SqlDataAdapter(TSqlCmd)
                SCB = New SqlCommandBuilder(MyDataAdapter)
                ' The reversing pair is inserted through the same transaction as the updates
                ' above.
                MyDataAdapter.Update(Dt_Table)
                '------------------------------------
            End If

            ' The deletes, flag updates, bill reopening and any reversing pair take effect
            ' together here.
            TSqlTran.Commit()
            Return 1
        Catch ex As Exception
            TSqlTran.Rollback()
            Return 0
        Finally
            ' Close connection.
            If Not (TSC1 Is Nothing) Then
                TSC1.Close()
                TSC1 = Nothing
            End If
        End Try
    End Function
End Class
End Namespace
