' Saves, deletes and marks as returned the cash payment vouchers of an agency book. Each voucher
' has a header row in T_AGENCY_CASH_MN, bill lines in T_AGENCY_CASH_RPD, cheque lines in
' T_AGENCY_CHQDETAIL and paired debit/credit ledger rows in T_AGENCY_TRANDATA under sp_type 1VOU.
' SaveData_ROLL copies the header object and the bill and cheque grids into DataTables, and builds
' the ledger pairs through Save_AddLess_Entery_To_Trandata. It then hands everything to
' SaveFinal_ROLL, which writes it in one SQL transaction and updates the source bills' pend,
' open_close and adjustment links. DataDelete_ROLL and Cheq_Return_Data undo or reverse those
' effects, each in its own transaction.
Imports SybeLor.LibAlveZo.Objects
Imports EltaNex.EltaNex

Namespace BusinessLogic
    ''' <summary>
    ''' Several fields carry state from SaveData_ROLL into SaveFinal_ROLL and the add/less helper:
    ''' the entry number and the on-account flag. Two saves running at once on one instance would
    ''' overwrite each other's values.
    ''' </summary>
    Public Class BLogic_NNN_T_Agcy_CashMn_NewPay

        ''' <summary>
        ''' Used by GetDataObj. SaveData_ROLL declares a local of the same name, which hides this
        ''' field inside that method.
        ''' </summary>
        Private Obj_DataAccess As New DataAccess
        Private T_Receipt_Payment As String = ""
        Private T_Old_Acc_Bill As String = ""
        Private T_New_Acc_Bill As String = ""
        ''' <summary>
        ''' Is "Y" only when an edit turns a bill-wise entry (ACC_BILL "B") into an on-account one
        ''' ("A"). SaveFinal_ROLL reads it to skip the add/less ledger rows and the bill lines, and
        ''' to force pend 'P' on source bills. SaveData_ROLL resets it to "N" on every call.
        ''' </summary>
        Private T_Bill_To_OnAccount As String = "N"
        ''' <summary>
        ''' Entry number of the header being saved, set by SaveData_ROLL once the number is known.
        ''' Save_AddLess_Entery_To_Trandata stamps it on every row it creates, so it must be set
        ''' before those calls.
        ''' </summary>
        Private T_EntNo As Integer = 0
        ''' <summary>
        ''' Copied from P_Cash_Adjust and passed on to SaveFinal_ROLL. A nonzero value there stops
        ''' all ledger rows from being written.
        ''' </summary>
        Private T_Cash_Adjust As Integer = 0
        Private TT_LastYear_Get_AcCode As Integer = 0
        ''' <summary>
        ''' Private and never reassigned in this class, so the open_close step in SaveFinal_ROLL
        ''' always runs.
        ''' </summary>
        Private TNewForm As String = "Y"
        ''' <summary>
        ''' Header, bill-line and cheque-line tables. Every row of one voucher carries the same
        ''' CO_PATH and ENT_NO across them, which is how the delete statements find them.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME As String = "T_AGENCY_CASH_MN"
        Private Shared ReadOnly TABLE_NAME_DTL As String = "T_AGENCY_CASH_RPD"
        Private Shared ReadOnly TABLE_NAME_DTLCHQ As String = "T_AGENCY_CHQDETAIL"
        ''' <summary>
        ''' Marks every ledger row this class writes. The deletes in SaveFinal_ROLL, DataDelete_ROLL
        ''' and Cheq_Return_Data filter on it, so rows with the same ent_no under other sp_types are
        ''' left alone.
        ''' </summary>
        Private Shared ReadOnly TABLE_SPTYPE As String = "1VOU"
        Private Shared ReadOnly TABLE_TRTYPE As String = "VOU"
        ''' <summary>
        ''' Holds the source bills whose col_nw_old is not "N". Bills marked "N" have their pend
        ''' flag on their sr_no 0 row in T_AGENCY_TRANDATA instead.
        ''' </summary>
        Private Shared ReadOnly TABLE_OSBILL As String = "T_AGENCY_OS_BILL"
        Private Shared ReadOnly TABLE_T_AGENCY_TRANDATA As String = "T_AGENCY_TRANDATA"

        ''' <summary>
        ''' Runs the given query through DataAccess and maps only the first row onto a new header
        ''' object; with no rows it returns Nothing. Besides the header columns, the result must
        ''' carry the name columns book, ac_name, supplier, pbank and BRK_AC_NAME. A missing column
        ''' makes DataRow.Item throw.
        ''' </summary>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Agency_Cash_Mn

            Dim tblRec As New DataTable
            tblRec = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim objAddress As New Obj_T_Agency_Cash_Mn
            If tblRec.Rows.Count > 0 Then
                objAddress.T_CO_PATH = tblRec.Rows(0).Item("co_path").ToString
                ' Val turns empty or non-numeric text into 0, and DBNull.ToString gives an empty
                ' string, so Val fields cope with NULLs. The CDec, CInt and CBool conversions
                ' further down throw on empty text, so those columns must hold values.
                objAddress.T_ENT_NO = Val(tblRec.Rows(0).Item("ent_no").ToString)
                objAddress.T_SRAL_NO = Val(tblRec.Rows(0).Item("sral_no").ToString)
                objAddress.T_CSRAL_NO = tblRec.Rows(0).Item("csral_no").ToString
                objAddress.T_NCSRAL_NO = tblRec.Rows(0).Item("ncsral_no").ToString
                objAddress.T_REC_PAY = tblRec.Rows(0).Item("rec_pay").ToString
                objAddress.T_TR_CODE = Val(tblRec.Rows(0).Item("tr_code").ToString)
                objAddress.T_AC_CODE = Val(tblRec.Rows(0).Item("ac_code").ToString)
                objAddress.T_REC_DATE = tblRec.Rows(0).Item("rec_date").ToString
                objAddress.T_REC_AMT = Val(tblRec.Rows(0).Item("rec_amt").ToString)
                objAddress.T_ACC_BILL = tblRec.Rows(0).Item("acc_bill").ToString
                objAddress.T_REMARK_1 = tblRec.Rows(0).Item("remark_1").ToString
                objAddress.T_REMARK_2 = tblRec.Rows(0).Item("remark_2").ToString
                objAddress.T_CHQ_NO = tblRec.Rows(0).Item("chq_no").ToString
                objAddress.T_CHQ_DATE = tblRec.Rows(0).Item("chq_date").ToString
                objAddress.T_CHQ_CODE = Val(tblRec.Rows(0).Item("chq_code").ToString)
                objAddress.T_CHQ_STK = tblRec.Rows(0).Item("chq_stk").ToString
                objAddress.T_SLIP_NO = tblRec.Rows(0).Item("slip_no").ToString
                ' CBool accepts the "True"/"False" text of a bit column, or numeric text. An empty
                ' value throws.
                objAddress.T_CHQ_RETURN = CBool(tblRec.Rows(0).Item("chq_return").ToString)
                objAddress.T_RT_DATE = tblRec.Rows(0).Item("rt_date").ToString
                objAddress.T_PEND = tblRec.Rows(0).Item("pend").ToString
                objAddress.T_INT_BRANCH_NO = tblRec.Rows(0).Item("int_branch_no").ToString
                objAddress.T_OPEN_CLOSE = tblRec.Rows(0).Item("open_close").ToString

                'AGENCY TABLES.
                objAddress.T_REC_UNPAID = CDec(tblRec.Rows(0).Item("Rec_UnPaid").ToString)
                objAddress.T_To_Adjusted_EntNo = CInt(tblRec.Rows(0).Item("To_Adjusted_EntNo").ToString)
                objAddress.T_Lock_Entry = CStr(tblRec.Rows(0).Item("Lock_Entry").ToString)
                objAddress.T_SUP_CODE = Val(tblRec.Rows(0).Item("sup_code").ToString)
                objAddress.T_COMMI_PER = CDec(tblRec.Rows(0).Item("commi_per").ToString)
                objAddress.T_COMMI_AMT = CDec(tblRec.Rows(0).Item("commi_amt").ToString)
                objAddress.T_COMMI_PAID = CStr(tblRec.Rows(0).Item("commi_paid").ToString)
                objAddress.T_REC_UNPAID = CDec(tblRec.Rows(0).Item("REC_UNPAID").ToString)
                objAddress.T_GST_AMT = CDec(tblRec.Rows(0).Item("gst_amt").ToString)
                objAddress.T_COMMI_DATE = tblRec.Rows(0).Item("commi_date").ToString
                objAddress.T_TDS_AMT = CDec(tblRec.Rows(0).Item("tds_amt").ToString)
                objAddress.T_ONACC_SRNO = CInt(tblRec.Rows(0).Item("ONACC_SRNO").ToString)
                objAddress.T_ONACC_AMT = CDec(tblRec.Rows(0).Item("ONACC_AMT").ToString)
                objAddress.T_NewCbForm = tblRec.Rows(0).Item("NewCbForm").ToString
                objAddress.T_ONCOMMI_AMT = CDec(tblRec.Rows(0).Item("ONCOMMI_AMT").ToString)
                objAddress.T_ONACCOUNT = tblRec.Rows(0).Item("ONACCOUNT").ToString
                objAddress.T_CPAID_NCVOU_NO = tblRec.Rows(0).Item("CPAID_NCVOU_NO").ToString
                objAddress.T_BRK_AC_CODE = Val(tblRec.Rows(0).Item("BRK_AC_CODE").ToString)
                objAddress.T_NCBILL_NO = CStr(tblRec.Rows(0).Item("ncbill_no").ToString)
                objAddress.T_COMMI_PAID_DTL = tblRec.Rows(0).Item("COMMI_PAID_DTL").ToString


                objAddress.T_BOOK_NAME = tblRec.Rows(0).Item("book").ToString
                objAddress.T_AC_NAME = tblRec.Rows(0).Item("ac_name").ToString
                objAddress.T_SUP_NAME = tblRec.Rows(0).Item("supplier").ToString
                objAddress.T_PARTY_BANK = tblRec.Rows(0).Item("pbank").ToString
                objAddress.T_BRK_AC_NAME = tblRec.Rows(0).Item("BRK_AC_NAME").ToString
            Else
                ' Callers test for Nothing to tell "no such entry" apart from a loaded one.
                objAddress = Nothing
            End If
            Return objAddress
        End Function

        ''' <summary>
        ''' Builds the whole voucher in memory and passes it to SaveFinal_ROLL. It returns -1 when
        ''' the entry being edited is not found, and 0 after any failure (a message box has already
        ''' been shown). It returns 1 when SaveFinal_ROLL reports no error. P_BtnClick 2 is the edit
        ''' case. Grid rows are read by column name, so P_Dgv must have every column used below.
        ''' </summary>
        Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Agency_Cash_Mn _
                                , ByVal P_Dgv As Js_DataGridView.Js1_DataGridView _
                                , ByVal P_Tmp_Data_Table As System.Data.DataTable _
                                , ByVal P_BtnClick As Integer _
                                , ByVal P_Receipt_Payment As String _
                                , ByVal p_adls_cd1 As Integer _
                                , ByVal p_adls_cd2 As Integer _
                                , ByVal p_adls_cd3 As Integer _
                                , ByVal p_adls_cd4 As Integer _
                                , ByVal p_adls_cd5 As Integer _
                                , ByVal p_adls_cdBC As Integer _
                                , ByVal p_adls_cd6 As Integer _
                                , ByVal p_adls_cd7 As Integer _
                                , ByVal p_old_acc_bill As String _
                                , ByVal P_Cash_Adjust As Integer _
                                , ByVal P_LastYear_Get_AcCode As Integer _
                                , ByVal P_DgvChqDetail As Js_DataGridView.Js1_DataGridView) As Integer


            Dim T_EntNo1 As Integer
            Dim Tbl_Dt1_Qry As System.Data.DataTable = Nothing
            Dim Dtr_Dt1_Qry As DataRow
            Dim Dtl_Dt1_Obj As New Obj_T_Agency_Cash_Rpd
            Dim Tbl_AccTranData_Qry As System.Data.DataTable = Nothing
            Dim Dtr_ChqDetail_Qry As DataRow
            Dim Tbl_ChqDetail_Obj As New Obj_T_Agency_ChqDetail
            Dim SaveGrid_DataTable As System.Data.DataTable = Nothing
            Dim SaveChqGrid_DataTable As System.Data.DataTable = Nothing
            Dim Dtr_TranData_Qry As DataRow
            Dim Tbl_TranData_Qry As System.Data.DataTable = Nothing
            Dim Tbl_TranData1_Qry As System.Data.DataTable = Nothing
            ' These values are kept in fields because SaveFinal_ROLL and the add/less helper read
            ' them later, not from parameters.
            T_Receipt_Payment = P_Receipt_Payment
            T_Old_Acc_Bill = p_old_acc_bill
            T_New_Acc_Bill = objAddress.T_ACC_BILL
            T_Cash_Adjust = P_Cash_Adjust
            TT_LastYear_Get_AcCode = P_LastYear_Get_AcCode
            T_Bill_To_OnAccount = "N"
            ' Example: an edit (2) of an entry saved with "B" and now set to "A" gives "Y". A new
            ' save, or an edit from "A" to "B", leaves "N".
            If P_BtnClick = 2 Then
                If T_Old_Acc_Bill = "B" Then
                    If T_New_Acc_Bill = "A" Then
                        T_Bill_To_OnAccount = "Y"
                    End If
                End If
            End If
            '---------------------------------

            Dim Obj_DataAccess As New DataAccess

            ''START MAIN  DETAILS
            Try
                Dim Dtr_Main_Qry As DataRow

                ' A nonzero number means an existing header is reloaded and changed in place. If
                ' no row is found, -1 is returned before anything is built or written.
                If objAddress.T_ENT_NO <> 0 Then
                    Tbl_Dt1_Qry = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                    If Tbl_Dt1_Qry Is Nothing OrElse Tbl_Dt1_Qry.Rows.Count = 0 Then
                        Return -1
                    End If
                    Dtr_Main_Qry = Tbl_Dt1_Qry.Rows(0)
                Else
                    ' A new header starts as an empty row from the table's schema. It is added to
                    ' the table only after its number is assigned below.
                    Tbl_Dt1_Qry = Obj_DataAccess.GetSchema(TABLE_NAME)
                    Dtr_Main_Qry = Tbl_Dt1_Qry.NewRow
                End If
                ' On edit these assignments modify the fetched row, so the adapter in
                ' SaveFinal_ROLL updates it rather than inserting.
                Dtr_Main_Qry.Item("CO_PATH") = ccc_co_path
                Dtr_Main_Qry.Item("ENT_NO") = objAddress.T_ENT_NO
                Dtr_Main_Qry.Item("SRAL_NO") = objAddress.T_SRAL_NO
                Dtr_Main_Qry.Item("CSRAL_NO") = objAddress.T_CSRAL_NO
                Dtr_Main_Qry.Item("NCSRAL_NO") = objAddress.T_NCSRAL_NO
                Dtr_Main_Qry.Item("REC_PAY") = objAddress.T_REC_PAY
                Dtr_Main_Qry.Item("TR_CODE") = objAddress.T_TR_CODE
                Dtr_Main_Qry.Item("AC_CODE") = objAddress.T_AC_CODE
                Dtr_Main_Qry.Item("REC_DATE") = objAddress.T_REC_DATE
                Dtr_Main_Qry.Item("REC_AMT") = objAddress.T_REC_AMT
                Dtr_Main_Qry.Item("ACC_BILL") = objAddress.T_ACC_BILL
                Dtr_Main_Qry.Item("REMARK_1") = objAddress.T_REMARK_1
                Dtr_Main_Qry.Item("REMARK_2") = objAddress.T_REMARK_2
                Dtr_Main_Qry.Item("CHQ_NO") = objAddress.T_CHQ_NO
                Dtr_Main_Qry.Item("CHQ_DATE") = objAddress.T_CHQ_DATE
                Dtr_Main_Qry.Item("CHQ_CODE") = objAddress.T_CHQ_CODE
                Dtr_Main_Qry.Item("CHQ_STK") = objAddress.T_CHQ_STK
                Dtr_Main_Qry.Item("SLIP_NO") = objAddress.T_SLIP_NO
                Dtr_Main_Qry.Item("CHQ_RETURN") = objAddress.T_CHQ_RETURN
                Dtr_Main_Qry.Item("RT_DATE") = objAddress.T_RT_DATE
                Dtr_Main_Qry.Item("PEND") = objAddress.T_PEND
                Dtr_Main_Qry.Item("INT_BRANCH_NO") = objAddress.T_INT_BRANCH_NO
                Dtr_Main_Qry.Item("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
                Dtr_Main_Qry.Item("Rec_UnPaid") = CDec(objAddress.T_REC_UNPAID)
                Dtr_Main_Qry.Item("SUP_CODE") = CInt(objAddress.T_SUP_CODE)
                Dtr_Main_Qry.Item("COMMI_PAID_DTL") = objAddress.T_COMMI_PAID_DTL
                Dtr_Main_Qry.Item("COMMI_PER") = CDec(objAddress.T_COMMI_PER)
                Dtr_Main_Qry.Item("COMMI_AMT") = CDec(objAddress.T_COMMI_AMT)
                Dtr_Main_Qry.Item("COMMI_PAID") = objAddress.T_COMMI_PAID
                Dtr_Main_Qry.Item("REC_UNPAID") = CDec(objAddress.T_REC_UNPAID)
                Dtr_Main_Qry.Item("GST_AMT") = CDec(objAddress.T_GST_AMT)
                Dtr_Main_Qry.Item("ONACC_SRNO") = objAddress.T_ONACC_SRNO
                Dtr_Main_Qry.Item("ONACC_AMT") = objAddress.T_ONACC_AMT
                Dtr_Main_Qry.Item("TDS_AMT") = objAddress.T_TDS_AMT
                Dtr_Main_Qry.Item("NewCbForm") = objAddress.T_NewCbForm
                Dtr_Main_Qry.Item("ONCOMMI_AMT") = objAddress.T_ONCOMMI_AMT
                Dtr_Main_Qry.Item("CPAID_NCVOU_NO") = objAddress.T_CPAID_NCVOU_NO

                ' A commission date whose text starts with a space is stored as NULL. Empty text
                ' makes Substring throw, which the Catch below turns into a return of 0.
                If objAddress.T_COMMI_DATE.ToString.Substring(0, 1) = " " Then
                    Dtr_Main_Qry.Item("COMMI_DATE") = DBNull.Value
                Else
                    Dtr_Main_Qry.Item("COMMI_DATE") = objAddress.T_COMMI_DATE
                End If

                Dtr_Main_Qry.Item("To_Adjusted_EntNo") = objAddress.T_To_Adjusted_EntNo
                Dtr_Main_Qry.Item("Lock_Entry") = objAddress.T_Lock_Entry
                Dtr_Main_Qry.Item("ONACCOUNT") = objAddress.T_ONACCOUNT
                Dtr_Main_Qry.Item("BRK_AC_CODE") = objAddress.T_BRK_AC_CODE

                '-----------------------------            
                If objAddress.T_ENT_NO = 0 Then
                    ' Example: if GetMaxID returns 57, the row is stored with 58 while
                    ' objAddress.T_ENT_NO keeps 57. The two assignments below read the number back
                    ' from the row, so the detail, cheque and ledger rows all get 58.
                    objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                    Dtr_Main_Qry.Item("ENT_NO") = objAddress.T_ENT_NO + 1
                    Tbl_Dt1_Qry.Rows.Add(Dtr_Main_Qry)
                End If
                ' T_EntNo1 goes on the bill, cheque and payment rows and is passed to
                ' SaveFinal_ROLL. T_EntNo is the field the add/less helper reads. Both come from
                ' the row, so they hold the final number on both the new and edit paths.
                T_EntNo1 = Dtr_Main_Qry.Item("ent_no").ToString
                T_EntNo = Dtr_Main_Qry.Item("ent_no").ToString

            Catch ex As Exception
                ' Only in-memory rows exist at this point, so a failure here leaves the database
                ' unchanged.
                MsgBox(ex.Message)
                Return 0 'fail
            End Try
            '-----------------------------
            ''END MAIN  DETAILS

            ''START DETAIL  DETAILS
            Dim No_Sr As Integer
            SaveGrid_DataTable = Nothing

            Try
                '-------------- Adding grid Data to new Grid DataTable
                For No_Sr = 0 To P_Dgv.Rows.Count - 2
                    ' The schema is fetched once, on the first line, so the table exists only when
                    ' there is at least one line.
                    If No_Sr = 0 Then
                        SaveGrid_DataTable = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                    End If
                    Dtr_Dt1_Qry = SaveGrid_DataTable.NewRow
                    Dtr_Dt1_Qry.Item("CO_PATH") = ccc_co_path
                    Dtr_Dt1_Qry.Item("ENT_NO") = T_EntNo1
                    ' Bill lines are numbered from 0 in grid order. The edit path deletes and
                    ' reinserts them all, so numbers never clash.
                    Dtr_Dt1_Qry.Item("NO_SR") = No_Sr
                    Dtr_Dt1_Qry.Item("STATUS") = P_Dgv.Item("col_cp", No_Sr).Value.ToString
                    ' The "N"/"O" value stored here is the same one SaveFinal_ROLL uses to decide
                    ' which source table holds the bill's status.
                    Dtr_Dt1_Qry.Item("NEW") = P_Dgv.Item("col_nw_old", No_Sr).Value

                    Dtr_Dt1_Qry.Item("INVOICE") = P_Dgv.Item("col_invno", No_Sr).Value
                    Dtr_Dt1_Qry.Item("BILL_DATE") = P_Dgv.Item("col_date", No_Sr).Value
                    Dtr_Dt1_Qry.Item("BILL_AMT") = Val(P_Dgv.Item("col_invamt", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("REC_AMT") = Val(P_Dgv.Item("col_part_rec", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("PART_RECRG") = Val(P_Dgv.Item("col_part_recRg", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("TDS_AMT") = Val(P_Dgv.Item("col_tds_amt", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("OUT_AMT") = Val(P_Dgv.Item("col_osamt", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("ADJUST") = Val(P_Dgv.Item("col_adj", No_Sr).Value)

                    Dtr_Dt1_Qry.Item("TOT_DISC") = Val(P_Dgv.Item("col_total_Addless", No_Sr).Value)

                    Dtr_Dt1_Qry.Item("SP_TYPE") = P_Dgv.Item("col_sp_type", No_Sr).Value
                    Dtr_Dt1_Qry.Item("XX_ENT") = Val(P_Dgv.Item("col_xx_ent", No_Sr).Value)

                    Dtr_Dt1_Qry.Item("PER_1") = Val(P_Dgv.Item("col_per1", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("AMT_1") = Val(P_Dgv.Item("col_amt1", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("PER_2") = Val(P_Dgv.Item("col_per2", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("AMT_2") = Val(P_Dgv.Item("col_amt2", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("PER_3") = Val(P_Dgv.Item("col_per3", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("AMT_3") = Val(P_Dgv.Item("col_amt3", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("PER_4") = Val(P_Dgv.Item("col_per4", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("AMT_4") = Val(P_Dgv.Item("col_amt4", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("PER_5") = Val(P_Dgv.Item("col_per5", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("AMT_5") = Val(P_Dgv.Item("col_amt5", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("PER_6") = Val(P_Dgv.Item("col_per6", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("AMT_6") = Val(P_Dgv.Item("col_amt6", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("PER_7") = Val(P_Dgv.Item("col_per7", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("AMT_7") = Val(P_Dgv.Item("col_amt7", No_Sr).Value)

                    Dtr_Dt1_Qry.Item("ac_adls_code6") = Val(P_Dgv.Item("col_addless6_code", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("ac_adls_code7") = Val(P_Dgv.Item("col_addless7_code", No_Sr).Value)

                    Dtr_Dt1_Qry.Item("RG_PEND") = P_Dgv.Item("col_rg_pend", No_Sr).Value.ToString
                    Dtr_Dt1_Qry.Item("RD_PEND") = P_Dgv.Item("col_rd_pend", No_Sr).Value.ToString
                    Dtr_Dt1_Qry.Item("RC_REM") = P_Dgv.Item("col_note", No_Sr).Value.ToString

                    Dtr_Dt1_Qry.Item("SELEC") = ""

                    Dtr_Dt1_Qry.Item("PM_1") = P_Dgv.Item("col_pm1", No_Sr).Value
                    Dtr_Dt1_Qry.Item("PM_2") = P_Dgv.Item("col_pm2", No_Sr).Value
                    Dtr_Dt1_Qry.Item("PM_3") = P_Dgv.Item("col_pm3", No_Sr).Value
                    Dtr_Dt1_Qry.Item("PM_4") = P_Dgv.Item("col_pm4", No_Sr).Value
                    Dtr_Dt1_Qry.Item("PM_5") = P_Dgv.Item("col_pm5", No_Sr).Value
                    Dtr_Dt1_Qry.Item("PM_6") = P_Dgv.Item("col_pm6", No_Sr).Value
                    Dtr_Dt1_Qry.Item("PM_7") = P_Dgv.Item("col_pm7", No_Sr).Value

                    Dtr_Dt1_Qry.Item("Per_BC") = Val(P_Dgv.Item("Col_PerBC", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("Amt_BC") = Val(P_Dgv.Item("Col_AmtBC", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("CloseBill") = P_Dgv.Item("Col_CloseBill", No_Sr).Value.ToString
                    Dtr_Dt1_Qry.Item("AGCY_SRNO") = Val(P_Dgv.Item("Col_AgcySrNo", No_Sr).Value)
                    Dtr_Dt1_Qry.Item("RD_TO_PCS") = Val(P_Dgv.Item("Col_Rd_pcs", No_Sr).Value.ToString)
                    Dtr_Dt1_Qry.Item("RD_TO_QTY") = Val(P_Dgv.Item("Col_Rd_qty", No_Sr).Value.ToString)
                    Dtr_Dt1_Qry.Item("RD_PQ") = P_Dgv.Item("Col_Rd_PQ", No_Sr).Value.ToString
                    Dtr_Dt1_Qry.Item("TAXABLE_AMT") = Val(P_Dgv.Item("col_TaxableAmt", No_Sr).Value.ToString)

                    ' Only lines of sp_type 1VOU, 1JVGST or 1SL_RT keep the entry they were
                    ' adjusted from; any other type stores 0 and an empty type. SaveFinal_ROLL
                    ' reads the grid column itself, not this stored value, when it links
                    ' adjustments.
                    If P_Dgv.Item("col_sp_type", No_Sr).Value.ToString = "1VOU" Or
                       P_Dgv.Item("col_sp_type", No_Sr).Value.ToString = "1JVGST" Or
                       P_Dgv.Item("col_sp_type", No_Sr).Value.ToString = "1SL_RT" Then

                        Dtr_Dt1_Qry.Item("From_Adjusted_EntNo") = P_Dgv.Item("Col_From_Adjusted_EntNo", No_Sr).Value.ToString
                        Dtr_Dt1_Qry.Item("From_Adjusted_SpType") = P_Dgv.Item("Col_From_Adjusted_SpType", No_Sr).Value.ToString
                    Else
                        Dtr_Dt1_Qry.Item("From_Adjusted_EntNo") = 0
                        Dtr_Dt1_Qry.Item("From_Adjusted_SpType") = ""
                    End If

                    SaveGrid_DataTable.Rows.Add(Dtr_Dt1_Qry)
                Next
                '-----------------------------
            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0 'fail
            End Try
            ''END DETAIL  DETAILS
            SaveChqGrid_DataTable = Nothing
            ' Cheque lines are optional. A Nothing grid leaves SaveChqGrid_DataTable as Nothing,
            ' and SaveFinal_ROLL then writes no cheque lines.
            If P_DgvChqDetail IsNot Nothing Then
                Try

                    '-------------- Adding grid Data to new Grid DataTable
                    For No_Sr = 0 To P_DgvChqDetail.Rows.Count - 2
                        If No_Sr = 0 Then
                            SaveChqGrid_DataTable = Obj_DataAccess.GetSchema(TABLE_NAME_DTLCHQ)
                        End If
                        Dtr_ChqDetail_Qry = SaveChqGrid_DataTable.NewRow
                        Dtr_ChqDetail_Qry.Item("CO_PATH") = ccc_co_path
                        Dtr_ChqDetail_Qry.Item("ENT_NO") = T_EntNo1
                        ' Cheque lines are numbered from 1, unlike bill lines, which start at 0.
                        ' All cheque cells, the amount included, are stored as their text.
                        Dtr_ChqDetail_Qry.Item("SR_NO") = No_Sr + 1
                        Dtr_ChqDetail_Qry.Item("CHQ_NO") = P_DgvChqDetail.Item("col_chqno", No_Sr).Value.ToString
                        Dtr_ChqDetail_Qry.Item("CHQ_DATE") = P_DgvChqDetail.Item("col_chqdate", No_Sr).Value.ToString
                        Dtr_ChqDetail_Qry.Item("CHQ_CODE") = P_DgvChqDetail.Item("Col_ChqBank_Code", No_Sr).Value.ToString
                        Dtr_ChqDetail_Qry.Item("CHQ_BANK") = P_DgvChqDetail.Item("col_chqbank", No_Sr).Value.ToString
                        Dtr_ChqDetail_Qry.Item("CHQ_AMT") = P_DgvChqDetail.Item("col_chqamt", No_Sr).Value.ToString
                        SaveChqGrid_DataTable.Rows.Add(Dtr_ChqDetail_Qry)
                    Next
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Return 0 'fail
                End Try
            End If
            ''END CHQ DETAIL  DETAILS

            ''START TRAN  DETAILS
            '---------- Transaction
            Dim i As Integer
            Try
                Tbl_TranData_Qry = Nothing
                ' The payment itself is a pair of ledger rows, sr_no 0 and 1, that mirror each
                ' other.
                Tbl_TranData_Qry = Obj_DataAccess.GetSchema(TABLE_T_AGENCY_TRANDATA)

                Dtr_TranData_Qry = Tbl_TranData_Qry.NewRow
                Dtr_TranData_Qry.Item("co_path") = ccc_co_path
                Dtr_TranData_Qry.Item("co_code") = ccc_co_code
                Dtr_TranData_Qry.Item("ent_no") = T_EntNo1
                Dtr_TranData_Qry.Item("ent_date") = objAddress.T_REC_DATE
                Dtr_TranData_Qry.Item("tr_type") = TABLE_TRTYPE
                Dtr_TranData_Qry.Item("sr_no") = 0
                Dtr_TranData_Qry.Item("ncbill_no") = objAddress.T_NCSRAL_NO
                Dtr_TranData_Qry.Item("tr_code") = objAddress.T_SUP_CODE
                Dtr_TranData_Qry.Item("ac_code") = objAddress.T_AC_CODE
                ' Row 0 credits REC_AMT with tr_code as the supplier and ac_code as the account;
                ' row 1 swaps the codes and debits it. Example: REC_AMT 10000 gives row 0 cr 10000
                ' / dr 0 and row 1 dr 10000 / cr 0, so the pair nets to zero.
                Dtr_TranData_Qry.Item("dr_amount") = 0
                Dtr_TranData_Qry.Item("cr_amount") = objAddress.T_REC_AMT

                ' remark_1 is cut to its first 199 characters; a 250-character remark keeps 199
                ' and drops 51. remark_2 is copied whole.
                If objAddress.T_REMARK_1.ToString.Length > 199 Then
                    Dtr_TranData_Qry.Item("remark_1") = objAddress.T_REMARK_1.ToString.Substring(0, 199)
                Else
                    Dtr_TranData_Qry.Item("remark_1") = objAddress.T_REMARK_1
                End If
                Dtr_TranData_Qry.Item("remark_2") = objAddress.T_REMARK_2
                Dtr_TranData_Qry.Item("acc_pay") = objAddress.T_ACC_BILL
                Dtr_TranData_Qry.Item("sp_type") = TABLE_SPTYPE
                Dtr_TranData_Qry.Item("chq_dd_no") = objAddress.T_CHQ_NO
                Dtr_TranData_Qry.Item("cbj") = ""
                Dtr_TranData_Qry.Item("pend") = ""
                ' bill_no takes SRAL_NO and ncbill_no takes NCSRAL_NO on both rows of the pair.
                ' The add/less rows store bill_no 0 instead.
                Dtr_TranData_Qry.Item("bill_no") = objAddress.T_SRAL_NO
                Dtr_TranData_Qry.Item("chq_sele") = 0
                Dtr_TranData_Qry.Item("cr_amt") = 0
                Dtr_TranData_Qry.Item("db_amt") = 0
                Dtr_TranData_Qry.Item("chq_code") = 0
                Dtr_TranData_Qry.Item("cb_ent") = 0
                Dtr_TranData_Qry.Item("tik_un") = 0

                Tbl_TranData_Qry.Rows.Add(Dtr_TranData_Qry)
                ''----------------                
                Dtr_TranData_Qry = Tbl_TranData_Qry.NewRow
                Dtr_TranData_Qry.Item("co_path") = ccc_co_path
                Dtr_TranData_Qry.Item("co_code") = ccc_co_code
                Dtr_TranData_Qry.Item("ent_no") = T_EntNo1
                Dtr_TranData_Qry.Item("ent_date") = objAddress.T_REC_DATE
                Dtr_TranData_Qry.Item("tr_type") = TABLE_TRTYPE
                Dtr_TranData_Qry.Item("sr_no") = 1
                Dtr_TranData_Qry.Item("ncbill_no") = objAddress.T_NCSRAL_NO
                Dtr_TranData_Qry.Item("tr_code") = objAddress.T_AC_CODE
                Dtr_TranData_Qry.Item("ac_code") = objAddress.T_SUP_CODE
                Dtr_TranData_Qry.Item("dr_amount") = objAddress.T_REC_AMT
                Dtr_TranData_Qry.Item("cr_amount") = 0
                If objAddress.T_REMARK_1.ToString.Length > 199 Then
                    Dtr_TranData_Qry.Item("remark_1") = objAddress.T_REMARK_1.ToString.Substring(0, 199)
                Else
                    Dtr_TranData_Qry.Item("remark_1") = objAddress.T_REMARK_1
                End If
                Dtr_TranData_Qry.Item("remark_2") = objAddress.T_REMARK_2
                Dtr_TranData_Qry.Item("acc_pay") = objAddress.T_ACC_BILL
                Dtr_TranData_Qry.Item("sp_type") = TABLE_SPTYPE
                Dtr_TranData_Qry.Item("chq_dd_no") = objAddress.T_CHQ_NO
                Dtr_TranData_Qry.Item("cbj") = ""
                Dtr_TranData_Qry.Item("pend") = ""
                Dtr_TranData_Qry.Item("bill_no") = objAddress.T_SRAL_NO
                Dtr_TranData_Qry.Item("chq_sele") = 0
                Dtr_TranData_Qry.Item("cr_amt") = 0
                Dtr_TranData_Qry.Item("db_amt") = 0
                Dtr_TranData_Qry.Item("chq_code") = 0
                Dtr_TranData_Qry.Item("cb_ent") = 0
                Dtr_TranData_Qry.Item("tik_un") = 0

                Tbl_TranData_Qry.Rows.Add(Dtr_TranData_Qry)

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0 'fail
            End Try

            Tbl_AccTranData_Qry = Nothing
            Tbl_TranData1_Qry = Nothing
            ' Add/less rows go into a separate table from the payment pair. This lets
            ' SaveFinal_ROLL write the pair while skipping these rows when the entry becomes
            ' on-account. Tbl_AccTranData_Qry stays Nothing and is passed on as such.
            Tbl_TranData1_Qry = Obj_DataAccess.GetSchema(TABLE_T_AGENCY_TRANDATA)

            Dim NcBill_No As String = ""
            Dim pend_rg As String = ""
            Dim pend_rd As String = ""
            Dim pend_remarks As String = ""
            Dim P_pm1 As String = ""
            Dim P_pm2 As String = ""
            Dim P_pm3 As String = ""
            Dim P_pm4 As String = ""
            Dim P_pm5 As String = ""
            Dim P_pm6 As String = ""
            Dim P_pm7 As String = ""
            Dim P_Amt1 As Decimal = 0
            Dim P_Amt2 As Decimal = 0
            Dim P_Amt3 As Decimal = 0
            Dim P_Amt4 As Decimal = 0
            Dim P_Amt5 As Decimal = 0
            Dim P_Amt6 As Decimal = 0
            Dim P_Amt7 As Decimal = 0
            Dim P_Amt_bc As Decimal = 0
            Dim P_Per1 As Decimal = 0
            Dim P_Per2 As Decimal = 0
            Dim P_Per3 As Decimal = 0
            Dim P_Per4 As Decimal = 0
            Dim P_Per5 As Decimal = 0
            Dim P_Per6 As Decimal = 0
            Dim P_Per7 As Decimal = 0
            Dim P_Per_BC As Decimal = 0
            Dim CommiCode As Integer
            Dim BrokageCode As Integer
            ' Each grid row reserves a block of 18 sr_no values starting at CodeSrNo. The six
            ' calls take bases +0, +2 … +10, and each writes rows at base and base+1, so 12 values
            ' are used. Example: first grid row 2–13, second 20–31, third 38–49. A zero amount
            ' writes nothing and leaves a hole in the block.
            Dim CodeSrNo As Integer = 2

            Try
                For i = 0 To P_Dgv.Rows.Count - 2
                    P_pm1 = P_Dgv.Item("Col_pm1", i).Value
                    P_pm2 = P_Dgv.Item("Col_pm2", i).Value
                    P_pm3 = P_Dgv.Item("Col_pm3", i).Value
                    P_pm4 = P_Dgv.Item("Col_pm4", i).Value
                    P_pm5 = P_Dgv.Item("Col_pm5", i).Value
                    P_pm6 = P_Dgv.Item("Col_pm6", i).Value
                    P_pm7 = P_Dgv.Item("Col_pm7", i).Value
                    P_Amt1 = Val(P_Dgv.Item("Col_amt1", i).Value)
                    P_Amt2 = Val(P_Dgv.Item("Col_amt2", i).Value)
                    P_Amt3 = Val(P_Dgv.Item("Col_amt3", i).Value)
                    P_Amt4 = Val(P_Dgv.Item("Col_amt4", i).Value)
                    P_Amt5 = Val(P_Dgv.Item("Col_amt5", i).Value)
                    P_Amt6 = Val(P_Dgv.Item("Col_amt6", i).Value)
                    P_Amt7 = Val(P_Dgv.Item("Col_amt7", i).Value)
                    P_Amt_bc = Val(P_Dgv.Item("Col_amtBC", i).Value)

                    P_Per1 = Val(P_Dgv.Item("Col_per1", i).Value)
                    P_Per2 = Val(P_Dgv.Item("Col_per2", i).Value)
                    P_Per3 = Val(P_Dgv.Item("Col_per3", i).Value)
                    P_Per4 = Val(P_Dgv.Item("Col_per4", i).Value)
                    P_Per5 = Val(P_Dgv.Item("Col_per5", i).Value)
                    P_Per6 = Val(P_Dgv.Item("Col_per6", i).Value)
                    P_Per7 = Val(P_Dgv.Item("Col_per7", i).Value)
                    P_Per_BC = Val(P_Dgv.Item("Col_perBC", i).Value)

                    NcBill_No = P_Dgv.Item("col_invno", i).Value.ToString
                    pend_rg = P_Dgv.Item("col_rg_pend", i).Value.ToString
                    pend_rd = P_Dgv.Item("col_rd_pend", i).Value.ToString
                    pend_remarks = P_Dgv.Item("col_note", i).Value.ToString
                    CommiCode = Val(P_Dgv.Item("col_addless6_code", i).Value)
                    If CommiCode = 0 Then CommiCode = 11

                    BrokageCode = Val(P_Dgv.Item("col_addless7_code", i).Value)
                    ' The sixth argument selects the remark label inside the helper: 1–5 follow
                    ' the add/less amount columns 1–5 and 6 is the bank commission. The amounts
                    ' come from the grid cells read just above, with Val giving 0 for empty cells.
                    Call Save_AddLess_Entery_To_Trandata(P_Amt1, P_pm1, CodeSrNo, p_adls_cd1, Tbl_TranData1_Qry, objAddress, NcBill_No, P_Per1, 1)
                    Call Save_AddLess_Entery_To_Trandata(P_Amt2, P_pm2, CodeSrNo + 2, p_adls_cd2, Tbl_TranData1_Qry, objAddress, NcBill_No, P_Per2, 2)
                    Call Save_AddLess_Entery_To_Trandata(P_Amt3, P_pm3, CodeSrNo + 4, p_adls_cd3, Tbl_TranData1_Qry, objAddress, NcBill_No, P_Per3, 3)
                    Call Save_AddLess_Entery_To_Trandata(P_Amt4, P_pm4, CodeSrNo + 6, p_adls_cd4, Tbl_TranData1_Qry, objAddress, NcBill_No, P_Per4, 4)
                    Call Save_AddLess_Entery_To_Trandata(P_Amt5, P_pm5, CodeSrNo + 8, p_adls_cd5, Tbl_TranData1_Qry, objAddress, NcBill_No, P_Per5, 5)
                    ' The bank-commission call passes "-" as the sign, so a positive Amt_BC puts
                    ' the credit on the first row of its pair.
                    Call Save_AddLess_Entery_To_Trandata(P_Amt_bc, "-", CodeSrNo + 10, p_adls_cdBC, Tbl_TranData1_Qry, objAddress, NcBill_No, P_Per_BC, 6)

                    CodeSrNo = CodeSrNo + 18

                Next
            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0 'fail
            End Try
            '-----------------------------
            ''END TRAN  DETAILS
            'This is Common Routine For Save Data GRID & Transaction
            Dim p_HasError As Boolean = False

            ' Called outside any Try. An exception SaveFinal_ROLL raises before its own Try, such
            ' as a failed connection open, reaches the caller of SaveData_ROLL instead of turning
            ' into a return of 0.
            SaveFinal_ROLL(Tbl_Dt1_Qry, SaveGrid_DataTable, Tbl_TranData_Qry, Tbl_TranData1_Qry, P_Dgv, T_EntNo1, P_BtnClick, p_HasError, P_Receipt_Payment, objAddress.T_AC_CODE, T_Cash_Adjust, TT_LastYear_Get_AcCode, SaveChqGrid_DataTable, Tbl_AccTranData_Qry)
            ' p_HasError is passed ByRef and set to True only in SaveFinal_ROLL's Catch, after its
            ' rollback.
            If p_HasError = False Then 'No Error                
                Return 1
            End If
            Return 0
            '--------------------------

        End Function

        ''' <summary>
        ''' Turns one add/less amount into a pair of ledger rows in P_Dt_TranData1_Table, numbered
        ''' P_NoSr and P_NoSr + 1, with debit and credit mirrored and the supplier and account codes
        ''' swapped between them. The parameters are untyped, so they are late-bound Objects, and
        ''' all comparisons below run at run time. ent_no comes from the T_EntNo field, not from a
        ''' parameter.
        ''' </summary>
        Private Sub Save_AddLess_Entery_To_Trandata(ByRef P_Amount, ByRef P_Plus_Min, ByRef P_NoSr, ByRef P_Ac_Code _
                                            , ByRef P_Dt_TranData1_Table, ByRef P_objAddress, ByRef P_InvoiceNo _
                                            , ByRef P_Per_Tag, ByRef P_Srno)
            ' A zero amount writes no rows, which leaves the two sr_no values of this slot unused.
            If P_Amount = 0 Then
                Exit Sub
            End If
            Dim Dtr_TranData1_Qry As DataRow
            Dim remarktxt As String
            Dim P_Dr_Amt As Decimal
            Dim P_Cr_Amt As Decimal
            ' The label follows the column order SaveData_ROLL passes; any number outside 1 to 6
            ' gives an empty remark_1.
            If P_Srno = 1 Then
                remarktxt = "ReturnGoods"
            ElseIf P_Srno = 2 Then
                remarktxt = "Claim"
            ElseIf P_Srno = 3 Then
                remarktxt = "RateDiff"
            ElseIf P_Srno = 4 Then
                remarktxt = "Discount"
            ElseIf P_Srno = 5 Then
                remarktxt = "Interest"
            ElseIf P_Srno = 6 Then
                remarktxt = "BankCommi"

            Else
                remarktxt = ""

            End If

            ' With "+", a positive amount is a debit and a negative one a credit of its absolute
            ' value; any other sign text, "-" included, swaps that. Example: "+" and 500 gives dr
            ' 500 / cr 0 on the first row; "+" and -300 gives dr 0 / cr 300; "-" and 500 gives dr
            ' 0 / cr 500. The second row swaps them again.
            If P_Plus_Min = "+" Then
                P_Dr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0) 'Dr
                P_Cr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount)) 'Cr
            Else
                P_Dr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount)) 'Dr
                P_Cr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0) 'Cr
            End If

            ''----------------
            Dtr_TranData1_Qry = P_Dt_TranData1_Table.NewRow
            Dtr_TranData1_Qry.Item("co_path") = ccc_co_path
            Dtr_TranData1_Qry.Item("co_code") = ccc_co_code
            Dtr_TranData1_Qry.Item("ent_no") = T_EntNo
            Dtr_TranData1_Qry.Item("ent_date") = P_objAddress.T_REC_DATE
            Dtr_TranData1_Qry.Item("tr_type") = TABLE_TRTYPE
            Dtr_TranData1_Qry.Item("sr_no") = P_NoSr
            Dtr_TranData1_Qry.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO
            Dtr_TranData1_Qry.Item("tr_code") = P_objAddress.T_SUP_CODE
            Dtr_TranData1_Qry.Item("ac_code") = P_objAddress.T_AC_CODE
            '------------------------
            Dtr_TranData1_Qry.Item("dr_amount") = P_Dr_Amt
            Dtr_TranData1_Qry.Item("cr_amount") = P_Cr_Amt
            Dtr_TranData1_Qry.Item("remark_1") = remarktxt
            ' Example: invoice "A12" with a percentage of 2.5 gives "BillNo.:A12  2.5%". A zero
            ' percentage gives "BillNo.:A12" followed by two spaces.
            Dtr_TranData1_Qry.Item("remark_2") = "BillNo.:" + P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString + "%", "")
            Dtr_TranData1_Qry.Item("sp_type") = TABLE_SPTYPE
            Dtr_TranData1_Qry.Item("cbj") = ""
            Dtr_TranData1_Qry.Item("pend") = ""
            Dtr_TranData1_Qry.Item("bill_no") = 0
            Dtr_TranData1_Qry.Item("chq_sele") = 0
            Dtr_TranData1_Qry.Item("cr_amt") = 0
            Dtr_TranData1_Qry.Item("db_amt") = 0
            Dtr_TranData1_Qry.Item("chq_code") = 0

            ' cb_ent is 2 on add/less rows, against 0 on the payment pair and on the cheque-return
            ' rows.
            Dtr_TranData1_Qry.Item("cb_ent") = 2
            Dtr_TranData1_Qry.Item("tik_un") = 0

            P_Dt_TranData1_Table.Rows.Add(Dtr_TranData1_Qry)

            ' Mirror row: codes swapped and debit/credit exchanged, so each pair nets to zero like
            ' the payment pair.
            Dtr_TranData1_Qry = P_Dt_TranData1_Table.NewRow
            Dtr_TranData1_Qry.Item("co_path") = ccc_co_path
            Dtr_TranData1_Qry.Item("co_code") = ccc_co_code
            Dtr_TranData1_Qry.Item("ent_no") = T_EntNo
            Dtr_TranData1_Qry.Item("ent_date") = P_objAddress.T_REC_DATE
            Dtr_TranData1_Qry.Item("tr_type") = TABLE_TRTYPE
            Dtr_TranData1_Qry.Item("sr_no") = P_NoSr + 1
            Dtr_TranData1_Qry.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO
            Dtr_TranData1_Qry.Item("tr_code") = P_objAddress.T_AC_CODE
            Dtr_TranData1_Qry.Item("ac_code") = P_objAddress.T_SUP_CODE
            Dtr_TranData1_Qry.Item("dr_amount") = P_Cr_Amt
            Dtr_TranData1_Qry.Item("cr_amount") = P_Dr_Amt
            Dtr_TranData1_Qry.Item("remark_1") = remarktxt
            Dtr_TranData1_Qry.Item("remark_2") = "BillNo.:" + P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString + "%", "")
            Dtr_TranData1_Qry.Item("sp_type") = TABLE_SPTYPE
            Dtr_TranData1_Qry.Item("cbj") = ""
            Dtr_TranData1_Qry.Item("pend") = ""
            Dtr_TranData1_Qry.Item("bill_no") = 0
            Dtr_TranData1_Qry.Item("chq_sele") = 0
            Dtr_TranData1_Qry.Item("cr_amt") = 0
            Dtr_TranData1_Qry.Item("db_amt") = 0
            Dtr_TranData1_Qry.Item("chq_code") = 0
            Dtr_TranData1_Qry.Item("cb_ent") = 2
            Dtr_TranData1_Qry.Item("tik_un") = 0
            P_Dt_TranData1_Table.Rows.Add(Dtr_TranData1_Qry)


        End Sub

        'This is Common Routine For Save Data GRID & Transaction        
        Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table _
                                        , ByVal P_Dt_Detail_Table _
                                        , ByVal P_Dt_TranData_Table _
                                        , ByVal P_Dt_TranData1_Table _
                                        , ByVal P_Dgv _
                                        , ByVal P_EntNo _
                                        , ByVal P_BtnClick _
                                        , ByRef p_HasError _
                                        , ByVal P_Receipt_Payment _
                                        , ByVal P_Ac_Code _
                                        , ByVal P_Cash_Adjust _
                                        , ByVal P_LastYear_Get_AcCode _
                                        , ByVal P_Dt_ChqDetail_Table _
                                        , ByVal P_Dt_AccTranData_Table)
            ' Writes everything SaveData_ROLL built inside one SQL transaction and returns failure
            ' through p_HasError instead of a value. The parameters are untyped, so P_Dgv and the
            ' tables are late-bound. T_Bill_To_OnAccount is read from the field, so a direct call
            ' uses whatever the last SaveData_ROLL left there ("N" at first). Statement order
            ' matters: the header goes first, then old ledger rows are removed before new ones are
            ' inserted, and old lines are removed before new ones.
            Dim SqlCon_Strg As String = All_sSQL_Strg
            Dim SqlCon_Connection As New SqlClient.SqlConnection(SqlCon_Strg)
            Dim SqlCon_Tran As SqlClient.SqlTransaction
            Dim SqlCon_Cmd As SqlClient.SqlCommand = SqlCon_Connection.CreateCommand
            Dim SqlCon_DataAdapter As New SqlClient.SqlDataAdapter
            Dim SqlCon_DataCommandBuilder As New SqlClient.SqlCommandBuilder
            ' Open and BeginTransaction run before the Try, so their exceptions are not caught
            ' here and p_HasError stays False.
            SqlCon_Connection.Open()
            SqlCon_Tran = SqlCon_Connection.BeginTransaction


            '---------------
            Try
                SqlCon_Cmd.Transaction = SqlCon_Tran
                SqlCon_Cmd.CommandType = CommandType.Text
                ' SqlCommandBuilder derives the insert and update commands from this select, and
                ' Update writes each row by its RowState: added rows are inserted and modified
                ' rows updated. The same pattern repeats for every table below.
                SqlCon_Cmd.CommandText = "select * from " & TABLE_NAME & ""
                SqlCon_DataAdapter = New SqlClient.SqlDataAdapter(SqlCon_Cmd)
                SqlCon_DataCommandBuilder = New SqlClient.SqlCommandBuilder(SqlCon_DataAdapter)
                SqlCon_DataAdapter.Update(P_Dt_Main_Table)
                If P_BtnClick = 2 Then ''edit
                    ' On edit, every existing 1VOU ledger row of this entry is removed first,
                    ' whatever its sr_no. This includes add/less rows and any cheque-return rows
                    ' 102 and 103.
                    SqlCon_Cmd.CommandText = "delete from " & TABLE_T_AGENCY_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type = '" & TABLE_SPTYPE & "'"
                    SqlCon_Cmd.ExecuteNonQuery()
                End If
                ' With P_Cash_Adjust nonzero no ledger rows are written at all. On an edit the
                ' delete above has already run, so the entry is left without 1VOU ledger rows.
                If P_Cash_Adjust = 0 Then
                    SqlCon_Cmd.CommandType = CommandType.Text
                    SqlCon_Cmd.CommandText = "select * from " & TABLE_T_AGENCY_TRANDATA & ""
                    SqlCon_DataAdapter = New SqlClient.SqlDataAdapter(SqlCon_Cmd)
                    SqlCon_DataCommandBuilder = New SqlClient.SqlCommandBuilder(SqlCon_DataAdapter)
                    SqlCon_DataAdapter.Update(P_Dt_TranData_Table)

                    ' Add/less rows are inserted only when the edit did not turn a bill-wise entry
                    ' into an on-account one.
                    If T_Bill_To_OnAccount = "N" Then
                        SqlCon_Cmd.CommandType = CommandType.Text
                        SqlCon_Cmd.CommandText = "select * from " & TABLE_T_AGENCY_TRANDATA & ""
                        SqlCon_DataAdapter = New SqlClient.SqlDataAdapter(SqlCon_Cmd)
                        SqlCon_DataCommandBuilder = New SqlClient.SqlCommandBuilder(SqlCon_DataAdapter)

                        SqlCon_DataAdapter.Update(P_Dt_TranData1_Table)

                    End If
                End If

                If P_BtnClick = 2 Then ''edit
                    ' Old bill and cheque lines are removed on edit and the new sets inserted
                    ' below. When T_Bill_To_OnAccount is "Y" the bill lines are not reinserted, so
                    ' the entry ends with none.
                    SqlCon_Cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                    SqlCon_Cmd.ExecuteNonQuery()
                    SqlCon_Cmd.CommandText = "delete from " & TABLE_NAME_DTLCHQ & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                    SqlCon_Cmd.ExecuteNonQuery()
                End If

                ' Cheque lines are written even for on-account entries; only a Nothing table,
                ' which SaveData_ROLL gives for a missing or one-row cheque grid, skips them.
                If P_Dt_ChqDetail_Table IsNot Nothing Then
                    SqlCon_Cmd.CommandText = "select * from " & TABLE_NAME_DTLCHQ & ""
                    SqlCon_DataAdapter = New SqlClient.SqlDataAdapter(SqlCon_Cmd)
                    SqlCon_DataCommandBuilder = New SqlClient.SqlCommandBuilder(SqlCon_DataAdapter)
                    SqlCon_DataAdapter.Update(P_Dt_ChqDetail_Table)
                End If

                If T_Bill_To_OnAccount = "N" Then
                    '-----------------------invoice
                    If P_Dt_Detail_Table IsNot Nothing Then
                        SqlCon_Cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
                        SqlCon_DataAdapter = New SqlClient.SqlDataAdapter(SqlCon_Cmd)
                        SqlCon_DataCommandBuilder = New SqlClient.SqlCommandBuilder(SqlCon_DataAdapter)
                        SqlCon_DataAdapter.Update(P_Dt_Detail_Table)
                    End If

                End If

                ' Updates the status of each source bill shown in the grid, again skipping the
                ' last grid row. col_xx_ent holds the source bill's ent_no and col_sp_type its
                ' sp_type. Lines marked "X" in col_cp are left untouched.
                For i As Integer = 0 To P_Dgv.Rows.Count - 2
                    ' For "N" lines the bill's pend is on its sr_no 0 row in T_AGENCY_TRANDATA;
                    ' any other value updates T_AGENCY_OS_BILL by ent_no and sp_type. When
                    ' converting to on-account, pend is forced to 'P'. Otherwise it takes col_cp,
                    ' so a "C" in col_cp is written as pend C.
                    If P_Dgv.Item("col_nw_old", i).Value = "N" Then
                        If Not P_Dgv.Item("col_cp", i).Value.ToString = "X" Then
                            ' The one command object is reused for every statement, so old
                            ' parameters are cleared before adding @sp_type and @pend again.
                            ' Otherwise the names would be added a second time.
                            SqlCon_Cmd.Parameters.Clear()
                            If T_Bill_To_OnAccount = "Y" Then
                                SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                                SqlCon_Cmd.CommandText = "update " & TABLE_T_AGENCY_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                                SqlCon_Cmd.ExecuteNonQuery()
                            Else
                                SqlCon_Cmd.Parameters.AddWithValue("@pend", "" & P_Dgv.Item("col_cp", i).Value)
                                SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                                SqlCon_Cmd.CommandText = "update " & TABLE_T_AGENCY_TRANDATA & " set pend=@pend where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                                SqlCon_Cmd.ExecuteNonQuery()

                            End If
                        End If
                    Else
                        If Not P_Dgv.Item("col_cp", i).Value.ToString = "X" Then
                            SqlCon_Cmd.Parameters.Clear()
                            If T_Bill_To_OnAccount = "Y" Then
                                SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                                SqlCon_Cmd.CommandText = "update " & TABLE_OSBILL & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                                SqlCon_Cmd.ExecuteNonQuery()
                            Else
                                SqlCon_Cmd.Parameters.AddWithValue("@pend", "" & P_Dgv.Item("col_cp", i).Value)
                                SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                                SqlCon_Cmd.CommandText = "update " & TABLE_OSBILL & " set pend=@pend where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                                SqlCon_Cmd.ExecuteNonQuery()
                            End If
                        End If
                    End If

                    ' A nonzero Col_From_Adjusted_EntNo links this entry to an earlier document it
                    ' consumes. For 1VOU that cash entry gets to_adjusted_Entno set to this entry
                    ' and LOCK_ENTRY 'YES'. For 1JVGST the T_JV_GST row gets to_adjusted_Entno.
                    ' For 1UNLST the T_AGENCY_UNADJUST row gets status 'C'. DataDelete_ROLL
                    ' reverses each of these.
                    If Not Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) = 0 Then
                        If P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1VOU" Then
                            SqlCon_Cmd.CommandText = "update T_AGENCY_CASH_MN  set to_adjusted_Entno=" & P_EntNo & ",LOCK_ENTRY='YES' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & ""
                        ElseIf P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1JVGST" Then
                            SqlCon_Cmd.CommandText = "update T_JV_GST   set to_adjusted_Entno=" & P_EntNo & " where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & ""
                        ElseIf P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1UNLST" Then
                            SqlCon_Cmd.CommandText = "update T_AGENCY_UNADJUST set status='C',to_adjusted_Entno=" & P_EntNo & " where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & ""
                        End If
                        SqlCon_Cmd.ExecuteNonQuery()
                        ' Except for 1UNLST, the source document's own ledger rows of that sp_type
                        ' get ACC_PAY 'X'. DataDelete_ROLL sets them back to 'A'.
                        If Not P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1UNLST" Then
                            SqlCon_Cmd.Parameters.Clear()
                            SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                            SqlCon_Cmd.CommandText = "update T_AGENCY_TRANDATA set ACC_PAY='X' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & " AND SP_TYPE=@sp_type"
                            SqlCon_Cmd.ExecuteNonQuery()
                        End If
                    End If
                Next
                '-------------
                If TNewForm = "Y" Then
                    Dim requery_From As String = ""
                    For i As Integer = 0 To P_Dgv.Rows.Count - 2
                        If P_Dgv.Item("Col_CloseBill", i).Value.ToString = "C" Or P_Dgv.Item("Col_CloseBill", i).Value.ToString = "P" Then
                            If P_Dgv.Item("col_nw_old", i).Value = "N" Then
                                ' For "N" lines of sp_type 1SL or 1PU, the table updated is
                                ' T_AGENCY, matched by ent_no only.
                                If P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1SL" Or P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1PU" Then
                                    requery_From = "T_AGENCY"
                                End If
                                SqlCon_Cmd.Parameters.Clear()
                                SqlCon_Cmd.Parameters.AddWithValue("@open_close", "" & P_Dgv.Item("Col_CloseBill", i).Value)
                                Dim sqlSelect01 = "Update " & requery_From & " set open_close = @open_close where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                                SqlCon_Cmd.CommandText = sqlSelect01
                                SqlCon_Cmd.ExecuteNonQuery()

                            ElseIf P_Dgv.Item("col_nw_old", i).Value = "O" Then
                                SqlCon_Cmd.Parameters.Clear()
                                SqlCon_Cmd.Parameters.AddWithValue("@open_close", "" & P_Dgv.Item("Col_CloseBill", i).Value)
                                Dim sqlSelect01 = "update " & TABLE_OSBILL & " set open_close = @open_close          where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                                SqlCon_Cmd.CommandText = sqlSelect01
                                SqlCon_Cmd.ExecuteNonQuery()
                            End If
                        End If
                    Next
                End If

                ' Commit runs only after every statement has succeeded.
                SqlCon_Tran.Commit()
            Catch ex As Exception
                ' Any exception undoes all statements of this call, the header write included, and
                ' sets p_HasError so SaveData_ROLL returns 0.
                SqlCon_Tran.Rollback()
                p_HasError = True
                MsgBox(ex.Message)
            Finally
                ' Runs on success and failure alike, so the connection is closed whether or not
                ' the commit was reached.
                If SqlCon_Connection IsNot Nothing Then
                    SqlCon_Connection.Close()
                    SqlCon_Connection = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Removes a saved entry and undoes its effects on source documents in one transaction. It
        ''' returns 1 on commit and 0 after rollback, with no message, unlike the save path. P_Dgv
        ''' must still hold the entry's bill lines: the source bills and adjustments to restore are
        ''' read from the grid, not from the detail rows deleted here.
        ''' </summary>
        Public Function DataDelete_ROLL(ByVal P_EntNo As Integer _
                                      , ByVal P_Dgv As Js_DataGridView.Js1_DataGridView _
                                      , ByVal P_Receipt_Payment As String) As Integer
            T_Receipt_Payment = P_Receipt_Payment
            Dim SqlCon_Strg As String = All_sSQL_Strg
            Dim SqlCon_Connection As New SqlClient.SqlConnection(SqlCon_Strg)
            Dim SqlCon_Tran As SqlClient.SqlTransaction
            Dim SqlCon_Cmd As SqlClient.SqlCommand = SqlCon_Connection.CreateCommand
            Dim SqlCon_DataAdapter As New SqlClient.SqlDataAdapter
            Dim SqlCon_DataCommandBuilder As New SqlClient.SqlCommandBuilder
            SqlCon_Connection.Open()
            SqlCon_Tran = SqlCon_Connection.BeginTransaction

            Try
                SqlCon_Cmd.Transaction = SqlCon_Tran

                ' Detail, cheque and ledger rows are deleted before the header; all four deletes
                ' share the transaction, so a later failure restores them.
                SqlCon_Cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                SqlCon_Cmd.ExecuteNonQuery()

                SqlCon_Cmd.CommandText = "delete from " & TABLE_NAME_DTLCHQ & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                SqlCon_Cmd.ExecuteNonQuery()

                ' Only this entry's 1VOU ledger rows go; rows with the same ent_no under other
                ' sp_types stay.
                SqlCon_Cmd.CommandText = "delete from " & TABLE_T_AGENCY_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                SqlCon_Cmd.ExecuteNonQuery()

                SqlCon_Cmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                SqlCon_Cmd.ExecuteNonQuery()

                '-----------------------------------------------
                Dim tt As String
                ' Set only for 1VOU and 1JVGST adjustments, so the ACC_PAY restore below skips
                ' 1UNLST, matching the save path, which never set ACC_PAY for it. It is reset
                ' after use so the next line starts clear.
                Dim ChkUpdateStatusByAdjust As Integer = 0
                Dim requery As String = ""

                For i As Integer = 0 To P_Dgv.Rows.Count - 2
                    tt = P_Dgv.Item("col_sp_type", i).Value.ToString.Trim

                    ' Reverses the adjustment links written on save: a 1VOU source is unlocked and
                    ' its to_adjusted_Entno zeroed, a 1JVGST source is unlinked, and a 1UNLST
                    ' source goes back to status 'P'.
                    If Not Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) = 0 Then

                        If P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1VOU" Then
                            SqlCon_Cmd.CommandText = "update T_AGENCY_CASH_MN  set to_adjusted_Entno=0,LOCK_ENTRY='' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & ""
                            SqlCon_Cmd.ExecuteNonQuery()
                            ChkUpdateStatusByAdjust = 1
                        ElseIf P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1JVGST" Then
                            SqlCon_Cmd.CommandText = "update T_JV_GST   set to_adjusted_Entno=0 where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & ""
                            SqlCon_Cmd.ExecuteNonQuery()
                            ChkUpdateStatusByAdjust = 1
                        ElseIf P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1UNLST" Then
                            SqlCon_Cmd.CommandText = "update T_AGENCY_UNADJUST set status='P',to_adjusted_Entno=0 where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & ""
                            SqlCon_Cmd.ExecuteNonQuery()

                        End If
                        If ChkUpdateStatusByAdjust = 1 Then
                            SqlCon_Cmd.Parameters.Clear()
                            SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                            SqlCon_Cmd.CommandText = "update T_AGENCY_TRANDATA set ACC_PAY='A' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value) & " AND SP_TYPE=@sp_type"
                            SqlCon_Cmd.ExecuteNonQuery()
                            ChkUpdateStatusByAdjust = 0
                        End If
                    End If

                    tt = P_Dgv.Item("col_nw_old", i).Value.ToString.Trim

                    ' Every source bill returns to pend 'P', whatever col_cp says. This includes
                    ' lines marked "X", which the save path skipped. Lines whose col_nw_old is
                    ' neither "N" nor "O" are not changed.
                    If P_Dgv.Item("col_nw_old", i).Value = "N" Then
                        SqlCon_Cmd.Parameters.Clear()
                        SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                        SqlCon_Cmd.CommandText = "update " & TABLE_T_AGENCY_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                        SqlCon_Cmd.ExecuteNonQuery()

                    ElseIf P_Dgv.Item("col_nw_old", i).Value = "O" Then
                        SqlCon_Cmd.Parameters.Clear()
                        SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                        SqlCon_Cmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                        SqlCon_Cmd.ExecuteNonQuery()
                    End If

                    ' Only bills this entry closed ("C") are reopened to 'P'. Bills saved with
                    ' Col_CloseBill "P" already hold 'P'.
                    If P_Dgv.Item("Col_CloseBill", i).Value.ToString = "C" Then
                        If P_Dgv.Item("col_nw_old", i).Value = "N" Then
                            If P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1SL" Or P_Dgv.Item("col_sp_type", i).Value.ToString.Trim = "1PU" Then
                                ' Same table choice as the save path: T_AGENCY for 1SL and 1PU
                                ' lines.
                                requery = "T_AGENCY"
                            End If

                            Dim sqlSelect01 = "Update " & requery & " set open_close = 'P' where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                            SqlCon_Cmd.CommandText = sqlSelect01
                            SqlCon_Cmd.ExecuteNonQuery()

                        ElseIf P_Dgv.Item("col_nw_old", i).Value = "O" Then
                            Dim sqlSelect01 = "update T_AGENCY_OS_BILL set open_close = 'P'          where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                            SqlCon_Cmd.CommandText = sqlSelect01
                            SqlCon_Cmd.ExecuteNonQuery()
                        End If
                    End If

                Next

                SqlCon_Tran.Commit()
                Return 1

            Catch ex As Exception
                ' Any failure rolls back every delete and update and returns 0 without showing the
                ' exception.
                SqlCon_Tran.Rollback()
                Return 0 'fail
            Finally
                If SqlCon_Connection IsNot Nothing Then
                    SqlCon_Connection.Close()
                    SqlCon_Connection = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Marks the cheque of a saved entry as returned, or clears that mark, in one transaction,
        ''' returning 1 or 0. Both paths drop the entry's bill lines and add/less ledger rows and
        ''' reopen every source bill in the grid; the payment pair (sr_no 0 and 1) stays. A return
        ''' also writes the reversing rows 102 and 103, while a cancel leaves them deleted.
        ''' objAddress is an Obj_T_Cash_Adjusted_Mn, not the type the save path uses.
        ''' </summary>
        Public Function Cheq_Return_Data(ByVal P_EntNo As Integer _
                                      , ByVal P_Dgv As Js_DataGridView.Js1_DataGridView _
                                      , ByVal P_Receipt_Payment As String _
                                      , ByVal objAddress As Obj_T_Cash_Adjusted_Mn) As Integer
            T_Receipt_Payment = P_Receipt_Payment
            Dim SqlCon_Strg As String = All_sSQL_Strg
            Dim SqlCon_Connection As New SqlClient.SqlConnection(SqlCon_Strg)
            Dim SqlCon_Tran As SqlClient.SqlTransaction
            Dim SqlCon_Cmd As SqlClient.SqlCommand = SqlCon_Connection.CreateCommand
            Dim SqlCon_DataAdapter As New SqlClient.SqlDataAdapter
            Dim SqlCon_DataCommandBuilder As New SqlClient.SqlCommandBuilder
            SqlCon_Connection.Open()
            SqlCon_Tran = SqlCon_Connection.BeginTransaction
            Dim T_RT_DATE As String = ""

            Try
                ' Swaps the first two three-character groups of the return date text and keeps the
                ' last four characters. Example: "aa/bb/cccc" becomes "bb/aa/cccc".
                T_RT_DATE = objAddress.T_RT_DATE.Substring(3, 3) + objAddress.T_RT_DATE.Substring(0, 3) + objAddress.T_RT_DATE.Substring(6, 4)
            Catch ex As Exception
                ' Any failure, such as an empty or Nothing date or text shorter than ten
                ' characters, switches to the cancel path. An empty return date is how a caller
                ' undoes a return.
                T_RT_DATE = "CANCEL"
            End Try

            Try
                SqlCon_Cmd.Transaction = SqlCon_Tran

                SqlCon_Cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                SqlCon_Cmd.ExecuteNonQuery()

                ' sr_no >= 2 removes the add/less rows and any earlier return rows 102/103, so
                ' repeating a return does not leave two reversal pairs. Rows 0 and 1 remain.
                SqlCon_Cmd.CommandText = "delete from " & TABLE_T_AGENCY_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "' and sr_no>=2"
                SqlCon_Cmd.ExecuteNonQuery()

                If T_RT_DATE <> "CANCEL" Then

                    SqlCon_Cmd.Parameters.Clear()
                    SqlCon_Cmd.Parameters.AddWithValue("@rt_date", T_RT_DATE)
                    ' acc_bill becomes 'A' in both paths. On a return, chq_return is 1 and rt_date
                    ' is the reordered text, passed as a parameter.
                    SqlCon_Cmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date=@rt_date,chq_return=1 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                    SqlCon_Cmd.ExecuteNonQuery()

                    ' acc_pay 'X' reaches every remaining 1VOU row of the entry, which after the
                    ' delete above is the payment pair.
                    SqlCon_Cmd.CommandText = "update " & TABLE_T_AGENCY_TRANDATA & " set acc_pay='X'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                    SqlCon_Cmd.ExecuteNonQuery()
                Else
                    ' Cancel path: the header loses its return date and flag, and the payment pair
                    ' goes back to acc_pay 'A'.
                    SqlCon_Cmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date=null,chq_return=0 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                    SqlCon_Cmd.ExecuteNonQuery()

                    SqlCon_Cmd.CommandText = "update " & TABLE_T_AGENCY_TRANDATA & " set acc_pay='A'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                    SqlCon_Cmd.ExecuteNonQuery()
                End If

                Dim i As Integer

                ' Every grid line, except the last grid row, is reset to pend 'P' with no "X"
                ' check. "N" lines target the sr_no 0 ledger row; every other value targets
                ' T_AGENCY_OS_BILL. open_close and adjustment links are not changed here.
                For i = 0 To P_Dgv.Rows.Count - 2
                    SqlCon_Cmd.Parameters.Clear()
                    SqlCon_Cmd.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                    If P_Dgv.Item("col_nw_old", i).Value = "N" Then
                        SqlCon_Cmd.CommandText = "update " & TABLE_T_AGENCY_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                        SqlCon_Cmd.ExecuteNonQuery()

                    Else
                        SqlCon_Cmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & ""
                        SqlCon_Cmd.ExecuteNonQuery()
                    End If
                Next


                ' The reversal rows are built only on the return path. The cancel path needs
                ' nothing more, because the delete above already removed any earlier 102/103 rows.
                If T_RT_DATE <> "CANCEL" Then
                    Dim Obj_DataAccess As New DataAccess
                    Dim Tbl_TranData_Qry As System.Data.DataTable = Nothing
                    Dim Dtr_TranData_Qry As DataRow
                    '---------- Transaction
                    Try
                        ' The rows are built in memory from the ledger schema and inserted below
                        ' through an adapter on this transaction, with the same column layout as
                        ' the payment pair.
                        Tbl_TranData_Qry = Obj_DataAccess.GetSchema(TABLE_T_AGENCY_TRANDATA)

                        Dtr_TranData_Qry = Tbl_TranData_Qry.NewRow
                        Dtr_TranData_Qry.Item("co_path") = ccc_co_path
                        Dtr_TranData_Qry.Item("co_code") = ccc_co_code
                        Dtr_TranData_Qry.Item("ent_no") = P_EntNo
                        ' ent_date takes objAddress.T_RT_DATE as given, while the header's rt_date
                        ' got the reordered text.
                        Dtr_TranData_Qry.Item("ent_date") = objAddress.T_RT_DATE
                        Dtr_TranData_Qry.Item("tr_type") = TABLE_TRTYPE
                        ' Return rows use sr_no 102 and 103, above any add/less block, and carry
                        ' acc_pay 'X'. They reverse the payment pair: 102 debits and 103 credits
                        ' REC_AMT, with the account and supplier codes swapped between them.
                        Dtr_TranData_Qry.Item("sr_no") = 102
                        Dtr_TranData_Qry.Item("ncbill_no") = objAddress.T_NCSRAL_NO
                        Dtr_TranData_Qry.Item("tr_code") = objAddress.T_SUP_CODE
                        Dtr_TranData_Qry.Item("ac_code") = objAddress.T_AC_CODE
                        Dtr_TranData_Qry.Item("dr_amount") = objAddress.T_REC_AMT
                        Dtr_TranData_Qry.Item("cr_amount") = 0
                        Dtr_TranData_Qry.Item("remark_1") = objAddress.T_REMARK_1
                        Dtr_TranData_Qry.Item("remark_2") = objAddress.T_REMARK_2
                        Dtr_TranData_Qry.Item("acc_pay") = "X"
                        Dtr_TranData_Qry.Item("sp_type") = TABLE_SPTYPE
                        Dtr_TranData_Qry.Item("chq_dd_no") = objAddress.T_CHQ_NO
                        Dtr_TranData_Qry.Item("cbj") = ""
                        Dtr_TranData_Qry.Item("pend") = ""
                        Dtr_TranData_Qry.Item("bill_no") = objAddress.T_SRAL_NO
                        Dtr_TranData_Qry.Item("chq_sele") = 0
                        Dtr_TranData_Qry.Item("cr_amt") = 0
                        Dtr_TranData_Qry.Item("db_amt") = 0
                        Dtr_TranData_Qry.Item("chq_code") = 0
                        Dtr_TranData_Qry.Item("cb_ent") = 0
                        Dtr_TranData_Qry.Item("tik_un") = 0

                        Tbl_TranData_Qry.Rows.Add(Dtr_TranData_Qry)
                        ''----------------                
                        Dtr_TranData_Qry = Tbl_TranData_Qry.NewRow
                        Dtr_TranData_Qry.Item("co_path") = ccc_co_path
                        Dtr_TranData_Qry.Item("co_code") = ccc_co_code
                        Dtr_TranData_Qry.Item("ent_no") = P_EntNo
                        Dtr_TranData_Qry.Item("ent_date") = objAddress.T_RT_DATE
                        Dtr_TranData_Qry.Item("tr_type") = TABLE_TRTYPE
                        Dtr_TranData_Qry.Item("sr_no") = 103
                        Dtr_TranData_Qry.Item("ncbill_no") = objAddress.T_NCSRAL_NO
                        Dtr_TranData_Qry.Item("tr_code") = objAddress.T_AC_CODE
                        Dtr_TranData_Qry.Item("ac_code") = objAddress.T_SUP_CODE
                        Dtr_TranData_Qry.Item("dr_amount") = 0
                        Dtr_TranData_Qry.Item("cr_amount") = objAddress.T_REC_AMT
                        Dtr_TranData_Qry.Item("remark_1") = objAddress.T_REMARK_1
                        Dtr_TranData_Qry.Item("remark_2") = objAddress.T_REMARK_2
                        Dtr_TranData_Qry.Item("acc_pay") = "X"
                        Dtr_TranData_Qry.Item("sp_type") = TABLE_SPTYPE
                        Dtr_TranData_Qry.Item("chq_dd_no") = objAddress.T_CHQ_NO
                        Dtr_TranData_Qry.Item("cbj") = ""
                        Dtr_TranData_Qry.Item("pend") = ""
                        Dtr_TranData_Qry.Item("bill_no") = objAddress.T_SRAL_NO
                        Dtr_TranData_Qry.Item("chq_sele") = 0
                        Dtr_TranData_Qry.Item("cr_amt") = 0
                        Dtr_TranData_Qry.Item("db_amt") = 0
                        Dtr_TranData_Qry.Item("chq_code") = 0
                        Dtr_TranData_Qry.Item("cb_ent") = 0
                        Dtr_TranData_Qry.Item("tik_un") = 0

                        Tbl_TranData_Qry.Rows.Add(Dtr_TranData_Qry)
                    Catch ex As Exception
                        ' A failure while building the rows shows its message and returns 0 from
                        ' inside the outer Try. The Finally below still closes the connection.
                        MsgBox(ex.Message)
                        Return 0 'fail
                    End Try
                    ' The command is reused as the adapter's select command, so parameters left
                    ' from the pend updates are cleared first.
                    SqlCon_Cmd.Parameters.Clear()
                    SqlCon_Cmd.CommandType = CommandType.Text
                    SqlCon_Cmd.CommandText = "select * from " & TABLE_T_AGENCY_TRANDATA & ""
                    SqlCon_DataAdapter = New SqlClient.SqlDataAdapter(SqlCon_Cmd)
                    SqlCon_DataCommandBuilder = New SqlClient.SqlCommandBuilder(SqlCon_DataAdapter)
                    SqlCon_DataAdapter.Update(Tbl_TranData_Qry)
                End If
                ' The header flags, pend resets, deletes and reversal rows are committed together.
                SqlCon_Tran.Commit()

                Return 1
            Catch ex As Exception
                SqlCon_Tran.Rollback()
                Return 0 'fail
            Finally
                If SqlCon_Connection IsNot Nothing Then
                    SqlCon_Connection.Close()
                    SqlCon_Connection = Nothing
                End If
            End Try
        End Function

    End Class
End Namespace
