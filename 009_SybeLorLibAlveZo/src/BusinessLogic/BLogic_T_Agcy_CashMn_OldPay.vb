' Saves, loads and deletes one agency cash voucher whose data spans a header table, a bill-detail
' table, a cheque-detail table, the shared transaction (ledger) table and the outstanding-bill
' table. SaveData_ROLL copies a header object and two grids into in-memory DataTables. It sets the
' instance fields T_EntNo and T_Bill_To_OnAccount and calls Save_AddLess_Entery_To_Trandata to
' build balanced add/less ledger rows, then hands all the tables to SaveFinal_ROLL, which writes
' them and updates the pending flags of linked bills in one SQL transaction. DataDelete_ROLL
' removes the same rows by entry number and sets the linked bills back to pending, and GetDataObj
' maps a query's first row back into a header object. Each save overwrites the instance fields and
' the helper and SaveFinal_ROLL read them afterwards, so one instance must not run two saves at
' the same time.
Imports System.Data.SqlClient

Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils
Imports Js_DataGridView
Imports EltaNex.EltaNex

Namespace BusinessLogic
''' <summary>
''' Holds per-save state in instance fields that link SaveData_ROLL, its add/less helper and
''' SaveFinal_ROLL, so the three must run in that order on the same instance.
''' </summary>
Public Class BLogic_T_Agcy_CashMn_OldPay

    ''' <summary>
    ''' Used only by GetDataObj; the save and delete paths create their own DataAccess or
    ''' SqlConnection.
    ''' </summary>
    Dim Obj_DataAccess As DataAccess = New DataAccess
    ''' <summary>
    ''' Header table; SaveFinal_ROLL writes it first and DataDelete_ROLL removes it last, after its
    ''' detail, cheque and ledger rows.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_AGENCY_CASH_MN"
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_AGENCY_CASH_RPD"
    Private Shared ReadOnly TABLE_NAME_DTLCHQ As String = "T_AGENCY_CHQDETAIL"
    ''' <summary>
    ''' Every ledger row this class builds for the voucher amount and the add/less entries carries
    ''' this sp_type, and the edit and delete paths remove ledger rows by entry number together with
    ''' this value, so ledger rows of the same entry with any other sp_type are left in place.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1VOU"
    ''' <summary>
    ''' Written as tr_type on every ledger row built here.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "VOU"
    ''' <summary>
    ''' Outstanding-bill table; its pend flag is updated for grid rows whose col_nw_old is anything
    ''' other than N.
    ''' </summary>
    Private Shared ReadOnly TABLE_OSBILL As String = "T_AGENCY_OS_BILL"

    Dim T_Receipt_Payment As String = ""
    ''' <summary>
    ''' Old and new acc_bill values of the voucher; SaveData_ROLL compares them to set
    ''' T_Bill_To_OnAccount.
    ''' </summary>
    Dim T_Old_Acc_Bill As String = ""
    Dim T_New_Acc_Bill As String = ""
    ''' <summary>
    ''' Reset to N at the start of each save; Y makes SaveFinal_ROLL skip the add/less and detail
    ''' inserts and force linked bills to pending P.
    ''' </summary>
    Dim T_Bill_To_OnAccount As String = "N"
    ''' <summary>
    ''' Entry number of the save in progress; Save_AddLess_Entery_To_Trandata reads it instead of
    ''' taking it as an argument, so it must be set before the add/less loop runs.
    ''' </summary>
    Dim T_EntNo As Integer = 0


    ''' <summary>
    ''' Runs P_Query through DataAccess and maps only the first returned row onto a new header
    ''' object, returning Nothing when no row comes back. The query must return every column read
    ''' below, including book, ac_name and pbank, or the Item lookup throws.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Agency_Cash_Mn
        Dim Obj_Table As DataTable = New DataTable
        Obj_Table = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim objAddress As New Obj_T_Agency_Cash_Mn
        If Obj_Table.Rows.Count > 0 Then
            objAddress.T_CO_PATH = Obj_Table.Rows(0).Item("co_path").ToString()
            ' Val turns blank or non-numeric text into 0 and reads only leading digits (for
            ' example "12abc" gives 12), so these columns tolerate empty values.
            objAddress.T_ENT_NO = Val(Obj_Table.Rows(0).Item("ent_no").ToString())
            objAddress.T_SRAL_NO = Val(Obj_Table.Rows(0).Item("sral_no").ToString())
            objAddress.T_CSRAL_NO = Obj_Table.Rows(0).Item("csral_no").ToString()
            objAddress.T_NCSRAL_NO = Obj_Table.Rows(0).Item("ncsral_no").ToString()
            objAddress.T_REC_PAY = Obj_Table.Rows(0).Item("rec_pay").ToString()
            objAddress.T_TR_CODE = Val(Obj_Table.Rows(0).Item("tr_code").ToString())
            objAddress.T_AC_CODE = Val(Obj_Table.Rows(0).Item("ac_code").ToString())
            objAddress.T_REC_DATE = Obj_Table.Rows(0).Item("rec_date").ToString()
            objAddress.T_REC_AMT = Val(Obj_Table.Rows(0).Item("rec_amt").ToString())
            objAddress.T_ACC_BILL = Obj_Table.Rows(0).Item("acc_bill").ToString()
            objAddress.T_REMARK_1 = Obj_Table.Rows(0).Item("remark_1").ToString()
            objAddress.T_REMARK_2 = Obj_Table.Rows(0).Item("remark_2").ToString()
            objAddress.T_COMMI_PAID_DTL = Obj_Table.Rows(0).Item("COMMI_PAID_DTL").ToString()
            objAddress.T_CHQ_NO = Obj_Table.Rows(0).Item("chq_no").ToString()
            objAddress.T_CHQ_DATE = Obj_Table.Rows(0).Item("chq_date").ToString()
            objAddress.T_CHQ_CODE = Val(Obj_Table.Rows(0).Item("chq_code").ToString())
            objAddress.T_CHQ_STK = Obj_Table.Rows(0).Item("chq_stk").ToString()
            objAddress.T_SLIP_NO = Obj_Table.Rows(0).Item("slip_no").ToString()
            ' CBool, CInt and CDec throw on text they cannot convert, such as the empty string a
            ' DBNull column gives, so chq_return, sup_code and the commission, unpaid, GST, TDS
            ' and on-account columns must hold values.
            objAddress.T_CHQ_RETURN = CBool(Obj_Table.Rows(0).Item("chq_return").ToString())
            objAddress.T_RT_DATE = Obj_Table.Rows(0).Item("rt_date").ToString()
            objAddress.T_PEND = Obj_Table.Rows(0).Item("pend").ToString()
            objAddress.T_INT_BRANCH_NO = Obj_Table.Rows(0).Item("int_branch_no").ToString()
            objAddress.T_SUP_CODE = CInt(Obj_Table.Rows(0).Item("sup_code").ToString())
            objAddress.T_COMMI_PER = CDec(Obj_Table.Rows(0).Item("commi_per").ToString())
            objAddress.T_COMMI_AMT = CDec(Obj_Table.Rows(0).Item("commi_amt").ToString())
            objAddress.T_COMMI_PAID = Obj_Table.Rows(0).Item("commi_paid").ToString()
            objAddress.T_REC_UNPAID = CDec(Obj_Table.Rows(0).Item("REC_UNPAID").ToString())
            objAddress.T_GST_AMT = CDec(Obj_Table.Rows(0).Item("gst_amt").ToString())
            objAddress.T_COMMI_DATE = Obj_Table.Rows(0).Item("commi_date").ToString()
            objAddress.T_TDS_AMT = CDec(Obj_Table.Rows(0).Item("tds_amt").ToString())
            objAddress.T_ONACC_SRNO = CInt(Obj_Table.Rows(0).Item("ONACC_SRNO").ToString())
            objAddress.T_ONACC_AMT = CDec(Obj_Table.Rows(0).Item("ONACC_AMT").ToString())
            objAddress.T_BOOK_NAME = Obj_Table.Rows(0).Item("book").ToString()
            objAddress.T_AC_NAME = Obj_Table.Rows(0).Item("ac_name").ToString()
            objAddress.T_PARTY_BANK = Obj_Table.Rows(0).Item("pbank").ToString()
        Else
            ' Callers must test the result for Nothing before reading any field.
            objAddress = Nothing
        End If
        Return (objAddress)
    End Function
    ''' <summary>
    ''' Builds every table for one voucher in memory, then saves them all through SaveFinal_ROLL in
    ''' a single transaction. Returns -1 when a non-zero entry number is not found, 0 when a stage
    ''' wrapped in Try throws (after showing its message) or when SaveFinal_ROLL reports a rollback,
    ''' and 1 after a committed save. P_BtnClick 2 is the edit path; p_adls_cd1 to p_adls_cd7 are
    ''' the account codes posted for the seven add/less columns of each grid row.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Agency_Cash_Mn, ByVal P_Dgv As Js1_DataGridView, _
                                ByVal P_Tmp_Data_Table As DataTable, _
                                ByVal P_BtnClick As Integer, _
                                ByVal P_Receipt_Payment As String, _
                                ByVal P_All_Party_True_False As String, _
                                ByVal p_adls_cd1 As Integer, _
                                ByVal p_adls_cd2 As Integer, _
                                ByVal p_adls_cd3 As Integer, _
                                ByVal p_adls_cd4 As Integer, _
                                ByVal p_adls_cd5 As Integer, _
                                ByVal p_adls_cd6 As Integer, _
                                ByVal p_adls_cd7 As Integer, _
                                ByVal p_old_acc_bill As String, ByVal P_DgvChqDetail As Js1_DataGridView) As Integer
        Dim Obj_Agcy_Cash_Mn_Table As DataTable = Nothing
        Dim Obj_Agcy_Cash_Mn_Row As DataRow
        Dim ObjAgcy_DataAccess As DataAccess = Nothing
        ObjAgcy_DataAccess = New DataAccess
        T_Receipt_Payment = P_Receipt_Payment
        T_Old_Acc_Bill = p_old_acc_bill
        T_New_Acc_Bill = objAddress.T_ACC_BILL
        T_Bill_To_OnAccount = "N"
        ' Only an edit (P_BtnClick = 2) that changes acc_bill from B to A sets the flag to Y; for
        ' example old B and new A gives Y, while B to B, A to B, or any save with another
        ' P_BtnClick leaves N.
        If P_BtnClick = 2 Then
            If T_Old_Acc_Bill = "B" Then
                If T_New_Acc_Bill = "A" Then
                    T_Bill_To_OnAccount = "Y"
                End If
            End If
        End If


        Dim P_EntNo As Integer
        Try
            ' A non-zero T_ENT_NO means an existing voucher: its stored header row is loaded so
            ' its fields are overwritten in place. Zero means a new voucher built on an empty row
            ' of the table schema.
            If Not (objAddress.T_ENT_NO = 0) Then
                Obj_Agcy_Cash_Mn_Table = ObjAgcy_DataAccess.GetRecordsByKeyValue("T_AGENCY_CASH_MN", "ENT_NO", objAddress.T_ENT_NO.ToString())
                If Obj_Agcy_Cash_Mn_Table Is Nothing OrElse Obj_Agcy_Cash_Mn_Table.Rows.Count = 0 Then
                    Return -1
                End If
                Obj_Agcy_Cash_Mn_Row = Obj_Agcy_Cash_Mn_Table.Rows(0)
            Else
                Obj_Agcy_Cash_Mn_Table = ObjAgcy_DataAccess.GetSchema("T_AGENCY_CASH_MN")
                Obj_Agcy_Cash_Mn_Row = Obj_Agcy_Cash_Mn_Table.NewRow()
            End If
            ' The header columns below are all taken from objAddress or from fixed values, so an
            ' edit keeps none of the loaded row's earlier values in them; CO_PATH comes from
            ' ccc_co_path, not from the object.
            Obj_Agcy_Cash_Mn_Row.Item("CO_PATH") = ccc_co_path
            Obj_Agcy_Cash_Mn_Row.Item("ENT_NO") = objAddress.T_ENT_NO
            Obj_Agcy_Cash_Mn_Row.Item("SRAL_NO") = objAddress.T_SRAL_NO
            Obj_Agcy_Cash_Mn_Row.Item("CSRAL_NO") = objAddress.T_CSRAL_NO
            Obj_Agcy_Cash_Mn_Row.Item("NCSRAL_NO") = objAddress.T_NCSRAL_NO
            Obj_Agcy_Cash_Mn_Row.Item("REC_PAY") = objAddress.T_REC_PAY
            Obj_Agcy_Cash_Mn_Row.Item("TR_CODE") = objAddress.T_TR_CODE
            Obj_Agcy_Cash_Mn_Row.Item("AC_CODE") = objAddress.T_AC_CODE
            Obj_Agcy_Cash_Mn_Row.Item("REC_DATE") = objAddress.T_REC_DATE
            Obj_Agcy_Cash_Mn_Row.Item("REC_AMT") = objAddress.T_REC_AMT
            Obj_Agcy_Cash_Mn_Row.Item("ACC_BILL") = objAddress.T_ACC_BILL
            Obj_Agcy_Cash_Mn_Row.Item("REMARK_1") = objAddress.T_REMARK_1
            Obj_Agcy_Cash_Mn_Row.Item("REMARK_2") = objAddress.T_REMARK_2
            Obj_Agcy_Cash_Mn_Row.Item("COMMI_PAID_DTL") = objAddress.T_COMMI_PAID_DTL
            Obj_Agcy_Cash_Mn_Row.Item("CHQ_NO") = objAddress.T_CHQ_NO
            Obj_Agcy_Cash_Mn_Row.Item("CHQ_DATE") = objAddress.T_CHQ_DATE
            Obj_Agcy_Cash_Mn_Row.Item("CHQ_CODE") = objAddress.T_CHQ_CODE
            Obj_Agcy_Cash_Mn_Row.Item("CHQ_STK") = objAddress.T_CHQ_STK
            Obj_Agcy_Cash_Mn_Row.Item("SLIP_NO") = objAddress.T_SLIP_NO
            Obj_Agcy_Cash_Mn_Row.Item("CHQ_RETURN") = objAddress.T_CHQ_RETURN
            Obj_Agcy_Cash_Mn_Row.Item("RT_DATE") = objAddress.T_RT_DATE
            Obj_Agcy_Cash_Mn_Row.Item("PEND") = objAddress.T_PEND
            Obj_Agcy_Cash_Mn_Row.Item("INT_BRANCH_NO") = objAddress.T_INT_BRANCH_NO
            Obj_Agcy_Cash_Mn_Row.Item("SUP_CODE") = objAddress.T_SUP_CODE
            Obj_Agcy_Cash_Mn_Row.Item("COMMI_PER") = objAddress.T_COMMI_PER
            Obj_Agcy_Cash_Mn_Row.Item("COMMI_AMT") = objAddress.T_COMMI_AMT
            Obj_Agcy_Cash_Mn_Row.Item("COMMI_PAID") = objAddress.T_COMMI_PAID
            Obj_Agcy_Cash_Mn_Row.Item("REC_UNPAID") = objAddress.T_REC_UNPAID
            Obj_Agcy_Cash_Mn_Row.Item("GST_AMT") = objAddress.T_GST_AMT
            Obj_Agcy_Cash_Mn_Row.Item("ONACC_SRNO") = objAddress.T_ONACC_SRNO
            Obj_Agcy_Cash_Mn_Row.Item("ONACC_AMT") = objAddress.T_ONACC_AMT
            Obj_Agcy_Cash_Mn_Row.Item("TDS_AMT") = objAddress.T_TDS_AMT
            ' A COMMI_DATE whose first character is a space is stored as a database null;
            ' Substring(0, 1) needs the text to have at least one character or it throws and the
            ' save returns 0.
            If objAddress.T_COMMI_DATE.ToString().Substring(0, 1) = " " Then
                Obj_Agcy_Cash_Mn_Row.Item("COMMI_DATE") = System.DBNull.Value
            Else

                Obj_Agcy_Cash_Mn_Row.Item("COMMI_DATE") = objAddress.T_COMMI_DATE
            End If

            Obj_Agcy_Cash_Mn_Row.Item("ONACCOUNT") = objAddress.T_ONACCOUNT
            Obj_Agcy_Cash_Mn_Row.Item("ONCOMMI_AMT") = objAddress.T_ONCOMMI_AMT
            Obj_Agcy_Cash_Mn_Row.Item("CPAID_NCVOU_NO") = objAddress.T_CPAID_NCVOU_NO
            Obj_Agcy_Cash_Mn_Row.Item("BRK_AC_CODE") = objAddress.T_BRK_AC_CODE

            ' The adjustment link and lock flag are reset to 0 and empty text on every save, edits
            ' included.
            Obj_Agcy_Cash_Mn_Row.Item("To_Adjusted_EntNo") = 0
            Obj_Agcy_Cash_Mn_Row.Item("Lock_Entry") = ""

            Obj_Agcy_Cash_Mn_Row.Item("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            Obj_Agcy_Cash_Mn_Row.Item("NewCbForm") = objAddress.T_NewCbForm

            ' For a new voucher the row gets one above the current maximum ENT_NO, so a maximum of
            ' 120 gives 121. Only a new row is added to the table; a loaded row already belongs to
            ' it.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = ObjAgcy_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                Obj_Agcy_Cash_Mn_Row.Item("ENT_NO") = objAddress.T_ENT_NO + 1
                Obj_Agcy_Cash_Mn_Table.Rows.Add(Obj_Agcy_Cash_Mn_Row)
            End If
            ' P_EntNo and the field T_EntNo are both read back from the row, so they hold the
            ' stored or newly assigned number (121 above) and every later table uses the same key.
            P_EntNo = Obj_Agcy_Cash_Mn_Row.Item("ent_no").ToString()
            T_EntNo = Obj_Agcy_Cash_Mn_Row.Item("ent_no").ToString()

            'OK DONE
        Catch err As Exception
            ' Showing the message and returning 0 here means nothing has been written yet, since
            ' all database writes happen later in SaveFinal_ROLL.
            MsgBox(err.Message)
            Return (0)
        End Try


        Dim Obj_Agcy_Cash_Rpd As New Obj_T_Agency_Cash_Rpd


        Dim Obj_Agcy_Cash_Rpd_Table As DataTable = Nothing
        Dim Obj_Agcy_Cash_Rpd_Row As DataRow

        Try
        
            ' One detail row per grid row, leaving out the last grid row; a grid with a single row
            ' yields no detail rows and the table stays Nothing, which SaveFinal_ROLL checks
            ' before writing it. The schema is fetched on the first pass only.
            For P_Row_Index = 0 To P_Dgv.Rows.Count - 2

                If P_Row_Index = 0 Then
                    Obj_Agcy_Cash_Rpd_Table = ObjAgcy_DataAccess.GetSchema("T_AGENCY_CASH_RPD")
                End If
                Obj_Agcy_Cash_Rpd_Row = Obj_Agcy_Cash_Rpd_Table.NewRow()
                Obj_Agcy_Cash_Rpd_Row.Item("CO_PATH") = ccc_co_path
                Obj_Agcy_Cash_Rpd_Row.Item("ENT_NO") = P_EntNo
                ' NO_SR is the zero-based grid index, whereas cheque rows below number from 1.
                Obj_Agcy_Cash_Rpd_Row.Item("NO_SR") = P_Row_Index
                ' Value.ToString() throws when a cell holds Nothing, so col_cp, col_rg_pend,
                ' col_rd_pend and col_note must be filled on every saved row or the save returns
                ' 0.
                Obj_Agcy_Cash_Rpd_Row.Item("STATUS") = P_Dgv.Item("col_cp", P_Row_Index).Value.ToString()
                Obj_Agcy_Cash_Rpd_Row.Item("NEW") = P_Dgv.Item("col_nw_old", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("INVOICE") = P_Dgv.Item("col_invno", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("BILL_DATE") = P_Dgv.Item("col_date", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("BILL_AMT") = Val(P_Dgv.Item("col_invamt", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("REC_AMT") = Val(P_Dgv.Item("col_part_rec", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PART_RECRG") = Val(P_Dgv.Item("col_part_recRg", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("TDS_AMT") = Val(P_Dgv.Item("col_tds_amt", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("OUT_AMT") = Val(P_Dgv.Item("col_osamt", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("ADJUST") = Val(P_Dgv.Item("col_adj", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("TOT_DISC") = Val(P_Dgv.Item("col_total_Addless", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("SP_TYPE") = P_Dgv.Item("col_sp_type", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("XX_ENT") = Val(P_Dgv.Item("col_xx_ent", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PER_1") = Val(P_Dgv.Item("col_per1", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("AMT_1") = Val(P_Dgv.Item("col_amt1", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PER_2") = Val(P_Dgv.Item("col_per2", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("AMT_2") = Val(P_Dgv.Item("col_amt2", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PER_3") = Val(P_Dgv.Item("col_per3", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("AMT_3") = Val(P_Dgv.Item("col_amt3", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PER_4") = Val(P_Dgv.Item("col_per4", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("AMT_4") = Val(P_Dgv.Item("col_amt4", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PER_5") = Val(P_Dgv.Item("col_per5", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("AMT_5") = Val(P_Dgv.Item("col_amt5", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PER_6") = Val(P_Dgv.Item("col_per6", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("AMT_6") = Val(P_Dgv.Item("col_amt6", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("PER_7") = Val(P_Dgv.Item("col_per7", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("AMT_7") = Val(P_Dgv.Item("col_amt7", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("ac_adls_code6") = Val(P_Dgv.Item("col_addless6_code", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("ac_adls_code7") = Val(P_Dgv.Item("col_addless7_code", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("RG_PEND") = P_Dgv.Item("col_rg_pend", P_Row_Index).Value.ToString()
                Obj_Agcy_Cash_Rpd_Row.Item("RD_PEND") = P_Dgv.Item("col_rd_pend", P_Row_Index).Value.ToString()
                Obj_Agcy_Cash_Rpd_Row.Item("RC_REM") = P_Dgv.Item("col_note", P_Row_Index).Value.ToString()
                Obj_Agcy_Cash_Rpd_Row.Item("AGCY_SRNO") = Val(P_Dgv.Item("Col_AgcySrNo", P_Row_Index).Value)
                Obj_Agcy_Cash_Rpd_Row.Item("SELEC") = ""

                Obj_Agcy_Cash_Rpd_Row.Item("PM_1") = P_Dgv.Item("col_pm1", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("PM_2") = P_Dgv.Item("col_pm2", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("PM_3") = P_Dgv.Item("col_pm3", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("PM_4") = P_Dgv.Item("col_pm4", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("PM_5") = P_Dgv.Item("col_pm5", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("PM_6") = P_Dgv.Item("col_pm6", P_Row_Index).Value
                Obj_Agcy_Cash_Rpd_Row.Item("PM_7") = P_Dgv.Item("col_pm7", P_Row_Index).Value

                ' Quantity, taxable, bill-close and adjustment-link columns are written as zeros
                ' or empty text whatever the grid holds.
                Obj_Agcy_Cash_Rpd_Row.Item("RD_TO_PCS") = 0
                Obj_Agcy_Cash_Rpd_Row.Item("RD_TO_QTY") = 0
                Obj_Agcy_Cash_Rpd_Row.Item("RD_PQ") = ""
                Obj_Agcy_Cash_Rpd_Row.Item("TAXABLE_AMT") = 0

                Obj_Agcy_Cash_Rpd_Row.Item("CloseBill") = ""
                Obj_Agcy_Cash_Rpd_Row.Item("Per_BC") = 0.0
                Obj_Agcy_Cash_Rpd_Row.Item("Amt_BC") = 0.0
                Obj_Agcy_Cash_Rpd_Row.Item("From_Adjusted_EntNo") = 0
                Obj_Agcy_Cash_Rpd_Row.Item("From_Adjusted_SpType") = ""

                Obj_Agcy_Cash_Rpd_Table.Rows.Add(Obj_Agcy_Cash_Rpd_Row)
            Next

            'OK DONE
        Catch err As Exception
            MsgBox(err.Message)
            Return (0)
        End Try


        Dim Obj_ChqDetail As New Obj_T_Agency_ChqDetail


        Dim Obj_ChqDetail_Table As DataTable = Nothing
        Dim Obj_ChqDetail_Row As DataRow

        Try

            ' Same row rule as the detail loop: the last grid row is left out and a single-row
            ' grid leaves the table Nothing. SR_NO is the index plus one, so the first cheque is
            ' 1.
            For P_Row_Index = 0 To P_DgvChqDetail.Rows.Count - 2

                If P_Row_Index = 0 Then
                    Obj_ChqDetail_Table = ObjAgcy_DataAccess.GetSchema("T_AGENCY_CHQDETAIL")
                End If
                Obj_ChqDetail_Row = Obj_ChqDetail_Table.NewRow()
                Obj_ChqDetail_Row.Item("CO_PATH") = ccc_co_path
                Obj_ChqDetail_Row.Item("ENT_NO") = P_EntNo
                Obj_ChqDetail_Row.Item("SR_NO") = P_Row_Index + 1
                Obj_ChqDetail_Row.Item("CHQ_NO") = P_DgvChqDetail.Item("col_chqno", P_Row_Index).Value.ToString()
                Obj_ChqDetail_Row.Item("CHQ_DATE") = P_DgvChqDetail.Item("col_chqdate", P_Row_Index).Value.ToString()
                Obj_ChqDetail_Row.Item("CHQ_CODE") = P_DgvChqDetail.Item("Col_ChqBank_Code", P_Row_Index).Value.ToString()
                Obj_ChqDetail_Row.Item("CHQ_BANK") = P_DgvChqDetail.Item("col_chqbank", P_Row_Index).Value.ToString()
                Obj_ChqDetail_Row.Item("CHQ_AMT") = P_DgvChqDetail.Item("col_chqamt", P_Row_Index).Value.ToString()
                Obj_ChqDetail_Table.Rows.Add(Obj_ChqDetail_Row)
            Next
            'OK DONE
        Catch err As Exception
            MsgBox(err.Message)
            Return (0)
        End Try


        'Single cash book company tran data table
        Dim SingleCashBook_TranData_Table As DataTable = Nothing
        Dim SingleCashBook_TranData_Row As DataRow
        Try
            ' Two balancing ledger rows for the voucher amount: sr_no 0 credits T_AC_CODE with
            ' T_REC_AMT under tr_code T_SUP_CODE, and sr_no 1 debits the same amount with the two
            ' codes swapped. A T_REC_AMT of 500 therefore gives Dr 0 / Cr 500 and Dr 500 / Cr 0.
            SingleCashBook_TranData_Table = ObjAgcy_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)

            SingleCashBook_TranData_Row = SingleCashBook_TranData_Table.NewRow()
            SingleCashBook_TranData_Row.Item("co_path") = ccc_co_path
            SingleCashBook_TranData_Row.Item("co_code") = ccc_co_code
            SingleCashBook_TranData_Row.Item("ent_no") = P_EntNo
            SingleCashBook_TranData_Row.Item("ent_date") = objAddress.T_REC_DATE
            SingleCashBook_TranData_Row.Item("tr_type") = TABLE_TRTYPE
            SingleCashBook_TranData_Row.Item("sr_no") = 0
            SingleCashBook_TranData_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO
            SingleCashBook_TranData_Row.Item("tr_code") = objAddress.T_SUP_CODE
            SingleCashBook_TranData_Row.Item("ac_code") = objAddress.T_AC_CODE
            SingleCashBook_TranData_Row.Item("dr_amount") = 0.0
            SingleCashBook_TranData_Row.Item("cr_amount") = objAddress.T_REC_AMT
            SingleCashBook_TranData_Row.Item("remark_1") = objAddress.T_REMARK_1
            SingleCashBook_TranData_Row.Item("remark_2") = objAddress.T_REMARK_2
            SingleCashBook_TranData_Row.Item("acc_pay") = objAddress.T_ACC_BILL
            SingleCashBook_TranData_Row.Item("sp_type") = TABLE_SPTYPE
            SingleCashBook_TranData_Row.Item("chq_dd_no") = objAddress.T_CHQ_NO
            SingleCashBook_TranData_Row.Item("cbj") = ""
            SingleCashBook_TranData_Row.Item("pend") = ""
            ' bill_no carries T_SRAL_NO on both voucher rows, whereas the add/less rows built
            ' later carry 0.
            SingleCashBook_TranData_Row.Item("bill_no") = objAddress.T_SRAL_NO
            SingleCashBook_TranData_Row.Item("chq_sele") = 0
            SingleCashBook_TranData_Row.Item("cr_amt") = 0
            SingleCashBook_TranData_Row.Item("db_amt") = 0
            SingleCashBook_TranData_Row.Item("chq_code") = 0
            SingleCashBook_TranData_Row.Item("cb_ent") = 0
            SingleCashBook_TranData_Row.Item("tik_un") = 0
            SingleCashBook_TranData_Table.Rows.Add(SingleCashBook_TranData_Row)

            ' Mirror of the row above with tr_code and ac_code exchanged and the amount moved to
            ' the debit side.
            SingleCashBook_TranData_Row = SingleCashBook_TranData_Table.NewRow()
            SingleCashBook_TranData_Row.Item("co_path") = ccc_co_path
            SingleCashBook_TranData_Row.Item("co_code") = ccc_co_code
            SingleCashBook_TranData_Row.Item("ent_no") = P_EntNo
            SingleCashBook_TranData_Row.Item("ent_date") = objAddress.T_REC_DATE
            SingleCashBook_TranData_Row.Item("tr_type") = TABLE_TRTYPE
            SingleCashBook_TranData_Row.Item("sr_no") = 1
            SingleCashBook_TranData_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO
            SingleCashBook_TranData_Row.Item("tr_code") = objAddress.T_AC_CODE
            SingleCashBook_TranData_Row.Item("ac_code") = objAddress.T_SUP_CODE
            SingleCashBook_TranData_Row.Item("dr_amount") = objAddress.T_REC_AMT
            SingleCashBook_TranData_Row.Item("cr_amount") = 0.0
            SingleCashBook_TranData_Row.Item("remark_1") = objAddress.T_REMARK_1
            SingleCashBook_TranData_Row.Item("remark_2") = objAddress.T_REMARK_2
            SingleCashBook_TranData_Row.Item("acc_pay") = objAddress.T_ACC_BILL
            SingleCashBook_TranData_Row.Item("sp_type") = TABLE_SPTYPE
            SingleCashBook_TranData_Row.Item("chq_dd_no") = objAddress.T_CHQ_NO
            SingleCashBook_TranData_Row.Item("cbj") = ""
            SingleCashBook_TranData_Row.Item("pend") = ""
            SingleCashBook_TranData_Row.Item("bill_no") = objAddress.T_SRAL_NO
            SingleCashBook_TranData_Row.Item("chq_sele") = 0
            SingleCashBook_TranData_Row.Item("cr_amt") = 0
            SingleCashBook_TranData_Row.Item("db_amt") = 0
            SingleCashBook_TranData_Row.Item("chq_code") = 0
            SingleCashBook_TranData_Row.Item("cb_ent") = 0
            SingleCashBook_TranData_Row.Item("tik_un") = 0
            SingleCashBook_TranData_Table.Rows.Add(SingleCashBook_TranData_Row)
            'OK DONE
        Catch err As Exception
            MsgBox(err.Message)
            Return (0)
        End Try

        'Single cash book company customer tran data table
        Dim SingleCashBook_CompanyCustomer_TranData_Table As DataTable = Nothing
        ' Add/less rows for all grid rows collect in this one table; this schema fetch is outside
        ' any Try, so a failure here propagates to the caller instead of returning 0.
        SingleCashBook_CompanyCustomer_TranData_Table = ObjAgcy_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)

        Dim AMT_1 As Decimal

        Dim AMT_2 As Decimal

        Dim AMT_3 As Decimal

        Dim AMT_4 As Decimal

        Dim AMT_5 As Decimal

        Dim AMT_6 As Decimal

        Dim AMT_7 As Decimal


        Dim P_Adls_Per1 As Decimal

        Dim P_Adls_Per2 As Decimal

        Dim P_Adls_Per3 As Decimal

        Dim P_Adls_Per4 As Decimal

        Dim P_Adls_Per5 As Decimal

        Dim P_Adls_Per6 As Decimal

        Dim P_Adls_Per7 As Decimal


        Dim PM_1 As String
        Dim PM_2 As String
        Dim PM_3 As String
        Dim PM_4 As String
        Dim PM_5 As String
        Dim PM_6 As String
        Dim PM_7 As String

        Dim P_Invoice_No As String = ""
        Dim P_RgPend As String = ""
        Dim P_RdPend As String = ""
        Dim Remark_2 As String = ""


        ' Add/less ledger rows start after sr_no 0 and 1. Each grid row reserves 35 numbers, five
        ' per add/less column, and the helper writes offsets 0, 1, 3 and 4 of each block. For
        ' example grid row 0, column 3 has base 2 + 10 = 12 and writes 12, 13, 15 and 16, and grid
        ' row 1 starts at 37.
        Dim temp_sr_no As Integer = 2

        Try

            For P_Row_Index = 0 To P_Dgv.Rows.Count - 2


                ' PM_n is the sign text for column n; the helper treats "+" one way and any other
                ' value the opposite way when choosing the debit or credit side.
                PM_1 = P_Dgv.Item("Col_pm1", P_Row_Index).Value
                PM_2 = P_Dgv.Item("Col_pm2", P_Row_Index).Value
                PM_3 = P_Dgv.Item("Col_pm3", P_Row_Index).Value
                PM_4 = P_Dgv.Item("Col_pm4", P_Row_Index).Value
                PM_5 = P_Dgv.Item("Col_pm5", P_Row_Index).Value
                PM_6 = P_Dgv.Item("Col_pm6", P_Row_Index).Value
                PM_7 = P_Dgv.Item("Col_pm7", P_Row_Index).Value

                AMT_1 = Val(P_Dgv.Item("Col_amt1", P_Row_Index).Value)
                AMT_2 = Val(P_Dgv.Item("Col_amt2", P_Row_Index).Value)
                AMT_3 = Val(P_Dgv.Item("Col_amt3", P_Row_Index).Value)
                AMT_4 = Val(P_Dgv.Item("Col_amt4", P_Row_Index).Value)
                AMT_5 = Val(P_Dgv.Item("Col_amt5", P_Row_Index).Value)
                AMT_6 = Val(P_Dgv.Item("Col_amt6", P_Row_Index).Value)
                AMT_7 = Val(P_Dgv.Item("Col_amt7", P_Row_Index).Value)

                P_Adls_Per1 = Val(P_Dgv.Item("Col_per1", P_Row_Index).Value)
                P_Adls_Per2 = Val(P_Dgv.Item("Col_per2", P_Row_Index).Value)
                P_Adls_Per3 = Val(P_Dgv.Item("Col_per3", P_Row_Index).Value)
                P_Adls_Per4 = Val(P_Dgv.Item("Col_per4", P_Row_Index).Value)
                P_Adls_Per5 = Val(P_Dgv.Item("Col_per5", P_Row_Index).Value)
                P_Adls_Per6 = Val(P_Dgv.Item("Col_per6", P_Row_Index).Value)
                P_Adls_Per7 = Val(P_Dgv.Item("Col_per7", P_Row_Index).Value)

                P_Invoice_No = P_Dgv.Item("col_invno", P_Row_Index).Value.ToString()
                P_RgPend = P_Dgv.Item("col_rg_pend", P_Row_Index).Value.ToString()
                P_RdPend = P_Dgv.Item("col_rd_pend", P_Row_Index).Value.ToString()
                Remark_2 = P_Dgv.Item("col_note", P_Row_Index).Value.ToString()

                ' Column n of the grid row is posted against account p_adls_cdn with its own sign,
                ' amount and percentage; a zero amount writes nothing for that column.
                Save_AddLess_Entery_To_Trandata(AMT_1, PM_1, temp_sr_no, p_adls_cd1, SingleCashBook_CompanyCustomer_TranData_Table, objAddress, P_Invoice_No, P_Adls_Per1)

                Save_AddLess_Entery_To_Trandata(AMT_2, PM_2, temp_sr_no + 5, p_adls_cd2, SingleCashBook_CompanyCustomer_TranData_Table, objAddress, P_Invoice_No, P_Adls_Per2)

                Save_AddLess_Entery_To_Trandata(AMT_3, PM_3, temp_sr_no + 10, p_adls_cd3, SingleCashBook_CompanyCustomer_TranData_Table, objAddress, P_Invoice_No, P_Adls_Per3)

                Save_AddLess_Entery_To_Trandata(AMT_4, PM_4, temp_sr_no + 15, p_adls_cd4, SingleCashBook_CompanyCustomer_TranData_Table, objAddress, P_Invoice_No, P_Adls_Per4)

                Save_AddLess_Entery_To_Trandata(AMT_5, PM_5, temp_sr_no + 20, p_adls_cd5, SingleCashBook_CompanyCustomer_TranData_Table, objAddress, P_Invoice_No, P_Adls_Per5)

                Save_AddLess_Entery_To_Trandata(AMT_6, PM_6, temp_sr_no + 25, p_adls_cd6, SingleCashBook_CompanyCustomer_TranData_Table, objAddress, P_Invoice_No, P_Adls_Per6)

                Save_AddLess_Entery_To_Trandata(AMT_7, PM_7, temp_sr_no + 30, p_adls_cd7, SingleCashBook_CompanyCustomer_TranData_Table, objAddress, P_Invoice_No, P_Adls_Per7)

                ' Moves to the next 35-number block so the next grid row's sr_no values follow
                ' those of this one.
                temp_sr_no = temp_sr_no + 35
            Next


            'OK DONE
        Catch err As Exception
            MsgBox(err.Message)
            Return (0)
        End Try


        'COMMISION ENTRY
        Dim SingleCashBook_Commission_TranData_Table As DataTable = Nothing
        Dim SingleCashBook_Commission_TranData_Row As DataRow
        Dim Pend As String = "P"
        Try
            ' Fixed pair for T_COMMI_AMT with account code 640: sr_no 41 debits under tr_code 640
            ' against T_AC_CODE and is marked pend P, and sr_no 42 credits with the two codes
            ' exchanged. Both carry sp_type 1SL and cbj SL rather than TABLE_SPTYPE. An exception
            ' in this block does not stop the save.
            SingleCashBook_Commission_TranData_Table = ObjAgcy_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)
            SingleCashBook_Commission_TranData_Row = SingleCashBook_Commission_TranData_Table.NewRow

            SingleCashBook_Commission_TranData_Row.Item("co_path") = ccc_co_path
            SingleCashBook_Commission_TranData_Row.Item("ent_no") = P_EntNo
            SingleCashBook_Commission_TranData_Row.Item("ent_date") = objAddress.T_REC_DATE
            SingleCashBook_Commission_TranData_Row.Item("tr_type") = TABLE_TRTYPE
            SingleCashBook_Commission_TranData_Row.Item("sr_no") = 41
            SingleCashBook_Commission_TranData_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO
            SingleCashBook_Commission_TranData_Row.Item("tr_code") = 640
            SingleCashBook_Commission_TranData_Row.Item("ac_code") = objAddress.T_AC_CODE
            SingleCashBook_Commission_TranData_Row.Item("dr_amount") = objAddress.T_COMMI_AMT
            SingleCashBook_Commission_TranData_Row.Item("cr_amount") = 0.0
            SingleCashBook_Commission_TranData_Row.Item("remark_1") = objAddress.T_REMARK_1
            SingleCashBook_Commission_TranData_Row.Item("remark_2") = ""
            SingleCashBook_Commission_TranData_Row.Item("sp_type") = "1SL"
            SingleCashBook_Commission_TranData_Row.Item("cbj") = "SL"
            SingleCashBook_Commission_TranData_Row.Item("pend") = Pend
            SingleCashBook_Commission_TranData_Row.Item("bill_no") = objAddress.T_SRAL_NO
            SingleCashBook_Commission_TranData_Row.Item("chq_sele") = 0
            SingleCashBook_Commission_TranData_Row.Item("cr_amt") = 0
            SingleCashBook_Commission_TranData_Row.Item("db_amt") = 0
            SingleCashBook_Commission_TranData_Row.Item("chq_code") = 0
            SingleCashBook_Commission_TranData_Row.Item("cb_ent") = 0
            SingleCashBook_Commission_TranData_Row.Item("tik_un") = 0
            SingleCashBook_Commission_TranData_Table.Rows.Add(SingleCashBook_Commission_TranData_Row)

            SingleCashBook_Commission_TranData_Row = SingleCashBook_Commission_TranData_Table.NewRow

            SingleCashBook_Commission_TranData_Row.Item("co_path") = ccc_co_path
            SingleCashBook_Commission_TranData_Row.Item("ent_no") = P_EntNo
            SingleCashBook_Commission_TranData_Row.Item("ent_date") = objAddress.T_REC_DATE
            SingleCashBook_Commission_TranData_Row.Item("tr_type") = TABLE_TRTYPE
            SingleCashBook_Commission_TranData_Row.Item("sr_no") = 42
            SingleCashBook_Commission_TranData_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO
            SingleCashBook_Commission_TranData_Row.Item("tr_code") = objAddress.T_AC_CODE
            SingleCashBook_Commission_TranData_Row.Item("ac_code") = 640
            SingleCashBook_Commission_TranData_Row.Item("dr_amount") = 0.0
            SingleCashBook_Commission_TranData_Row.Item("cr_amount") = objAddress.T_COMMI_AMT
            SingleCashBook_Commission_TranData_Row.Item("remark_1") = objAddress.T_REMARK_1
            SingleCashBook_Commission_TranData_Row.Item("remark_2") = ""
            SingleCashBook_Commission_TranData_Row.Item("sp_type") = "1SL"
            SingleCashBook_Commission_TranData_Row.Item("cbj") = "SL"
            SingleCashBook_Commission_TranData_Row.Item("pend") = ""
            SingleCashBook_Commission_TranData_Row.Item("bill_no") = objAddress.T_SRAL_NO
            SingleCashBook_Commission_TranData_Row.Item("chq_sele") = 0
            SingleCashBook_Commission_TranData_Row.Item("cr_amt") = 0
            SingleCashBook_Commission_TranData_Row.Item("db_amt") = 0
            SingleCashBook_Commission_TranData_Row.Item("chq_code") = 0
            SingleCashBook_Commission_TranData_Row.Item("cb_ent") = 0
            SingleCashBook_Commission_TranData_Row.Item("tik_un") = 0
            SingleCashBook_Commission_TranData_Table.Rows.Add(SingleCashBook_Commission_TranData_Row)
            'OK DONE
        Catch err As Exception
        End Try


        ' SaveFinal_ROLL sets this to True through its ByRef p_HasError when it rolls back; it
        ' stays False after a commit, which gives the result 1.
        Dim Send_Brk_Enty_MsgBox As Boolean = False
        ' The tables go in as positional Object parameters: header, detail, voucher ledger rows,
        ' then add/less rows, followed later by the cheque table. The add/less table is the one
        ' SaveFinal_ROLL skips when T_Bill_To_OnAccount is Y.
        SaveFinal_ROLL(Obj_Agcy_Cash_Mn_Table, Obj_Agcy_Cash_Rpd_Table, SingleCashBook_TranData_Table, SingleCashBook_CompanyCustomer_TranData_Table, P_Dgv, P_EntNo, P_BtnClick, _
                       Send_Brk_Enty_MsgBox, P_Receipt_Payment, P_All_Party_True_False, objAddress.T_AC_CODE, objAddress.T_REC_AMT, Obj_ChqDetail_Table, _
                       SingleCashBook_Commission_TranData_Table, objAddress.T_REC_AMT)


        If Send_Brk_Enty_MsgBox = False Then
            Return (1)
        End If
        Return (0)
    End Function
    ''' <summary>
    ''' Adds four ledger rows for one non-zero add/less amount, forming two balanced pairs: account
    ''' P_Ac_Code against the party T_AC_CODE, and P_Ac_Code against T_SUP_CODE. All parameters are
    ''' untyped and ByRef, so every use is late bound; the entry number comes from the field
    ''' T_EntNo, which SaveData_ROLL sets before calling.
    ''' </summary>
    Private Sub Save_AddLess_Entery_To_Trandata(ByRef P_Amount, ByRef P_Plus_Min, ByRef P_NoSr, ByRef P_Ac_Code, ByRef P_Dt_TranData1_Table, ByRef P_objAddress, ByRef P_InvoiceNo, ByRef P_Per_Tag)
        Dim P_Dr_Amt As Decimal
        Dim P_Cr_Amt As Decimal
        Dim SingleCashBook_TranData_Row As DataRow

        ' A zero amount adds no rows, leaving that column's five sr_no values unused.
        If P_Amount = 0 Then
            Exit Sub
        End If
        ' With "+" a positive amount goes to the debit side of the first row and a negative one to
        ' the credit side; any other sign reverses this. For example "+" with 150 gives Dr 150 /
        ' Cr 0, "-" with 150 gives Dr 0 / Cr 150, and "+" with -150 gives Dr 0 / Cr 150.
        If P_Plus_Min = "+" Then
            P_Dr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
            P_Cr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
        Else
            P_Dr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
            P_Cr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
        End If

        SingleCashBook_TranData_Row = P_Dt_TranData1_Table.NewRow

        SingleCashBook_TranData_Row.Item("co_path") = ccc_co_path
        SingleCashBook_TranData_Row.Item("co_code") = ccc_co_code
        SingleCashBook_TranData_Row.Item("ent_no") = T_EntNo
        SingleCashBook_TranData_Row.Item("ent_date") = P_objAddress.T_REC_DATE
        SingleCashBook_TranData_Row.Item("tr_type") = TABLE_TRTYPE
        ' The first row uses P_NoSr with tr_code P_Ac_Code and ac_code T_AC_CODE, carrying the
        ' debit and credit just computed.
        SingleCashBook_TranData_Row.Item("sr_no") = P_NoSr
        SingleCashBook_TranData_Row.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO
        SingleCashBook_TranData_Row.Item("tr_code") = P_Ac_Code
        SingleCashBook_TranData_Row.Item("ac_code") = P_objAddress.T_AC_CODE
        SingleCashBook_TranData_Row.Item("dr_amount") = P_Dr_Amt
        SingleCashBook_TranData_Row.Item("cr_amount") = P_Cr_Amt
        ' Remark is the invoice number, two spaces, then the percentage with a % sign when it is
        ' non-zero; invoice A101 with 2.5 gives "A101  2.5%", and with 0 gives "A101  " ending in
        ' the two spaces.
        SingleCashBook_TranData_Row.Item("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString() + "%", "")
        SingleCashBook_TranData_Row.Item("remark_2") = ""
        SingleCashBook_TranData_Row.Item("sp_type") = TABLE_SPTYPE
        SingleCashBook_TranData_Row.Item("cbj") = ""
        SingleCashBook_TranData_Row.Item("pend") = ""
        ' Unlike the voucher's own ledger rows, add/less rows carry bill_no 0 and cb_ent 2.
        SingleCashBook_TranData_Row.Item("bill_no") = 0
        SingleCashBook_TranData_Row.Item("chq_sele") = 0
        SingleCashBook_TranData_Row.Item("cr_amt") = 0
        SingleCashBook_TranData_Row.Item("db_amt") = 0
        SingleCashBook_TranData_Row.Item("chq_code") = 0
        SingleCashBook_TranData_Row.Item("cb_ent") = 2
        SingleCashBook_TranData_Row.Item("tik_un") = 0
        P_Dt_TranData1_Table.Rows.Add(SingleCashBook_TranData_Row)


        ' The second row, at P_NoSr + 1, mirrors the first: codes exchanged and debit and credit
        ' swapped, so the two rows balance.
        SingleCashBook_TranData_Row = P_Dt_TranData1_Table.NewRow

        SingleCashBook_TranData_Row.Item("co_path") = ccc_co_path
        SingleCashBook_TranData_Row.Item("co_code") = ccc_co_code
        SingleCashBook_TranData_Row.Item("ent_no") = T_EntNo
        SingleCashBook_TranData_Row.Item("ent_date") = P_objAddress.T_REC_DATE
        SingleCashBook_TranData_Row.Item("tr_type") = TABLE_TRTYPE
        SingleCashBook_TranData_Row.Item("sr_no") = P_NoSr + 1
        SingleCashBook_TranData_Row.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO
        SingleCashBook_TranData_Row.Item("tr_code") = P_objAddress.T_AC_CODE
        SingleCashBook_TranData_Row.Item("ac_code") = P_Ac_Code
        SingleCashBook_TranData_Row.Item("dr_amount") = P_Cr_Amt
        SingleCashBook_TranData_Row.Item("cr_amount") = P_Dr_Amt
        SingleCashBook_TranData_Row.Item("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString() + "%", "")
        SingleCashBook_TranData_Row.Item("remark_2") = ""
        SingleCashBook_TranData_Row.Item("sp_type") = TABLE_SPTYPE
        SingleCashBook_TranData_Row.Item("cbj") = ""
        SingleCashBook_TranData_Row.Item("pend") = ""
        SingleCashBook_TranData_Row.Item("bill_no") = 0
        SingleCashBook_TranData_Row.Item("chq_sele") = 0
        SingleCashBook_TranData_Row.Item("cr_amt") = 0
        SingleCashBook_TranData_Row.Item("db_amt") = 0
        SingleCashBook_TranData_Row.Item("chq_code") = 0
        SingleCashBook_TranData_Row.Item("cb_ent") = 2
        SingleCashBook_TranData_Row.Item("tik_un") = 0
        P_Dt_TranData1_Table.Rows.Add(SingleCashBook_TranData_Row)


        ' The third row, at P_NoSr + 3, pairs P_Ac_Code with T_SUP_CODE using the swapped amounts;
        ' offset +2 is never written.
        SingleCashBook_TranData_Row = P_Dt_TranData1_Table.NewRow

        SingleCashBook_TranData_Row.Item("co_path") = ccc_co_path
        SingleCashBook_TranData_Row.Item("co_code") = ccc_co_code
        SingleCashBook_TranData_Row.Item("ent_no") = T_EntNo
        SingleCashBook_TranData_Row.Item("ent_date") = P_objAddress.T_REC_DATE
        SingleCashBook_TranData_Row.Item("tr_type") = TABLE_TRTYPE
        SingleCashBook_TranData_Row.Item("sr_no") = P_NoSr + 3
        SingleCashBook_TranData_Row.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO
        SingleCashBook_TranData_Row.Item("tr_code") = P_Ac_Code
        SingleCashBook_TranData_Row.Item("ac_code") = P_objAddress.T_SUP_CODE
        SingleCashBook_TranData_Row.Item("dr_amount") = P_Cr_Amt
        SingleCashBook_TranData_Row.Item("cr_amount") = P_Dr_Amt
        SingleCashBook_TranData_Row.Item("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString() + "%", "")
        SingleCashBook_TranData_Row.Item("remark_2") = ""
        SingleCashBook_TranData_Row.Item("sp_type") = TABLE_SPTYPE
        SingleCashBook_TranData_Row.Item("cbj") = ""
        SingleCashBook_TranData_Row.Item("pend") = ""
        SingleCashBook_TranData_Row.Item("bill_no") = 0
        SingleCashBook_TranData_Row.Item("chq_sele") = 0
        SingleCashBook_TranData_Row.Item("cr_amt") = 0
        SingleCashBook_TranData_Row.Item("db_amt") = 0
        SingleCashBook_TranData_Row.Item("chq_code") = 0
        SingleCashBook_TranData_Row.Item("cb_ent") = 2
        SingleCashBook_TranData_Row.Item("tik_un") = 0
        P_Dt_TranData1_Table.Rows.Add(SingleCashBook_TranData_Row)


        ' The fourth row, at P_NoSr + 4, reverses the third with the original debit and credit,
        ' closing the second balanced pair.
        SingleCashBook_TranData_Row = P_Dt_TranData1_Table.NewRow

        SingleCashBook_TranData_Row.Item("co_path") = ccc_co_path
        SingleCashBook_TranData_Row.Item("co_code") = ccc_co_code
        SingleCashBook_TranData_Row.Item("ent_no") = T_EntNo
        SingleCashBook_TranData_Row.Item("ent_date") = P_objAddress.T_REC_DATE
        SingleCashBook_TranData_Row.Item("tr_type") = TABLE_TRTYPE
        SingleCashBook_TranData_Row.Item("sr_no") = P_NoSr + 4
        SingleCashBook_TranData_Row.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO
        SingleCashBook_TranData_Row.Item("tr_code") = P_objAddress.T_SUP_CODE
        SingleCashBook_TranData_Row.Item("ac_code") = P_Ac_Code
        SingleCashBook_TranData_Row.Item("dr_amount") = P_Dr_Amt
        SingleCashBook_TranData_Row.Item("cr_amount") = P_Cr_Amt
        SingleCashBook_TranData_Row.Item("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString() + "%", "")
        SingleCashBook_TranData_Row.Item("remark_2") = ""
        SingleCashBook_TranData_Row.Item("sp_type") = TABLE_SPTYPE
        SingleCashBook_TranData_Row.Item("cbj") = ""
        SingleCashBook_TranData_Row.Item("pend") = ""
        SingleCashBook_TranData_Row.Item("bill_no") = 0
        SingleCashBook_TranData_Row.Item("chq_sele") = 0
        SingleCashBook_TranData_Row.Item("cr_amt") = 0
        SingleCashBook_TranData_Row.Item("db_amt") = 0
        SingleCashBook_TranData_Row.Item("chq_code") = 0
        SingleCashBook_TranData_Row.Item("cb_ent") = 2
        SingleCashBook_TranData_Row.Item("tik_un") = 0
        P_Dt_TranData1_Table.Rows.Add(SingleCashBook_TranData_Row)

    End Sub

    ''' <summary>
    ''' Writes the prepared tables and the pending flags in one SqlTransaction on a new connection
    ''' from All_sSQL_Strg, committing only after every step succeeds. On an exception inside the
    ''' Try it rolls back, sets p_HasError to True and shows the message, and the connection is
    ''' closed in Finally either way. Parameters are typed Object, so calls on them are late bound
    ''' and P_Dgv must expose Rows and Item as the grid from SaveData_ROLL does.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, ByVal P_Dt_Detail_Table As Object, _
                                         ByVal P_Dt_TranData_Table As Object, ByVal P_Dt_TranData1_Table As Object, _
                                         ByVal P_Dgv As Object, ByVal P_EntNo As Object, ByVal P_BtnClick As Object, _
                                         ByRef p_HasError As Object, _
                                         ByVal P_Receipt_Payment As Object, _
                                         ByVal P_All_Party_True_False As Object _
                                         , ByVal P_Ac_Code As Object _
                                         , ByVal P_Rec_amt As Object _
                                         , ByVal P_Dt_ChqDetail_Table As Object _
                                         , ByRef P_Dt_TranData1_Brk_Table As Object _
                                         , ByVal P_Brk_amt As Object _
                                         )

        Dim ConnectionString As String = All_sSQL_Strg
        Dim Conn As New SqlConnection(ConnectionString)

        Dim Da As New SqlDataAdapter
        Dim Cb As New SqlCommandBuilder
        Dim myTrans As SqlTransaction
        Dim myCommand As SqlCommand = Conn.CreateCommand

        ' Opening the connection and starting the transaction happen before the Try, so an error
        ' here reaches the caller directly and p_HasError is not set.
        Conn.Open()
        myTrans = Conn.BeginTransaction()

        Try

            myCommand.Transaction = myTrans

            myCommand.CommandType = CommandType.Text
            myCommand.CommandText = "select * from " & TABLE_NAME & ""
            ' Each adapter selects the whole target table so that SqlCommandBuilder can derive its
            ' insert and update commands; Update then sends the DataTable's added rows as inserts
            ' and its modified rows as updates.
            Da = New SqlDataAdapter(myCommand)
            Cb = New SqlCommandBuilder(Da)
            Da.Update(P_Dt_Main_Table)


            ' On an edit, the entry's existing ledger rows with TABLE_SPTYPE are deleted before
            ' the rebuilt voucher and add/less rows are inserted, so the new rows replace the old
            ' ones instead of duplicating them.
            If P_BtnClick = 2 Then
                myCommand.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type = '" & TABLE_SPTYPE & "'"
                myCommand.ExecuteNonQuery()
            End If

            myCommand.CommandType = CommandType.Text
            myCommand.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
            Da = New SqlDataAdapter(myCommand)
            Cb = New SqlCommandBuilder(Da)
            Da.Update(P_Dt_TranData_Table)

            ' When T_Bill_To_OnAccount is Y the add/less rows are not inserted; on such an edit
            ' the delete above has already removed the earlier ones.
            If Me.T_Bill_To_OnAccount = "N" Then
                myCommand.CommandType = CommandType.Text
                myCommand.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
                Da = New SqlDataAdapter(myCommand)
                Cb = New SqlCommandBuilder(Da)
                Da.Update(P_Dt_TranData1_Table)

            End If


            ' On an edit the old detail and cheque rows are removed before the new ones are
            ' inserted; with T_Bill_To_OnAccount Y the detail insert below is skipped, so the
            ' entry is left with no detail rows.
            If P_BtnClick = 2 Then
                myCommand.CommandText = "delete from " & TABLE_NAME_DTL & "    where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                myCommand.ExecuteNonQuery()

                myCommand.CommandText = "delete from " & TABLE_NAME_DTLCHQ & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                myCommand.ExecuteNonQuery()
            End If

            ' The cheque table is Nothing when the cheque grid had no saved rows, so nothing is
            ' written for it.
            If P_Dt_ChqDetail_Table IsNot Nothing Then
                myCommand.CommandText = "select * from " & TABLE_NAME_DTLCHQ & ""
                Da = New SqlDataAdapter(myCommand)
                Cb = New SqlCommandBuilder(Da)
                Da.Update(P_Dt_ChqDetail_Table)
            End If

            If Me.T_Bill_To_OnAccount = "N" Then
                If P_Dt_Detail_Table IsNot Nothing Then
                    myCommand.CommandText = "select * from " & TABLE_NAME_DTL & ""
                    Da = New SqlDataAdapter(myCommand)
                    Cb = New SqlCommandBuilder(Da)
                    Da.Update(P_Dt_Detail_Table)
                End If
            End If

            Dim i As Integer
            ' Pending flags for each grid row except the last, when its col_cp is not X. A bill
            ' marked N in col_nw_old is updated in the ledger table, on its sr_no 0 row with
            ' sp_type 1SL or 1PU; any other bill is updated in the outstanding-bill table by entry
            ' number and the row's sp_type. The new value is the row's col_cp text, or P when
            ' T_Bill_To_OnAccount is Y.
            For i = 0 To P_Dgv.Rows.Count - 2
                'Update Pending 
                If P_Dgv.Item("col_nw_old", i).Value = "N" Then
                    If P_Dgv.Item("col_cp", i).Value.ToString() <> "X" Then
                        'Update In Seprate Transaction Table
                        If Me.T_Bill_To_OnAccount = "Y" Then
                            myCommand.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & " and sp_type IN ('1SL','1PU')"
                        Else
                            ' Parameters are cleared before each add because the single command
                            ' object is reused for every statement in this transaction.
                            myCommand.Parameters.Clear()
                            myCommand.Parameters.AddWithValue("@pend", "" & P_Dgv.Item("col_cp", i).Value)
                            myCommand.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend=@pend where " & ccc_co_query & " and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & " and sp_type IN ('1SL','1PU')"
                        End If
                    End If
                    myCommand.ExecuteNonQuery()
                Else
                    'Update In Seprate Transaction Table
                    If P_Dgv.Item("col_cp", i).Value.ToString() <> "X" Then

                        If Me.T_Bill_To_OnAccount = "Y" Then
                            myCommand.Parameters.Clear()
                            myCommand.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                            myCommand.CommandText = "update " & TABLE_OSBILL & " set pend='P' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & " and sp_type=@sp_type"
                        Else
                            myCommand.Parameters.Clear()
                            myCommand.Parameters.AddWithValue("@pend", "" & P_Dgv.Item("col_cp", i).Value)
                            myCommand.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                            myCommand.CommandText = "update " & TABLE_OSBILL & " set pend=@pend where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & " and sp_type=@sp_type"
                        End If

                    End If
                    myCommand.ExecuteNonQuery()
                End If

            Next

            ' Commit happens only after the header, ledger, cheque and detail writes and all
            ' pending-flag updates have succeeded.
            myTrans.Commit()

        Catch ex As Exception
            ' Rollback undoes every write of this call, including the header insert or update made
            ' first.
            myTrans.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            If Conn IsNot Nothing Then
                Conn.Close()
                Conn = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Removes one voucher by entry number in a single transaction: detail rows, cheque rows, its
    ''' TABLE_SPTYPE ledger rows and then the header. It then sets each linked bill from the grid
    ''' back to pending P. Returns 1 after commit and 0 after rollback, without showing a message.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Integer, _
                               ByVal P_Dgv As Js1_DataGridView, _
                               ByVal P_Receipt_Payment As String) As Integer

        T_Receipt_Payment = P_Receipt_Payment

        Dim All_ConnectionString As String = All_sSQL_Strg
        Dim Conn As New SqlConnection(All_ConnectionString)

        Dim Da As New SqlDataAdapter
        Dim Cb As New SqlCommandBuilder
        Dim myTrans As SqlTransaction
        Dim myCommand As SqlCommand = Conn.CreateCommand

        Conn.Open()

        myTrans = Conn.BeginTransaction()

        Try
            myCommand.Transaction = myTrans
            ' Child rows are removed before the header row, in the opposite order to the save.
            myCommand.CommandText = "delete from " & TABLE_NAME_DTL & "    where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            myCommand.ExecuteNonQuery()


            myCommand.CommandText = "delete from " & TABLE_NAME_DTLCHQ & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            myCommand.ExecuteNonQuery()


            myCommand.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & "    where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
            myCommand.ExecuteNonQuery()

            myCommand.CommandText = "delete from " & TABLE_NAME & "        where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            myCommand.ExecuteNonQuery()

            Dim i As Integer
            ' The grid is read as in SaveFinal_ROLL, leaving out its last row.
            For i = 0 To P_Dgv.Rows.Count - 2
                'Update Pending 
                If P_Dgv.Item("col_nw_old", i).Value = "N" Then
                    myCommand.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & " and sp_type IN ('1SL','1PU')"
                    myCommand.ExecuteNonQuery()
                Else
                    'Update In Seprate Transaction Table
                    myCommand.Parameters.Clear()
                    myCommand.Parameters.AddWithValue("@sp_type", "" & P_Dgv.Item("col_sp_type", i).Value)
                    myCommand.CommandText = "update " & TABLE_OSBILL & "   set pend='P' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("col_xx_ent", i).Value) & " and sp_type=@sp_type"
                    myCommand.ExecuteNonQuery()
                End If

            Next

            myTrans.Commit()
            Return (1)
        Catch ex As Exception
            ' Any failed delete or update leaves all the voucher's rows as they were, and the
            ' caller sees only the 0 result.
            myTrans.Rollback()
            Return (0)
        Finally
            If Conn IsNot Nothing Then
                Conn.Close()
                Conn = Nothing
            End If
        End Try


    End Function
End Class
End Namespace
