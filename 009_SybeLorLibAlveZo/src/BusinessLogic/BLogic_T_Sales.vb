Imports System.Data
Imports System.Data.SqlClient
Imports System.Management
Imports EltaNex
Imports SybeLor.LibAlveZo.Utils
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
''' <summary>
''' Loads, saves and deletes sales invoices (T_SALES with T_SL_ITEM, T_SL_DT and I_OUTWARD_DT) and
''' posts their ledger rows with sp_type '1SL'.
''' </summary>
Public Class BLogic_T_Sales
    ''' <summary>
    ''' Instance-level data access object used only by GetDataObj. SaveData_ROLL declares a local
    ''' variable with the same name, which hides this field inside that method.
    ''' </summary>
    Dim Obj_DataAccess As New DataAccess
    ''' <summary>
    ''' Holds the book name of the last SaveData_ROLL call on this instance. It is passed to
    ''' SaveFinal_ROLL as PP_BookName, and it keeps its value between saves until the next call
    ''' overwrites it.
    ''' </summary>
    Dim P_BookName As String = ""

    ''' <summary>
    ''' Header table for sales entries. SaveData_ROLL uses it for the schema and for the next
    ''' ENT_NO. SaveFinal_ROLL and DataDelete_ROLL use it in their select-based updates and in the
    ''' delete.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_SALES"
    ''' <summary>
    ''' Item-line table. Every row is tied to its header by ENT_NO and numbered by SR_NO from the
    ''' grid order.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_SL_ITEM"

    ''' <summary>
    ''' Quantity-detail table. Its rows come either from the caller's temporary table or from the
    ''' source named by P_sl_detail_tbl, never from both.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL_QTY As String = "T_SL_DT"
    ''' <summary>
    ''' Ledger rows for this voucher carry this sp_type, and both the modify and delete paths filter
    ''' on it.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1SL"
    ''' <summary>
    ''' Written to tr_type on both item rows and ledger rows. It is separate from TABLE_SPTYPE,
    ''' which is the value the delete filters use on ledger rows.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "SL"

    ''' <summary>
    ''' Reads the first row of the query result into an Obj_T_Sales and returns Nothing when no row
    ''' matches. The query must also return the joined name columns (book, p_name, d_name, b_name,
    ''' st_name, trns_name, type). A missing column throws. Val turns blank or null numbers into 0,
    ''' and null text becomes "".
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Sales
        Dim dt As New DataTable

        ' The caller supplies both the table and the full query, so the filter and joins are
        ' decided outside this class. Only the first returned row is read, and any extra rows are
        ' ignored.
        dt = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        ' The object is created before the row check and is replaced by Nothing when the result is
        ' empty.
        Dim objAddress As New Obj_T_Sales

        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                ' Numeric fields go through ToString and then Val. Val reads leading digits with a
                ' period as the decimal mark. Example: "12.50" gives 12.5, and a DBNull, whose
                ' ToString is "", gives 0.
                objAddress.T_ENT_NO = Val(dt.Rows(0)("ent_no").ToString)
                objAddress.T_CO_PATH = dt.Rows(0)("co_path").ToString
                objAddress.T_TR_CODE = Val(dt.Rows(0)("tr_code").ToString)
                objAddress.T_SRAL_NO = Val(dt.Rows(0)("sral_no").ToString)
                objAddress.T_BILL_NO = Val(dt.Rows(0)("bill_no").ToString)
                ' Text fields keep the column's string form unchanged. A null column becomes ""
                ' rather than Nothing, so callers never see a null string from this method.
                objAddress.T_CBILL_NO = dt.Rows(0)("cbill_no").ToString
                objAddress.T_NCBILL_NO = dt.Rows(0)("ncbill_no").ToString
                objAddress.T_BILL_DATE = dt.Rows(0)("bill_date").ToString
                objAddress.T_CHLN_NO = dt.Rows(0)("chln_no").ToString
                objAddress.T_CCHLN_NO = dt.Rows(0)("cchln_no").ToString
                objAddress.T_NCCHLN_NO = dt.Rows(0)("ncchln_no").ToString
                objAddress.T_CHLN_DATE = dt.Rows(0)("chln_date").ToString
                objAddress.T_ORD_NO = dt.Rows(0)("ord_no").ToString
                objAddress.T_ORD_DATE = dt.Rows(0)("ord_date").ToString
                objAddress.T_LOT_NO = dt.Rows(0)("lot_no").ToString
                objAddress.T_DL_CODE = Val(dt.Rows(0)("dl_code").ToString)
                objAddress.T_AC_CODE = Val(dt.Rows(0)("ac_code").ToString)
                objAddress.T_BR_CODE = Val(dt.Rows(0)("br_code").ToString)
                objAddress.T_TRNS_CODE = Val(dt.Rows(0)("trns_code").ToString)
                objAddress.T_ST_CODE = Val(dt.Rows(0)("st_code").ToString)

                objAddress.T_TY_CODE = Val(dt.Rows(0)("ty_code").ToString)
                objAddress.T_HASTE = dt.Rows(0)("haste").ToString
                objAddress.T_TO_PCS = Val(dt.Rows(0)("to_pcs").ToString)
                objAddress.T_TO_QTY = Val(dt.Rows(0)("to_qty").ToString)
                objAddress.T_TO_QTY1 = Val(dt.Rows(0)("to_qty1").ToString)
                objAddress.T_TO_KGS = Val(dt.Rows(0)("to_kgs").ToString)
                objAddress.T_SUB_TOT = Val(dt.Rows(0)("sub_tot").ToString)
                objAddress.T_NET_TOT = Val(dt.Rows(0)("net_tot").ToString)
                objAddress.T_ROUND_OFF = Val(dt.Rows(0)("round_off").ToString)
                objAddress.T_LR_NO = dt.Rows(0)("lr_no").ToString
                objAddress.T_LR_DATE = dt.Rows(0)("lr_date").ToString
                objAddress.T_WEIGHT = Val(dt.Rows(0)("weight").ToString)
                objAddress.T_FREIGHT = Val(dt.Rows(0)("freight").ToString)
                objAddress.T_DUE_DAYS = Val(dt.Rows(0)("due_days").ToString)
                objAddress.T_DUE_DATE = dt.Rows(0)("due_date").ToString
                objAddress.T_STATUS = dt.Rows(0)("status").ToString
                objAddress.T_REMARK_1 = dt.Rows(0)("remark_1").ToString
                objAddress.T_REMARK_2 = dt.Rows(0)("remark_2").ToString
                objAddress.T_REMARK_3 = dt.Rows(0)("remark_3").ToString
                objAddress.T_PER_1 = Val(dt.Rows(0)("per_1").ToString)
                objAddress.T_AMT_1 = Val(dt.Rows(0)("amt_1").ToString)
                objAddress.T_PER_2 = Val(dt.Rows(0)("per_2").ToString)
                objAddress.T_AMT_2 = Val(dt.Rows(0)("amt_2").ToString)
                objAddress.T_PER_3 = Val(dt.Rows(0)("per_3").ToString)
                objAddress.T_AMT_3 = Val(dt.Rows(0)("amt_3").ToString)
                objAddress.T_PER_4 = Val(dt.Rows(0)("per_4").ToString)
                objAddress.T_AMT_4 = Val(dt.Rows(0)("amt_4").ToString)
                objAddress.T_PER_5 = Val(dt.Rows(0)("per_5").ToString)
                objAddress.T_AMT_5 = Val(dt.Rows(0)("amt_5").ToString)
                objAddress.T_PER_6 = Val(dt.Rows(0)("per_6").ToString)
                objAddress.T_AMT_6 = Val(dt.Rows(0)("amt_6").ToString)
                objAddress.T_AL_HEAD1 = dt.Rows(0)("al_head1").ToString
                objAddress.T_AL_HEAD2 = dt.Rows(0)("al_head2").ToString
                objAddress.T_AL_HEAD3_RD = dt.Rows(0)("al_head3_RD").ToString
                objAddress.T_SGC = dt.Rows(0)("sgc").ToString
                objAddress.T_SEND_ENTNO = Val(dt.Rows(0)("send_entno").ToString)
                objAddress.T_T_ADD = Val(dt.Rows(0)("t_add").ToString)
                objAddress.T_T_LESS = Val(dt.Rows(0)("t_less").ToString)
                objAddress.T_PM_1 = dt.Rows(0)("pm_1").ToString
                objAddress.T_PM_2 = dt.Rows(0)("pm_2").ToString
                objAddress.T_PM_3 = dt.Rows(0)("pm_3").ToString
                objAddress.T_PM_4 = dt.Rows(0)("pm_4").ToString
                objAddress.T_PM_5 = dt.Rows(0)("pm_5").ToString
                objAddress.T_PM_6 = dt.Rows(0)("pm_6").ToString
                objAddress.T_BOOK_NO = Val(dt.Rows(0)("book_no").ToString)
                objAddress.T_PM_7 = dt.Rows(0)("pm_7").ToString
                objAddress.T_PER_7 = Val(dt.Rows(0)("per_7").ToString)
                objAddress.T_AMT_7 = Val(dt.Rows(0)("amt_7").ToString)

                objAddress.T_PRINT_COPY = Val(dt.Rows(0)("print_copy").ToString)
                objAddress.T_OPEN_CLOSE = dt.Rows(0)("open_close").ToString
                ' DOLLAR_RATE is kept as text rather than passed through Val. SaveData_ROLL writes
                ' it back unchanged, and the header column converts it on assignment.
                objAddress.T_DOLLAR_RATE = dt.Rows(0)("dollar_rate").ToString

                ' Both pairs of audit fields are loaded here. Only one pair is written back by
                ' SaveData_ROLL, and which pair depends on P_BtnClick.
                objAddress.T_CREATED_BY = dt.Rows(0)("created_by").ToString
                objAddress.T_CREATED_TIME = dt.Rows(0)("created_time").ToString
                objAddress.T_MODIFY_BY = dt.Rows(0)("modify_by").ToString
                objAddress.T_MODIFY_TIME = dt.Rows(0)("modify_time").ToString

                objAddress.T_EWAY_NO = dt.Rows(0)("EWAY_NO").ToString
                objAddress.T_EWAY_DATE = dt.Rows(0)("EWAY_DATE").ToString
                objAddress.T_EWAY_DATE_UPTO = dt.Rows(0)("EWAY_DATE_UPTO").ToString
                objAddress.T_BALE_NO_INT = dt.Rows(0)("BALE_NO_INT").ToString
                objAddress.T_SL_STATE_CODE = dt.Rows(0)("SL_STATE_CODE").ToString
                ' The joined name fields drive later saves. T_BOOK_NAME decides whether ledger
                ' rows are posted, T_DL_NAME selects the cash-dealer routing, and T_AC_NAME forms
                ' the remark on every tax ledger row.
                objAddress.T_BOOK_NAME = dt.Rows(0)("book").ToString
                objAddress.T_AC_NAME = dt.Rows(0)("p_name").ToString
                objAddress.T_DL_NAME = dt.Rows(0)("d_name").ToString
                objAddress.T_BR_NAME = dt.Rows(0)("b_name").ToString
                objAddress.T_ST_NAME = dt.Rows(0)("st_name").ToString
                objAddress.T_TRNS_NAME = dt.Rows(0)("trns_name").ToString
                objAddress.T_TYPE_NAME = dt.Rows(0)("type").ToString

                objAddress.T_SGST_PER = Val(dt.Rows(0)("SGST_PER").ToString)
                objAddress.T_CGST_PER = Val(dt.Rows(0)("CGST_PER").ToString)
                objAddress.T_IGST_PER = Val(dt.Rows(0)("IGST_PER").ToString)
                objAddress.T_CESS_PER = Val(dt.Rows(0)("CESS_PER").ToString)
                objAddress.T_SGST_AMT = Val(dt.Rows(0)("SGST_AMT").ToString)
                objAddress.T_CGST_AMT = Val(dt.Rows(0)("CGST_AMT").ToString)
                objAddress.T_IGST_AMT = Val(dt.Rows(0)("IGST_AMT").ToString)
                objAddress.T_CESS_AMT = Val(dt.Rows(0)("CESS_AMT").ToString)

                objAddress.T_RD_AMT1 = Val(dt.Rows(0)("RD_AMT1").ToString)
                objAddress.T_ADD_AMT1 = Val(dt.Rows(0)("ADD_AMT1").ToString)
                objAddress.T_ADD_AMT1_HEAD = dt.Rows(0)("ADD_AMT1_HEAD").ToString
                objAddress.T_ADD_AMT3_HEAD = dt.Rows(0)("ADD_AMT3_HEAD").ToString

                ' These two columns are read as T_TDS_PER and T_TDS_AMT, with the prefix. The
                ' query must return those exact column names.
                objAddress.T_TDS_PER = Val(dt.Rows(0)("T_TDS_PER").ToString)
                objAddress.T_TDS_AMT = Val(dt.Rows(0)("T_TDS_AMT").ToString)
                objAddress.T_SLAB_CODE = Val(dt.Rows(0)("SLAB_CODE").ToString)
                objAddress.T_TOT_GST_PER = Val(dt.Rows(0)("TOT_GST_PER").ToString)
                objAddress.T_TAXABLE_AMT = Val(dt.Rows(0)("TAXABLE_AMT").ToString)
                objAddress.T_TCS_PER = Val(dt.Rows(0)("TCS_PER").ToString)
                objAddress.T_TCS_AMT = Val(dt.Rows(0)("TCS_AMT").ToString)
                objAddress.T_BRKCOMMI_PER = Val(dt.Rows(0)("BRKCOMMI_PER").ToString)
                objAddress.T_BRK_NCBILL_NO = dt.Rows(0)("BRK_NCBILL_NO").ToString
                objAddress.T_IRN = dt.Rows(0)("IRN").ToString
                objAddress.T_ACK_NO = dt.Rows(0)("ACK_NO").ToString
                objAddress.T_ACK_DATE = dt.Rows(0)("ACK_DATE").ToString
            End With
        Else
            ' Callers must test for Nothing before using the result, because no empty placeholder
            ' object is returned.
            objAddress = Nothing
        End If
        Return objAddress
    End Function

    ''' <summary>
    ''' Builds the header, item, quantity, outward and ledger tables for one invoice, then hands
    ''' them to SaveFinal_ROLL. Nothing is written to the database before that call. P_BtnClick = 2
    ''' is the modify path, and DirectSave "EXCEL" takes lines from an imported grid layout. Returns
    ''' 1 on success and -1 when the entry to modify no longer exists. It returns 0 on any failure,
    ''' because False converts to 0 for an Integer result.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Sales, ByVal P_Dgv As Js_DataGridView.Js1_DataGridView,
                                  ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_sl_detail_tbl As String,
                                  ByVal P_Tmp_Outward_Dt As String, ByVal P_ChallanInvoice As String,
                                  ByVal T_TmpXTable As DataTable, Optional ByVal DirectSave As String = "",
                                  Optional ByVal T_Co_Type As String = "") As Integer
        Dim dt_Main As DataTable = Nothing, EntNo As Integer, Tr_Code As Integer, Nc_Bill_No As String, Bill_Date As String, I As Integer
        Dim Sgc As String, Query As String, dRow_Main As DataRow
        ' This local hides the class field of the same name. All reads and schema calls in this
        ' method go through this new instance.
        Dim Obj_DataAccess As New DataAccess


        'Save Table 1----main table
        Try
            ' A non-zero entry number loads the stored row so the adapter updates it. Otherwise a
            ' new schema row is filled and is added only after ENT_NO is assigned below.
            If objAddress.T_ENT_NO <> 0 Then
                ' The key value is passed as a string. A missing row ends the method with -1
                ' before anything is built.
                dt_Main = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                If dt_Main Is Nothing OrElse dt_Main.Rows.Count = 0 Then Return -1
                dRow_Main = dt_Main.Rows(0)
            Else
                ' GetSchema returns an empty table that has the header's columns, so NewRow gets
                ' the right column types.
                dt_Main = Obj_DataAccess.GetSchema(TABLE_NAME)
                dRow_Main = dt_Main.NewRow
            End If

            ' These four values are captured once and copied into every item row, so each line
            ' repeats the header's bill number, date and sgc.
            Tr_Code = objAddress.T_TR_CODE
            Nc_Bill_No = objAddress.T_NCBILL_NO
            Bill_Date = objAddress.T_BILL_DATE
            Sgc = objAddress.T_SGC

            With dRow_Main
                ' Company path and code come from values outside this class. They are stamped on
                ' the header and on every child row built below.
                .Item("CO_PATH") = ccc_co_path
                .Item("CO_CODE") = ccc_co_code
                ' For a new entry this writes 0 for now. The real number replaces it once GetMaxID
                ' has been called further down.
                .Item("ENT_NO") = objAddress.T_ENT_NO
                .Item("TR_CODE") = objAddress.T_TR_CODE
                .Item("BOOK_NO") = objAddress.T_BOOK_NO
                .Item("SRAL_NO") = objAddress.T_SRAL_NO
                .Item("BILL_NO") = objAddress.T_BILL_NO
                .Item("CBILL_NO") = objAddress.T_CBILL_NO
                .Item("NCBILL_NO") = objAddress.T_NCBILL_NO
                .Item("BILL_DATE") = objAddress.T_BILL_DATE
                .Item("CHLN_NO") = objAddress.T_CHLN_NO
                .Item("CCHLN_NO") = objAddress.T_CCHLN_NO
                .Item("NCCHLN_NO") = objAddress.T_NCCHLN_NO
                .Item("CHLN_DATE") = objAddress.T_CHLN_DATE
                .Item("ORD_NO") = objAddress.T_ORD_NO
                .Item("ORD_DATE") = objAddress.T_ORD_DATE
                .Item("LOT_NO") = objAddress.T_LOT_NO
                .Item("DL_CODE") = objAddress.T_DL_CODE
                .Item("AC_CODE") = objAddress.T_AC_CODE
                .Item("BR_CODE") = objAddress.T_BR_CODE
                .Item("TRNS_CODE") = objAddress.T_TRNS_CODE
                .Item("ST_CODE") = objAddress.T_ST_CODE
                .Item("TY_CODE") = objAddress.T_TY_CODE
                .Item("HASTE") = objAddress.T_HASTE
                .Item("TO_PCS") = objAddress.T_TO_PCS
                .Item("TO_QTY") = objAddress.T_TO_QTY
                .Item("TO_QTY1") = objAddress.T_TO_QTY1
                .Item("TO_KGS") = objAddress.T_TO_KGS
                .Item("SUB_TOT") = objAddress.T_SUB_TOT
                .Item("NET_TOT") = objAddress.T_NET_TOT
                .Item("ROUND_OFF") = objAddress.T_ROUND_OFF
                .Item("LR_NO") = objAddress.T_LR_NO
                .Item("LR_DATE") = objAddress.T_LR_DATE
                .Item("WEIGHT") = objAddress.T_WEIGHT
                .Item("FREIGHT") = objAddress.T_FREIGHT
                .Item("DUE_DAYS") = objAddress.T_DUE_DAYS
                .Item("DUE_DATE") = objAddress.T_DUE_DATE
                .Item("STATUS") = objAddress.T_STATUS
                .Item("REMARK_1") = objAddress.T_REMARK_1
                .Item("REMARK_2") = objAddress.T_REMARK_2
                .Item("REMARK_3") = objAddress.T_REMARK_3
                .Item("PER_1") = objAddress.T_PER_1
                .Item("AMT_1") = objAddress.T_AMT_1
                .Item("PER_2") = objAddress.T_PER_2
                .Item("AMT_2") = objAddress.T_AMT_2
                .Item("PER_3") = objAddress.T_PER_3
                .Item("AMT_3") = objAddress.T_AMT_3
                .Item("PER_4") = objAddress.T_PER_4
                .Item("AMT_4") = objAddress.T_AMT_4
                .Item("PER_5") = objAddress.T_PER_5
                .Item("AMT_5") = objAddress.T_AMT_5
                .Item("PER_6") = objAddress.T_PER_6
                .Item("AMT_6") = objAddress.T_AMT_6
                .Item("AL_HEAD1") = objAddress.T_AL_HEAD1
                .Item("AL_HEAD2") = objAddress.T_AL_HEAD2
                .Item("AL_HEAD3_RD") = objAddress.T_AL_HEAD3_RD
                .Item("SGC") = objAddress.T_SGC
                .Item("SEND_ENTNO") = objAddress.T_SEND_ENTNO
                .Item("T_ADD") = objAddress.T_T_ADD
                .Item("T_LESS") = objAddress.T_T_LESS
                .Item("PM_1") = objAddress.T_PM_1
                .Item("PM_2") = objAddress.T_PM_2
                .Item("PM_3") = objAddress.T_PM_3
                .Item("PM_4") = objAddress.T_PM_4
                .Item("PM_5") = objAddress.T_PM_5
                .Item("PM_6") = objAddress.T_PM_6
                .Item("PM_7") = objAddress.T_PM_7
                .Item("PER_7") = objAddress.T_PER_7
                .Item("AMT_7") = objAddress.T_AMT_7
                ' Assigning a value to a typed column converts it on the spot. A value that cannot
                ' be converted throws, and the Catch below shows the message and stops the save.
                .Item("PRINT_COPY") = objAddress.T_PRINT_COPY
                ' Names are matched exactly and case-sensitively. Only these two dealer names
                ' force "C" here and route the party debit to the dealer code.
                If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                    ' "C" is forced even when the caller passed a different OPEN_CLOSE. The same
                    ' two-name test also picks the debit account for ledger row 0.
                    .Item("OPEN_CLOSE") = "C"
                Else
                    .Item("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
                End If
                .Item("DOLLAR_RATE") = objAddress.T_DOLLAR_RATE

                .Item("SGST_PER") = objAddress.T_SGST_PER
                .Item("CGST_PER") = objAddress.T_CGST_PER
                .Item("IGST_PER") = objAddress.T_IGST_PER
                .Item("CESS_PER") = objAddress.T_CESS_PER
                .Item("SGST_AMT") = objAddress.T_SGST_AMT
                .Item("CGST_AMT") = objAddress.T_CGST_AMT
                .Item("IGST_AMT") = objAddress.T_IGST_AMT
                .Item("CESS_AMT") = objAddress.T_CESS_AMT
                ' GetDataObj does not read TXA_GST_AMT back. The value stored here is whatever the
                ' caller set on the object before the save.
                .Item("TXA_GST_AMT") = objAddress.T_TXA_GST_AMT

                .Item("RD_AMT1") = objAddress.T_RD_AMT1
                .Item("ADD_AMT1") = objAddress.T_ADD_AMT1
                .Item("ADD_AMT1_HEAD") = objAddress.T_ADD_AMT1_HEAD
                .Item("ADD_AMT3_HEAD") = objAddress.T_ADD_AMT3_HEAD

                .Item("EWAY_NO") = objAddress.T_EWAY_NO
                .Item("EWAY_DATE") = objAddress.T_EWAY_DATE
                .Item("EWAY_DATE_UPTO") = objAddress.T_EWAY_DATE_UPTO
                .Item("BALE_NO_INT") = objAddress.T_BALE_NO_INT
                .Item("SL_STATE_CODE") = objAddress.T_SL_STATE_CODE
                .Item("T_TDS_PER") = objAddress.T_TDS_PER
                .Item("T_TDS_AMT") = objAddress.T_TDS_AMT
                .Item("SLAB_CODE") = objAddress.T_SLAB_CODE
                .Item("TOT_GST_PER") = objAddress.T_TOT_GST_PER
                .Item("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
                .Item("TCS_PER") = objAddress.T_TCS_PER
                .Item("TCS_AMT") = objAddress.T_TCS_AMT
                .Item("BRKCOMMI_PER") = objAddress.T_BRKCOMMI_PER
                .Item("IRN") = objAddress.T_IRN
                .Item("ACK_NO") = objAddress.T_ACK_NO
                .Item("ACK_DATE") = objAddress.T_ACK_DATE

                ' On modify the loaded CREATED_BY and CREATED_TIME are kept. A new row leaves
                ' MODIFY_BY and MODIFY_TIME unset.
                If P_BtnClick = 2 Then
                    ' On modify the row was loaded from the database, so the created fields it
                    ' already holds are sent back unchanged in the update.
                    .Item("MODIFY_BY") = objAddress.T_MODIFY_BY
                    .Item("MODIFY_TIME") = objAddress.T_MODIFY_TIME
                Else
                    .Item("CREATED_BY") = objAddress.T_CREATED_BY
                    .Item("CREATED_TIME") = objAddress.T_CREATED_TIME
                End If
            End With
            ' P_BookName is read by SaveFinal_ROLL to decide whether ledger rows are posted.
            P_BookName = objAddress.T_BOOK_NAME
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                ' The new number is the current maximum plus one. objAddress.T_ENT_NO keeps the
                ' maximum, not the saved number. Example: maximum 120 saves the row as 121, EntNo
                ' is 121, and T_ENT_NO stays 120.
                dRow_Main("ENT_NO") = objAddress.T_ENT_NO + 1
                EntNo = objAddress.T_ENT_NO + 1
                ' The row is added only after ENT_NO is final, so it enters the table in the Added
                ' state and SaveFinal_ROLL inserts it.
                dt_Main.Rows.Add(dRow_Main)
            Else
                ' On modify the existing number is reused. Child rows and ledger rows are then
                ' deleted by this number and inserted again.
                EntNo = objAddress.T_ENT_NO
            End If
        Catch ex As Exception
            ' Any failure while building the header stops the save before any child row is built
            ' and before any database write.
            MsgBox(ex.Message)
            Return False
        End Try


        'Save Table 2----Add View Items of Voucher ITEM--------------------->
        Dim dt_Dtl As DataTable = Nothing
        Dim dRow_Dtl As DataRow
        Dim Obj_Detail As New Obj_T_Sl_Item

        Try

            ' The last grid row is skipped. With one grid row or none, dt_Dtl stays Nothing
            ' because the schema is fetched only when I = 0.
            For I = 0 To P_Dgv.Rows.Count - 2
                If I = 0 Then
                    dt_Dtl = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                End If
                ' Each grid row becomes one new item row. Every new row is in the Added state, so
                ' the later adapter update inserts it.
                dRow_Dtl = dt_Dtl.NewRow


                dRow_Dtl.Item("CO_PATH") = ccc_co_path
                dRow_Dtl.Item("CO_CODE") = ccc_co_code
                dRow_Dtl.Item("ENT_NO") = EntNo
                ' SR_NO follows the grid position. Example: grid rows 0, 1 and 2 become SR_NO 1, 2
                ' and 3.
                dRow_Dtl.Item("SR_NO") = I + 1
                dRow_Dtl.Item("TR_TYPE") = TABLE_TRTYPE
                dRow_Dtl.Item("TR_CODE") = objAddress.T_TR_CODE

                ' Every line repeats the header's bill number, bill date and sgc, as captured
                ' before the header was filled.
                dRow_Dtl.Item("NCBILL_NO") = Nc_Bill_No.ToString
                dRow_Dtl.Item("BILL_DATE") = Bill_Date.ToString
                dRow_Dtl.Item("SGC") = Sgc.ToString

                ' The imported layout has no remark, fold, VAT, purchase, round-off or cess
                ' columns, so those are written as 0 or "". STOCK_CP is fixed at "P".
                If DirectSave = "EXCEL" Then
                    ' In the imported layout the grid cells are read by column name. Val turns a
                    ' blank or non-numeric cell into 0.
                    dRow_Dtl.Item("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", I).Value)

                    dRow_Dtl.Item("IT_DISC1") = ""
                    dRow_Dtl.Item("IT_DISC2") = ""
                    dRow_Dtl.Item("IT_DISC3") = ""
                    dRow_Dtl.Item("IT_DISC4") = ""
                    dRow_Dtl.Item("IT_DISC5") = ""
                    dRow_Dtl.Item("IT_DISC6") = ""
                    dRow_Dtl.Item("IT_FLD") = 0
                    dRow_Dtl.Item("IT_CUT") = 0
                    dRow_Dtl.Item("IT_CHADTI") = 0

                    dRow_Dtl.Item("IT_PCS") = Val(P_Dgv.Item("col_pcs", I).Value)
                    dRow_Dtl.Item("IT_QTY") = Val(P_Dgv.Item("col_qty", I).Value)
                    ' The imported layout has one quantity column, so IT_QTY and IT_QTY1 both
                    ' receive col_qty.
                    dRow_Dtl.Item("IT_QTY1") = Val(P_Dgv.Item("col_qty", I).Value)
                    dRow_Dtl.Item("IT_KGS") = 0
                    dRow_Dtl.Item("IT_MRP") = 0
                    dRow_Dtl.Item("IT_RATE") = Val(P_Dgv.Item("col_rate", I).Value)
                    dRow_Dtl.Item("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", I).Value)
                    dRow_Dtl.Item("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", I).Value)

                    dRow_Dtl.Item("DISC_PER1") = 0
                    dRow_Dtl.Item("DISC_AMT1") = 0
                    dRow_Dtl.Item("DISC_PER2") = 0
                    dRow_Dtl.Item("DISC_AMT2") = 0
                    dRow_Dtl.Item("DISC_PER3") = 0.0
                    dRow_Dtl.Item("DISC_AMT3") = 0.0

                    dRow_Dtl.Item("VAT_PER1") = 0
                    dRow_Dtl.Item("VAT_AMT1") = 0
                    dRow_Dtl.Item("VAT_PER2") = 0
                    dRow_Dtl.Item("VAT_AMT2") = 0

                    dRow_Dtl.Item("XX_ENT_NO") = 0
                    dRow_Dtl.Item("XX_SR_NO") = 0

                    ' IT_NET_AMOUNT is the plain line amount here. The discounts are subtracted
                    ' only in IT_TAXABLE further down.
                    dRow_Dtl.Item("IT_NET_AMOUNT") = Val(P_Dgv.Item("col_amt", I).Value)
                    dRow_Dtl.Item("IT_RT_PCS") = 0
                    dRow_Dtl.Item("IT_BL_PCS") = 0
                    dRow_Dtl.Item("FOLD_PER") = 0
                    dRow_Dtl.Item("FOLD_AMT") = 0
                    dRow_Dtl.Item("STOCK_CP") = "P"
                    dRow_Dtl.Item("PU_CODE") = 0
                    dRow_Dtl.Item("PU_BILLNO") = 0
                    dRow_Dtl.Item("PU_SRALNO") = 0
                    dRow_Dtl.Item("PU_LESSPER1") = 0
                    dRow_Dtl.Item("PU_LESSAMT1") = 0
                    ' Per-line GST rates and amounts are copied from the grid as given. They are
                    ' not recalculated from the taxable amount.
                    dRow_Dtl.Item("SGST_P") = Val(P_Dgv.Item("col_sgst_p", I).Value)
                    dRow_Dtl.Item("SGST_A") = Val(P_Dgv.Item("col_sgst_a", I).Value)
                    dRow_Dtl.Item("CGST_P") = Val(P_Dgv.Item("col_cgst_p", I).Value)
                    dRow_Dtl.Item("CGST_A") = Val(P_Dgv.Item("col_cgst_a", I).Value)
                    dRow_Dtl.Item("IGST_P") = Val(P_Dgv.Item("col_igst_p", I).Value)
                    dRow_Dtl.Item("IGST_A") = Val(P_Dgv.Item("col_igst_a", I).Value)
                    dRow_Dtl.Item("TOT_GST_P") = Val(P_Dgv.Item("col_tot_gst_p", I).Value)
                    dRow_Dtl.Item("TOT_GST_A") = Val(P_Dgv.Item("col_tot_gst_a", I).Value)
                    dRow_Dtl.Item("DIS_PER1") = Val(P_Dgv.Item("col_dis_per1", I).Value)
                    dRow_Dtl.Item("DIS_AMT1") = Val(P_Dgv.Item("col_dis_amt1", I).Value)
                    dRow_Dtl.Item("DIS_PER2") = Val(P_Dgv.Item("col_dis_per2", I).Value)
                    dRow_Dtl.Item("DIS_AMT2") = Val(P_Dgv.Item("col_dis_amt2", I).Value)
                    dRow_Dtl.Item("RD_RATE1") = 0
                    dRow_Dtl.Item("RD_AMT1") = 0

                    dRow_Dtl.Item("ADD_PER1") = 0
                    dRow_Dtl.Item("ADD_AMT1") = 0
                    dRow_Dtl.Item("IT_ROUND_OFF") = 0.0
                    dRow_Dtl.Item("NET_MRP") = 0
                    ' HSN is stored as the raw cell value, without the trim and blank handling of
                    ' the manual branch.
                    dRow_Dtl.Item("HSN_CODE") = P_Dgv.Item("col_HsnCd", I).Value

                    dRow_Dtl.Item("CESS_P") = 0
                    dRow_Dtl.Item("CESS_A") = 0
                    dRow_Dtl.Item("REF_LOTNO") = ""
                    dRow_Dtl.Item("INWARD_QTY") = 0
                    dRow_Dtl.Item("SHTG_QTY") = 0
                    dRow_Dtl.Item("REF_CHLNNO") = ""
                    dRow_Dtl.Item("REF_ORDNO") = ""
                    dRow_Dtl.Item("IT_BALE") = 0

                    ' Only EMBNEW companies get these columns filled. For other company types they
                    ' stay unset in the row.
                    If T_Co_Type = "EMBNEW" Then
                        dRow_Dtl.Item("vouno") = 0
                        dRow_Dtl.Item("vousrno") = 0
                        dRow_Dtl.Item("partychno") = 0
                        dRow_Dtl.Item("InwardPcs") = Val(P_Dgv.Item("col_pcs", I).Value)
                        dRow_Dtl.Item("PlainPcs") = 0
                        dRow_Dtl.Item("SecondPcs") = 0
                        dRow_Dtl.Item("ShortPcs") = 0
                        dRow_Dtl.Item("Inwardqty") = Val(P_Dgv.Item("col_qty", I).Value)
                        dRow_Dtl.Item("Plainqty") = 0
                        dRow_Dtl.Item("Secondqty") = 0
                        dRow_Dtl.Item("Shortqty") = 0
                    End If

                    ' For imported lines, discounts reduce the line and the additional amount adds
                    ' to it. Example: amount 1,000, discounts 50 and 20, addition 10 give IT_ADLS
                    ' -60 and IT_TAXABLE 940. IT_FINAL then adds the line GST.
                    dRow_Dtl.Item("IT_ADLS") = -Val(P_Dgv.Item("col_dis_amt1", I).Value) - Val(P_Dgv.Item("col_dis_amt2", I).Value) + Val(P_Dgv.Item("col_Add_Amt1", I).Value)
                    dRow_Dtl.Item("IT_TAXABLE") = Val(P_Dgv.Item("col_amt", I).Value) - Val(P_Dgv.Item("col_dis_amt1", I).Value) - Val(P_Dgv.Item("col_dis_amt2", I).Value) + Val(P_Dgv.Item("col_Add_Amt1", I).Value)
                    ' IT_FINAL adds two values that are already in the row. TOT_GST_A was set
                    ' above from col_tot_gst_a, so the order of these assignments matters.
                    dRow_Dtl.Item("IT_FINAL") = dRow_Dtl.Item("IT_TAXABLE") + dRow_Dtl.Item("TOT_GST_A")
                    dRow_Dtl.Item("IT_GRS_PCS") = 0
                    dRow_Dtl.Item("IT_GRS_KGS") = 0
                    dRow_Dtl.Item("IT_LESS_KGS") = 0
                Else

                    ' In the manual entry layout, every grid column is read by name. The grid must
                    ' contain all of these columns, or reading a missing one throws.
                    dRow_Dtl.Item("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", I).Value)
                    ' The remark cells are stored as raw cell values, without Val or a blank
                    ' check.
                    dRow_Dtl.Item("IT_DISC1") = P_Dgv.Item("col_rem1", I).Value
                    dRow_Dtl.Item("IT_DISC2") = P_Dgv.Item("col_rem2", I).Value
                    dRow_Dtl.Item("IT_DISC3") = P_Dgv.Item("col_rem3", I).Value
                    dRow_Dtl.Item("IT_DISC4") = P_Dgv.Item("col_rem4", I).Value
                    dRow_Dtl.Item("IT_DISC5") = P_Dgv.Item("col_rem5", I).Value
                    dRow_Dtl.Item("IT_DISC6") = P_Dgv.Item("col_rem6", I).Value
                    dRow_Dtl.Item("IT_FLD") = Val(P_Dgv.Item("col_fold", I).Value)
                    dRow_Dtl.Item("IT_CUT") = Val(P_Dgv.Item("col_cut", I).Value)
                    dRow_Dtl.Item("IT_CHADTI") = Val(P_Dgv.Item("col_chadti", I).Value)
                    dRow_Dtl.Item("IT_PCS") = Val(P_Dgv.Item("col_pcs", I).Value)
                    dRow_Dtl.Item("IT_QTY") = Val(P_Dgv.Item("col_qty", I).Value)
                    dRow_Dtl.Item("IT_QTY1") = Val(P_Dgv.Item("col_qty1", I).Value)
                    dRow_Dtl.Item("IT_KGS") = Val(P_Dgv.Item("col_kgs", I).Value)
                    dRow_Dtl.Item("IT_MRP") = Val(P_Dgv.Item("col_mrp", I).Value)
                    dRow_Dtl.Item("IT_RATE") = Val(P_Dgv.Item("col_rate", I).Value)
                    dRow_Dtl.Item("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", I).Value)
                    dRow_Dtl.Item("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", I).Value)
                    ' DISC_* values come from the adls columns, and DIS_* values come from the dis
                    ' columns further down. Only adls_a1 is subtracted in IT_ADLS, and adls_a2 is
                    ' stored but not subtracted.
                    dRow_Dtl.Item("DISC_PER1") = Val(P_Dgv.Item("col_adls_p1", I).Value)
                    dRow_Dtl.Item("DISC_AMT1") = Val(P_Dgv.Item("col_adls_a1", I).Value)
                    dRow_Dtl.Item("DISC_PER2") = Val(P_Dgv.Item("col_adls_p2", I).Value)
                    dRow_Dtl.Item("DISC_AMT2") = Val(P_Dgv.Item("col_adls_a2", I).Value)
                    dRow_Dtl.Item("DISC_PER3") = 0.0
                    dRow_Dtl.Item("DISC_AMT3") = 0.0

                    dRow_Dtl.Item("VAT_PER1") = Val(P_Dgv.Item("col_vat_p1", I).Value)
                    dRow_Dtl.Item("VAT_AMT1") = Val(P_Dgv.Item("col_vat_a1", I).Value)
                    dRow_Dtl.Item("VAT_PER2") = Val(P_Dgv.Item("col_vat_p2", I).Value)
                    dRow_Dtl.Item("VAT_AMT2") = Val(P_Dgv.Item("col_vat_a2", I).Value)

                    ' XX_ENT_NO and XX_SR_NO identify a challan line. After the insert,
                    ' SaveFinal_ROLL uses them to mark that line in I_SL_CH_IT.
                    dRow_Dtl.Item("XX_ENT_NO") = Val(P_Dgv.Item("col_xx_ent_no", I).Value)
                    dRow_Dtl.Item("XX_SR_NO") = Val(P_Dgv.Item("col_xx_sr_no", I).Value)

                    ' IT_NET_AMOUNT is taken from the grid here, not derived from IT_TAXABLE or
                    ' IT_FINAL.
                    dRow_Dtl.Item("IT_NET_AMOUNT") = Val(P_Dgv.Item("col_net_amt", I).Value)
                    dRow_Dtl.Item("IT_RT_PCS") = Val(P_Dgv.Item("col_rt_pcs", I).Value)
                    dRow_Dtl.Item("IT_BL_PCS") = Val(P_Dgv.Item("col_bl_pcs", I).Value)
                    dRow_Dtl.Item("FOLD_PER") = Val(P_Dgv.Item("col_fold_per", I).Value)
                    dRow_Dtl.Item("FOLD_AMT") = Val(P_Dgv.Item("col_fold_amt", I).Value)
                    ' STOCK_CP is the grid's own value in this branch, while imported lines always
                    ' carry "P".
                    dRow_Dtl.Item("STOCK_CP") = P_Dgv.Item("col_stock_cp", I).Value

                    dRow_Dtl.Item("PU_CODE") = Val(P_Dgv.Item("col_pu_code", I).Value)
                    ' The purchase bill and serial numbers are raw cell values. The purchase code
                    ' and its less-percent and less-amount go through Val.
                    dRow_Dtl.Item("PU_BILLNO") = P_Dgv.Item("col_pu_billno", I).Value
                    dRow_Dtl.Item("PU_SRALNO") = P_Dgv.Item("col_pu_sralno", I).Value
                    dRow_Dtl.Item("PU_LESSPER1") = Val(P_Dgv.Item("col_pu_lessper1", I).Value)
                    dRow_Dtl.Item("PU_LESSAMT1") = Val(P_Dgv.Item("col_pu_lessamt1", I).Value)
                    dRow_Dtl.Item("SGST_P") = Val(P_Dgv.Item("col_sgst_p", I).Value)
                    dRow_Dtl.Item("SGST_A") = Val(P_Dgv.Item("col_sgst_a", I).Value)
                    dRow_Dtl.Item("CGST_P") = Val(P_Dgv.Item("col_cgst_p", I).Value)
                    dRow_Dtl.Item("CGST_A") = Val(P_Dgv.Item("col_cgst_a", I).Value)
                    dRow_Dtl.Item("IGST_P") = Val(P_Dgv.Item("col_igst_p", I).Value)
                    dRow_Dtl.Item("IGST_A") = Val(P_Dgv.Item("col_igst_a", I).Value)
                    dRow_Dtl.Item("TOT_GST_P") = Val(P_Dgv.Item("col_tot_gst_p", I).Value)
                    dRow_Dtl.Item("TOT_GST_A") = Val(P_Dgv.Item("col_tot_gst_a", I).Value)
                    dRow_Dtl.Item("DIS_PER1") = Val(P_Dgv.Item("col_dis_per1", I).Value)
                    dRow_Dtl.Item("DIS_AMT1") = Val(P_Dgv.Item("col_dis_amt1", I).Value)
                    dRow_Dtl.Item("DIS_PER2") = Val(P_Dgv.Item("col_dis_per2", I).Value)
                    dRow_Dtl.Item("DIS_AMT2") = Val(P_Dgv.Item("col_dis_amt2", I).Value)
                    dRow_Dtl.Item("RD_RATE1") = Val(P_Dgv.Item("col_rd_rate1", I).Value)
                    dRow_Dtl.Item("RD_AMT1") = Val(P_Dgv.Item("col_rd_amt1", I).Value)

                    dRow_Dtl.Item("ADD_PER1") = Val(P_Dgv.Item("col_add_per1", I).Value)
                    dRow_Dtl.Item("ADD_AMT1") = Val(P_Dgv.Item("col_add_amt1", I).Value)
                    dRow_Dtl.Item("IT_ROUND_OFF") = 0.0
                    dRow_Dtl.Item("NET_MRP") = Val(P_Dgv.Item("col_net_mrp", I).Value)

                    dRow_Dtl.Item("REF_CHLNNO") = P_Dgv.Item("col_ref_chlnno", I).Value

                    ' A blank lot reference stores "" and forces SHTG_QTY to 0, while the inward
                    ' quantity is still kept.
                    If P_Dgv.Item("col_ref_lotno", I).Value = Nothing Then
                        dRow_Dtl.Item("REF_LOTNO") = ""
                        dRow_Dtl.Item("INWARD_QTY") = Val(P_Dgv.Item("col_inward_qty", I).Value)
                        dRow_Dtl.Item("SHTG_QTY") = 0
                    Else
                        dRow_Dtl.Item("REF_LOTNO") = P_Dgv.Item("col_ref_lotno", I).Value
                        dRow_Dtl.Item("INWARD_QTY") = Val(P_Dgv.Item("col_inward_qty", I).Value)
                        dRow_Dtl.Item("SHTG_QTY") = Val(P_Dgv.Item("col_shtg_qty", I).Value)
                    End If

                    dRow_Dtl.Item("REF_ORDNO") = P_Dgv.Item("col_ref_ordno", I).Value

                    ' A blank order reference is stored as "" instead of null.
                    If P_Dgv.Item("col_ref_Ordno", I).Value = Nothing Then
                        dRow_Dtl.Item("REF_ORDNO") = ""
                    Else
                        dRow_Dtl.Item("REF_ORDNO") = P_Dgv.Item("col_ref_Ordno", I).Value
                    End If
                    ' The bale count goes through Val, so a blank cell stores 0.
                    dRow_Dtl.Item("IT_BALE") = Val(P_Dgv.Item("col_it_bale", I).Value)

                    ' HSN code is trimmed and stored as "" when blank.
                    If P_Dgv.Item("col_hsnCd", I).Value = Nothing Then
                        dRow_Dtl.Item("HSN_CODE") = ""
                    Else
                        dRow_Dtl.Item("HSN_CODE") = P_Dgv.Item("col_hsnCd", I).Value.ToString.Trim
                    End If

                    ' Cess per line is stored here. Only the header's T_CESS_AMT is used for the
                    ' cess ledger pair.
                    dRow_Dtl.Item("CESS_P") = Val(P_Dgv.Item("col_cess_p", I).Value)
                    dRow_Dtl.Item("CESS_A") = Val(P_Dgv.Item("col_cess_a", I).Value)

                    Dim It_Adls As Decimal
                    ' Besides the two discounts, the round-off amount and adls_a1 are also
                    ' subtracted. Example: addition 10, round-off 5, discounts 50 and 20, adls_a1
                    ' 15 give -80. Amount 1,000 then gives IT_TAXABLE 920, and GST 46 gives
                    ' IT_FINAL 966.
                    It_Adls = Val(P_Dgv.Item("col_add_amt1", I).Value) -
                          Val(P_Dgv.Item("col_rd_amt1", I).Value) -
                          Val(P_Dgv.Item("col_dis_amt1", I).Value) -
                          Val(P_Dgv.Item("col_dis_amt2", I).Value) -
                          Val(P_Dgv.Item("col_adls_a1", I).Value)
                    dRow_Dtl.Item("IT_ADLS") = It_Adls

                    Dim It_Taxable As Decimal
                    It_Taxable = Val(P_Dgv.Item("col_amt", I).Value) + It_Adls
                    dRow_Dtl.Item("IT_TAXABLE") = It_Taxable

                    Dim It_Final As Decimal
                    It_Final = It_Taxable + Val(P_Dgv.Item("col_tot_gst_a", I).Value)

                    dRow_Dtl.Item("IT_FINAL") = It_Final
                    ' Gross pieces, gross kgs and less kgs are filled only in this branch.
                    ' Imported lines store 0 for all three.
                    dRow_Dtl.Item("IT_GRS_PCS") = Val(P_Dgv.Item("col_GRS_PCS", I).Value)
                    dRow_Dtl.Item("IT_GRS_KGS") = Val(P_Dgv.Item("col_GRS_KGS", I).Value)
                    dRow_Dtl.Item("IT_LESS_KGS") = Val(P_Dgv.Item("col_LESS_KGS", I).Value)

                End If


                ' The row is added inside the loop, so an exception in any later grid row aborts
                ' the whole save before any write.
                dt_Dtl.Rows.Add(dRow_Dtl)

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

        'Save Table 3----Add View Items of Voucher ITEM--------------------->
        Dim dRow_Dtl_Qty As DataRow
        Dim dt_Dtl_Qty As DataTable
        ' When T_TmpXTable is Nothing, dt_Dtl_Qty is never assigned and no quantity rows are
        ' saved.
        If Not T_TmpXTable Is Nothing Then
            ' With an empty T_TmpXTable, quantity rows come from the caller-named source in
            ' P_sl_detail_tbl, except on EXCEL imports. Otherwise they come from T_TmpXTable, with
            ' ITEM_CODE, IT_CUT and WEIGHT fixed at 0.
            If T_TmpXTable.Rows.Count = 0 Then
                Dim Obj_Detail_Qty As New Obj_T_Sl_Dt
                ' An EXCEL save with an empty temporary table builds no quantity rows, and
                ' dt_Dtl_Qty stays Nothing.
                If DirectSave = "EXCEL" Then
                Else
                    dt_Dtl_Qty = Nothing
                    Try
                        Dim dt_Qty As New DataTable
                        ' The caller-given source name is padded with a space on each side and
                        ' passed straight to GetAllRecords.
                        dt_Qty = Obj_DataAccess.GetAllRecords(" " & P_sl_detail_tbl & " ")
                        For I = 0 To dt_Qty.Rows.Count - 1
                            If I = 0 Then
                                ' The schema is fetched only when the source has rows, so an empty
                                ' source leaves dt_Dtl_Qty as Nothing and SaveFinal_ROLL skips the
                                ' insert.
                                dt_Dtl_Qty = Obj_DataAccess.GetSchema(TABLE_NAME_DTL_QTY)
                            End If
                            dRow_Dtl_Qty = dt_Dtl_Qty.NewRow
                            dRow_Dtl_Qty.Item("CO_PATH") = ccc_co_path
                            dRow_Dtl_Qty.Item("CO_CODE") = ccc_co_code
                            ' Every quantity row gets this save's EntNo and header TR_CODE,
                            ' whatever values the source rows held.
                            dRow_Dtl_Qty.Item("ENT_NO") = EntNo
                            dRow_Dtl_Qty.Item("TR_CODE") = objAddress.T_TR_CODE
                            ' Text values are converted to each column's type on assignment. An
                            ' empty string in a numeric column throws, shows the message and
                            ' returns 0. WEIGHT goes through Val, so a blank weight becomes 0
                            ' instead.
                            dRow_Dtl_Qty.Item("SR_NO") = dt_Qty.Rows(I).Item("sr_no").ToString
                            dRow_Dtl_Qty.Item("NO_SR") = dt_Qty.Rows(I).Item("no_sr").ToString
                            dRow_Dtl_Qty.Item("QTY") = dt_Qty.Rows(I).Item("qty").ToString
                            dRow_Dtl_Qty.Item("REMARK_1") = dt_Qty.Rows(I).Item("remark_1").ToString
                            ' ITEM_CODE and IT_CUT come from the source in this branch. The
                            ' T_TmpXTable branch below fixes them at 0.
                            dRow_Dtl_Qty.Item("ITEM_CODE") = dt_Qty.Rows(I).Item("item_code").ToString
                            dRow_Dtl_Qty.Item("IT_CUT") = dt_Qty.Rows(I).Item("it_cut").ToString
                            dRow_Dtl_Qty.Item("IT_DT_PCS") = dt_Qty.Rows(I).Item("IT_DT_PCS").ToString
                            dRow_Dtl_Qty.Item("IT_DT_NETQTY") = dt_Qty.Rows(I).Item("IT_DT_NETQTY").ToString

                            dRow_Dtl_Qty.Item("WEIGHT") = Val(dt_Qty.Rows(I).Item("WEIGHT").ToString)
                            dRow_Dtl_Qty.Item("COLOUR_CODE") = dt_Qty.Rows(I).Item("COLOUR_CODE").ToString
                            dRow_Dtl_Qty.Item("SIZE_CODE") = dt_Qty.Rows(I).Item("SIZE_CODE").ToString

                            dt_Dtl_Qty.Rows.Add(dRow_Dtl_Qty)
                        Next
                        dt_Qty = Nothing
                        dRow_Dtl_Qty = Nothing
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        Return False
                    End Try
                End If
            Else
                Try
                    dt_Dtl_Qty = Nothing
                    ' The caller's rows are read by column name, so T_TmpXTable must contain
                    ' sr_no, no_sr, qty, remark_1, IT_DT_PCS, IT_DT_NETQTY, COLOUR_CODE and
                    ' SIZE_CODE.
                    For I = 0 To T_TmpXTable.Rows.Count - 1
                        If I = 0 Then
                            dt_Dtl_Qty = Obj_DataAccess.GetSchema(TABLE_NAME_DTL_QTY)
                        End If
                        dRow_Dtl_Qty = dt_Dtl_Qty.NewRow
                        dRow_Dtl_Qty.Item("CO_PATH") = ccc_co_path
                        dRow_Dtl_Qty.Item("CO_CODE") = ccc_co_code
                        dRow_Dtl_Qty.Item("ENT_NO") = EntNo
                        dRow_Dtl_Qty.Item("TR_CODE") = objAddress.T_TR_CODE
                        dRow_Dtl_Qty.Item("SR_NO") = T_TmpXTable.Rows(I).Item("sr_no").ToString
                        dRow_Dtl_Qty.Item("NO_SR") = T_TmpXTable.Rows(I).Item("no_sr").ToString
                        dRow_Dtl_Qty.Item("QTY") = T_TmpXTable.Rows(I).Item("qty").ToString
                        dRow_Dtl_Qty.Item("REMARK_1") = T_TmpXTable.Rows(I).Item("remark_1").ToString
                        dRow_Dtl_Qty.Item("ITEM_CODE") = 0
                        dRow_Dtl_Qty.Item("IT_CUT") = 0
                        dRow_Dtl_Qty.Item("IT_DT_PCS") = T_TmpXTable.Rows(I).Item("IT_DT_PCS").ToString
                        dRow_Dtl_Qty.Item("IT_DT_NETQTY") = T_TmpXTable.Rows(I).Item("IT_DT_NETQTY").ToString
                        dRow_Dtl_Qty.Item("WEIGHT") = 0

                        dRow_Dtl_Qty.Item("COLOUR_CODE") = T_TmpXTable.Rows(I).Item("COLOUR_CODE").ToString
                        dRow_Dtl_Qty.Item("SIZE_CODE") = T_TmpXTable.Rows(I).Item("SIZE_CODE").ToString

                        dt_Dtl_Qty.Rows.Add(dRow_Dtl_Qty)
                    Next
                    ' T_TmpXTable is passed ByVal, so this clears only the local reference and
                    ' leaves the caller's table as it was.
                    T_TmpXTable = Nothing
                    dRow_Dtl_Qty = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Return False
                End Try
            End If
        End If


        'Save Table 4----I_OUTWARD_DT--------------------->
        Dim dRow_OutWard_Dt As DataRow
        Dim Obj_OutWard_Dt As New Obj_I_OUTWARD_DT
        Dim dt_OutWard_Dt As DataTable

        ' EXCEL imports build no outward table, so dt_OutWard_Dt stays Nothing and SaveFinal_ROLL
        ' skips its insert.
        If DirectSave = "EXCEL" Then
        Else
            dt_OutWard_Dt = Nothing
            Try
                Dim dt_OutWard As New DataTable
                ' The outward source name is padded with spaces and passed to GetAllRecords, as
                ' for the quantity source.
                dt_OutWard = Obj_DataAccess.GetAllRecords(" " & P_Tmp_Outward_Dt & " ")
                For I = 0 To dt_OutWard.Rows.Count - 1
                    ' The schema is fetched only when the source has rows. An empty source leaves
                    ' the table Nothing.
                    If I = 0 Then
                        dt_OutWard_Dt = Obj_DataAccess.GetSchema("I_OUTWARD_DT")
                    End If
                    dRow_OutWard_Dt = dt_OutWard_Dt.NewRow
                    dRow_OutWard_Dt.Item("CO_PATH") = ccc_co_path
                    ' The outward rows are tied to the header only through ENT_NO. The other
                    ' values are copied from the source as text and converted by each column's
                    ' type.
                    dRow_OutWard_Dt.Item("ENT_NO") = EntNo
                    dRow_OutWard_Dt.Item("LOT_NO") = dt_OutWard.Rows(I).Item("LOT_NO").ToString
                    dRow_OutWard_Dt.Item("ITEMSR_NO") = dt_OutWard.Rows(I).Item("ITEMSR_NO").ToString
                    dRow_OutWard_Dt.Item("NO_SR") = dt_OutWard.Rows(I).Item("NO_SR").ToString
                    dRow_OutWard_Dt.Item("SEND_GQTY") = dt_OutWard.Rows(I).Item("SEND_GQTY").ToString
                    dRow_OutWard_Dt.Item("SEND_FQTY") = dt_OutWard.Rows(I).Item("SEND_FQTY").ToString
                    dRow_OutWard_Dt.Item("SEND_TPQTY") = dt_OutWard.Rows(I).Item("SEND_TPQTY").ToString
                    dRow_OutWard_Dt.Item("SHORT_QTY") = dt_OutWard.Rows(I).Item("SHORT_QTY").ToString
                    dRow_OutWard_Dt.Item("SHORT_PER") = dt_OutWard.Rows(I).Item("SHORT_PER").ToString
                    dRow_OutWard_Dt.Item("SEND_GKGS") = dt_OutWard.Rows(I).Item("SEND_GKGS").ToString
                    dt_OutWard_Dt.Rows.Add(dRow_OutWard_Dt)
                Next
                dt_OutWard = Nothing
                dRow_OutWard_Dt = Nothing
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
        End If

        Dim Cash_Party As String
        ' "P" is the default for the party ledger row. The check below replaces it with "C" only
        ' on an exact match.
        Cash_Party = "P"
        Dim SlDt As New DataTable

        ' The party row is flagged "C" only when the receipts already adjusted against this entry,
        ' less their discounts, equal the net total exactly. Example: net 5,000 with adjust 5,200
        ' and discount 200 gives "C". Any difference, even 0.01, leaves "P". A new entry has no
        ' such rows, the empty sum reads as 0, and the flag stays "P" unless the net total is 0.
        SlDt = Obj_DataAccess.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path='" & ccc_co_path & "' and sp_type = '" & TABLE_SPTYPE & "' and xx_ent = " & EntNo & " and new='N'", Nothing)
        If SlDt.Rows.Count > 0 Then
            If CDbl(objAddress.T_NET_TOT) = Val(SlDt.Rows(0)("Adjust_Amt").ToString) Then Cash_Party = "C"
        End If
        SlDt = Nothing

        Dim V_Total_Gst As Decimal = 0.0
        Dim V_Round_Off As Decimal = 0.0
        Dim Net_Bill_Amt As Decimal = 0.0
        Dim Cgst As Decimal, Sgst As Decimal, Igst As Decimal, Cess As Decimal, Tcs As Decimal, Tds As Decimal

        ' These header amounts are copied into locals. Each non-zero local adds its pair of ledger
        ' rows further down.
        Sgst = objAddress.T_SGST_AMT
        Cgst = objAddress.T_CGST_AMT
        Igst = objAddress.T_IGST_AMT
        Cess = objAddress.T_CESS_AMT
        Tcs = objAddress.T_TCS_AMT
        Tds = objAddress.T_TDS_AMT
        V_Total_Gst = Sgst + Cgst + Igst
        ' TInvDate and TRoundOffDt are defined outside this class. Assigning TInvDate here leaves
        ' the last saved bill date visible to any other code that reads it.
        TInvDate = objAddress.T_BILL_DATE
        ' Invoices dated on or after TRoundOffDt post the round-off as its own ledger row, so it
        ' is taken out of the sales credit. Earlier invoices post no round-off row, and the whole
        ' net total less TCS goes to sales. Example: net 11,810.00, round-off 0.40 and TCS 10.00
        ' give Net_Bill_Amt 11,799.60 after the cutoff and 11,800.00 before it.
        If TInvDate >= TRoundOffDt Then
            ' Val is applied to the numeric T_ROUND_OFF through its string form, so the sign is
            ' kept. Example: -0.30 stays -0.30.
            V_Round_Off = Val(objAddress.T_ROUND_OFF)
            Net_Bill_Amt = Val(objAddress.T_NET_TOT) - CDbl(V_Round_Off) - Val(objAddress.T_TCS_AMT)
        Else
            ' Before the cutoff the round-off stays inside the sales credit, and the round-off row
            ' further down is not written.
            V_Round_Off = 0
            Net_Bill_Amt = Val(objAddress.T_NET_TOT) - Val(objAddress.T_TCS_AMT)
        End If


        Dim dt_Main_Tran_Data As DataTable = Nothing
        Dim dr_Main_Tran_Data As DataRow

        ' A zero net total builds no ledger rows and leaves dt_Main_Tran_Data as Nothing.
        ' SaveFinal_ROLL skips the ledger insert on the same condition.
        If objAddress.T_NET_TOT <> 0 Then
            Try
                ' The ledger table's name comes from Js_Validation.TABLE_TRANDATA. Its schema
                ' gives the typed columns for every row built below.
                dt_Main_Tran_Data = Obj_DataAccess.GetSchema(Js_Validation.TABLE_TRANDATA)

                dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                dr_Main_Tran_Data.Item("ent_no") = EntNo
                ' Every ledger row is dated with the bill date and carries the bill number. That
                ' lets the rows of one invoice be traced back from the ledger.
                dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                ' sr_no values are fixed per posting kind (0, 1, 2-3, 13-16, 17-18, 25, 27-28,
                ' 21), not a running count. Rows from one save share ent_no and sp_type, and those
                ' two values are what the modify and delete paths use to find and remove them.
                dr_Main_Tran_Data.Item("sr_no") = 0
                dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                ' On the party row, tr_code holds the sales account, which is the other side of
                ' the posting.
                dr_Main_Tran_Data.Item("tr_code") = objAddress.T_TR_CODE
                ' For the two cash dealer names the debit goes to DL_CODE instead of the party.
                If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                    dr_Main_Tran_Data.Item("ac_code") = objAddress.T_DL_CODE
                Else
                    dr_Main_Tran_Data.Item("ac_code") = objAddress.T_AC_CODE
                End If

                ' The party is debited the full net total, including TCS and round-off.
                dr_Main_Tran_Data.Item("dr_amount") = objAddress.T_NET_TOT
                dr_Main_Tran_Data.Item("cr_amount") = 0.0
                ' The first two rows carry the invoice's own remark. Every tax, TCS, TDS and
                ' round-off row uses the generated "<party> BlNo.<bill>" remark instead.
                dr_Main_Tran_Data.Item("remark_1") = objAddress.T_REMARK_1
                dr_Main_Tran_Data.Item("remark_2") = ""
                dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                ' Only the party row carries the cash or pending flag. All other rows store "" in
                ' pend.
                dr_Main_Tran_Data.Item("pend") = Cash_Party
                dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                ' These six fields are fixed at 0 on every ledger row this method builds.
                dr_Main_Tran_Data.Item("chq_sele") = 0
                dr_Main_Tran_Data.Item("cr_amt") = 0
                dr_Main_Tran_Data.Item("db_amt") = 0
                dr_Main_Tran_Data.Item("chq_code") = 0
                dr_Main_Tran_Data.Item("cb_ent") = 0
                dr_Main_Tran_Data.Item("tik_un") = 0
                dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                dr_Main_Tran_Data.Item("ent_no") = EntNo
                dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                dr_Main_Tran_Data.Item("sr_no") = 1
                dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                    ' Row 1 mirrors row 0: its tr_code is the account debited in row 0, so the
                    ' same cash-dealer test is repeated here.
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_DL_CODE
                Else
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_AC_CODE
                End If
                ' The party debit in row 0 is matched by this credit to the sales account
                ' T_TR_CODE. In every pair below, tr_code holds the account on the other side of
                ' the row's ac_code. Example: net 11,810.00 with IGST 1,800.00, TCS 10.00 and
                ' round-off 0.40. Sales is credited 11,799.60 here and debited 1,800.00 in row 3,
                ' which nets to 9,999.60. Adding 1,800.00 + 10.00 + 0.40 brings the credits to
                ' 11,810.00, equal to the debit.
                dr_Main_Tran_Data.Item("ac_code") = objAddress.T_TR_CODE
                dr_Main_Tran_Data.Item("dr_amount") = 0.0
                dr_Main_Tran_Data.Item("cr_amount") = Net_Bill_Amt
                dr_Main_Tran_Data.Item("remark_1") = objAddress.T_REMARK_1
                dr_Main_Tran_Data.Item("remark_2") = ""
                dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                dr_Main_Tran_Data.Item("pend") = ""
                dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                dr_Main_Tran_Data.Item("chq_sele") = 0
                dr_Main_Tran_Data.Item("cr_amt") = 0
                dr_Main_Tran_Data.Item("db_amt") = 0
                dr_Main_Tran_Data.Item("chq_code") = 0
                dr_Main_Tran_Data.Item("cb_ent") = 0
                dr_Main_Tran_Data.Item("tik_un") = 0
                dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)


                ' Each tax pair credits a fixed account code and debits the sales account by the
                ' same amount, so the voucher stays balanced. Pairs whose amount is zero are not
                ' written.
                If Igst <> 0 Then
                    ' IGST posts as sr_no 2 and 3. The credit goes to the fixed account code 77,
                    ' and the matching debit hits the sales account.
                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 2
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_TR_CODE
                    ' The fixed code appears as ac_code here and as tr_code in the paired debit
                    ' row, so both rows point at each other.
                    dr_Main_Tran_Data.Item("ac_code") = 77
                    dr_Main_Tran_Data.Item("dr_amount") = 0.0
                    dr_Main_Tran_Data.Item("cr_amount") = Igst
                    ' Remark format is "<party name> BlNo.<bill no>", both trimmed. For example,
                    ' "PARTY1 BlNo.S/101".
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 3
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = 77
                    ' The debit lands on the sales account. That reduces the sales credit from row
                    ' 1 by the tax amount, and together with the tax credit the voucher stays
                    ' balanced.
                    dr_Main_Tran_Data.Item("ac_code") = objAddress.T_TR_CODE
                    dr_Main_Tran_Data.Item("dr_amount") = Igst
                    dr_Main_Tran_Data.Item("cr_amount") = 0.0
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                End If

                ' The CGST rows are written only inside this SGST block. Example: SGST 0 with CGST
                ' 90 writes no CGST rows at all.
                If Sgst <> 0 Then
                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 13
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_TR_CODE
                    ' SGST credits the fixed code 71 as sr_no 13, and the sales debit follows as
                    ' sr_no 14.
                    dr_Main_Tran_Data.Item("ac_code") = 71
                    dr_Main_Tran_Data.Item("dr_amount") = 0.0
                    dr_Main_Tran_Data.Item("cr_amount") = Sgst
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 14
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = 71
                    dr_Main_Tran_Data.Item("ac_code") = objAddress.T_TR_CODE
                    dr_Main_Tran_Data.Item("dr_amount") = Sgst
                    dr_Main_Tran_Data.Item("cr_amount") = 0.0
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)


                    ' CGST credits the fixed code 74 as sr_no 15, and the sales debit follows as
                    ' sr_no 16.
                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 15
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_TR_CODE
                    dr_Main_Tran_Data.Item("ac_code") = 74
                    dr_Main_Tran_Data.Item("dr_amount") = 0.0
                    dr_Main_Tran_Data.Item("cr_amount") = Cgst
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 16
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = 74
                    dr_Main_Tran_Data.Item("ac_code") = objAddress.T_TR_CODE
                    dr_Main_Tran_Data.Item("dr_amount") = Cgst
                    dr_Main_Tran_Data.Item("cr_amount") = 0.0
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)
                End If

                ' Cess uses the fixed code 68, with sr_no 17 for the credit and 18 for the sales
                ' debit.
                If Cess <> 0 Then
                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 17
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_TR_CODE
                    dr_Main_Tran_Data.Item("ac_code") = 68
                    dr_Main_Tran_Data.Item("dr_amount") = 0.0
                    dr_Main_Tran_Data.Item("cr_amount") = Cess
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 18
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = 68
                    dr_Main_Tran_Data.Item("ac_code") = objAddress.T_TR_CODE
                    dr_Main_Tran_Data.Item("dr_amount") = Cess
                    dr_Main_Tran_Data.Item("cr_amount") = 0.0
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)
                End If

                ' TCS has only a credit row and no matching sales debit. It balances because TCS
                ' was already subtracted from Net_Bill_Amt above.
                If Tcs <> 0 Then
                    ' TCS credits the fixed code 69 as sr_no 25. Its tr_code still names the sales
                    ' account, although no sales debit row is written for it.
                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 25
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_TR_CODE
                    dr_Main_Tran_Data.Item("ac_code") = 69
                    dr_Main_Tran_Data.Item("dr_amount") = 0.0
                    dr_Main_Tran_Data.Item("cr_amount") = Tcs
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)
                End If

                ' This pair uses T_AC_CODE even when the dealer is a cash book. Its debit and
                ' credit cancel inside the pair, so it does not affect the balance of the rows
                ' above.
                If Tds <> 0 Then
                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 27
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    ' The TDS pair debits the fixed code 67 against the party as sr_no 27, and
                    ' credits the party against 67 as sr_no 28.
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_AC_CODE
                    dr_Main_Tran_Data.Item("ac_code") = 67
                    dr_Main_Tran_Data.Item("dr_amount") = Tds
                    dr_Main_Tran_Data.Item("cr_amount") = 0.0
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 28
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = 67
                    dr_Main_Tran_Data.Item("ac_code") = objAddress.T_AC_CODE
                    dr_Main_Tran_Data.Item("dr_amount") = 0.0
                    dr_Main_Tran_Data.Item("cr_amount") = Tds
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)
                End If

                ' V_Round_Off is zero before the cutoff date, so older invoices get no row here.
                ' The credit is the signed T_ROUND_OFF, so a negative round-off posts as a
                ' negative credit.
                If V_Round_Off <> 0 Then
                    dr_Main_Tran_Data = dt_Main_Tran_Data.NewRow
                    dr_Main_Tran_Data.Item("co_path") = ccc_co_path
                    dr_Main_Tran_Data.Item("co_code") = ccc_co_code
                    dr_Main_Tran_Data.Item("ent_no") = EntNo
                    dr_Main_Tran_Data.Item("ent_date") = objAddress.T_BILL_DATE
                    dr_Main_Tran_Data.Item("tr_type") = TABLE_TRTYPE
                    dr_Main_Tran_Data.Item("sr_no") = 21
                    dr_Main_Tran_Data.Item("ncbill_no") = objAddress.T_NCBILL_NO
                    dr_Main_Tran_Data.Item("tr_code") = objAddress.T_TR_CODE
                    ' Round-off credits the fixed code 83 as sr_no 21. Example: round-off -0.30
                    ' and TCS 10.00 on net 11,810.00 give a sales credit of 11,800.30 and a
                    ' round-off credit of -0.30, so the credits still total 11,810.00.
                    dr_Main_Tran_Data.Item("ac_code") = 83
                    dr_Main_Tran_Data.Item("dr_amount") = 0.0
                    dr_Main_Tran_Data.Item("cr_amount") = objAddress.T_ROUND_OFF
                    dr_Main_Tran_Data.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    dr_Main_Tran_Data.Item("remark_2") = ""
                    dr_Main_Tran_Data.Item("sp_type") = TABLE_SPTYPE
                    dr_Main_Tran_Data.Item("cbj") = Js_Validation.TABLE_SL
                    dr_Main_Tran_Data.Item("pend") = ""
                    dr_Main_Tran_Data.Item("bill_no") = objAddress.T_BILL_NO
                    dr_Main_Tran_Data.Item("chq_sele") = 0
                    dr_Main_Tran_Data.Item("cr_amt") = 0
                    dr_Main_Tran_Data.Item("db_amt") = 0
                    dr_Main_Tran_Data.Item("chq_code") = 0
                    dr_Main_Tran_Data.Item("cb_ent") = 0
                    dr_Main_Tran_Data.Item("tik_un") = 0
                    dt_Main_Tran_Data.Rows.Add(dr_Main_Tran_Data)

                End If

            Catch ex As Exception
                ' A failure while building ledger rows also stops before any write, so no header
                ' or line is saved.
                MsgBox(ex.Message)
                Return False
            End Try
        End If

        ' HasError starts False, so a save that never reaches the Catch in SaveFinal_ROLL returns
        ' 1.
        Dim HasError As Boolean = False

        ' HasError is passed ByRef and is set only by a failed transaction.
        SaveFinal_ROLL(dt_Main, dt_Dtl, dt_Main_Tran_Data, P_Dgv, SlDt, EntNo, P_BtnClick, HasError, dt_Dtl_Qty, dt_OutWard_Dt, P_ChallanInvoice, P_BookName, objAddress.T_NET_TOT)

        If HasError = True Then
            Return 0
        Else

            ' 1 means SaveFinal_ROLL committed every table in its transaction.
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Writes every prepared table in one transaction in a fixed order. The header goes first, then
    ''' the ledger rows, item lines, quantity details and outward rows, and last the stock flags on
    ''' linked challan lines. Any exception rolls everything back, header included, and sets
    ''' p_HasError so the caller returns 0.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_Dgv,
                              ByVal P_Tmp_Data_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError,
                              ByVal P_Dt_Qty_Detail_Table, ByVal P_Dt_Outward_Table,
                              ByVal PP_ChallanInvoice, ByVal PP_BookName, ByVal PP_Net_tot)
        ' The connection string comes from a value outside this class. The writes use their own
        ' connection, separate from the DataAccess reads done while building the tables.
        Dim SAVEcon As String = All_sSQL_Strg
        Dim con As New SqlConnection(SAVEcon)
        Dim da As New SqlDataAdapter
        Dim cmdb As New SqlCommandBuilder
        Dim tran As SqlTransaction
        ' One command object runs every select and delete in this method. Its parameters and
        ' transaction carry over from statement to statement.
        Dim cmd As SqlCommand = con.CreateCommand()

        ' Open and BeginTransaction run before the Try. A failure in either is not caught here, so
        ' p_HasError is not set and the exception reaches the caller.
        con.Open()
        tran = con.BeginTransaction

        Try
            ' A command on a connection with a pending transaction must have that transaction
            ' assigned, or SqlClient refuses to run it.
            cmd.Transaction = tran
            cmd.CommandType = CommandType.Text

            'Save Current Tabel
            cmd.CommandText = "select * from " & TABLE_NAME & ""
            ' Each table gets a new adapter and builder, because a builder derives its commands
            ' from its own adapter's select text.
            da = New SqlDataAdapter(cmd)
            cmdb = New SqlCommandBuilder(da)
            ' SqlCommandBuilder creates the insert and update commands from "select *", so the
            ' table needs a primary key for a modified row to be updated. Rows in the Added state
            ' are inserted, and the header loaded for a modify is updated in place.
            da.Update(P_Dt_Main_Table)
            If (P_BtnClick = 2) Then
                ' The @ent_no parameter is added only on the modify path, and it stays on cmd for
                ' every later delete that refers to it. A delete moved outside a P_BtnClick = 2
                ' block would have no value to bind.
                cmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                ' Old ledger rows for this entry are removed on every modify, before the posting
                ' conditions below are checked. So a modify that turns the invoice into a challan,
                ' a delivery challan or a zero total leaves it with no ledger rows.
                cmd.CommandText = "delete from " & Js_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type = '" & TABLE_SPTYPE & "'"
                ' The delete runs inside tran, so a later failure restores the old ledger rows
                ' through the rollback.
                cmd.ExecuteNonQuery()
            End If
            ' Challans and the "DELIVERY CHALLAN" book post no ledger rows, even when a trandata
            ' table was built for them.
            If PP_ChallanInvoice <> "CHALLAN" Then
                If PP_BookName <> "DELIVERY CHALLAN" Then
                    If PP_Net_tot <> 0 Then
                        'Save Current Tabel
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = "select * from " & Js_Validation.TABLE_TRANDATA & ""
                        da = New SqlDataAdapter(cmd)
                        cmdb = New SqlCommandBuilder(da)
                        ' The ledger rows are all in the Added state, so Update inserts each one
                        ' under the current transaction.
                        da.Update(P_Dt_TranData_Table)
                    End If
                End If
            End If
            If (P_BtnClick = 2) Then
                ' Item lines are deleted and re-inserted, not updated, so each save renumbers
                ' SR_NO from 1 in grid order.
                cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                ' The old lines are removed before the new lines are inserted, so the new SR_NO
                ' values cannot clash with the old ones.
                cmd.ExecuteNonQuery()
            End If
            'Save Current Tabel
            cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
            da = New SqlDataAdapter(cmd)
            cmdb = New SqlCommandBuilder(da)
            ' The item table built by SaveData_ROLL is inserted as a whole. Update then accepts
            ' the changes, but the rows stay in the table for the stock-flag loop below.
            da.Update(P_Dt_Detail_Table)

            If (P_BtnClick = 2) Then
                ' Quantity and outward rows are deleted on modify even when no replacement table
                ' was built. An empty source therefore clears them.
                cmd.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & ccc_co_query & " and ent_no=@ent_no"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "delete from I_OUTWARD_DT where " & ccc_co_query & " and ent_no=@ent_no"
                cmd.ExecuteNonQuery()
            End If

            'Save Current Tabel
            If Not P_Dt_Qty_Detail_Table Is Nothing Then
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "select * from " & TABLE_NAME_DTL_QTY & ""
                da = New SqlDataAdapter(cmd)
                cmdb = New SqlCommandBuilder(da)
                ' The quantity rows are inserted only when SaveData_ROLL built a table for them.
                da.Update(P_Dt_Qty_Detail_Table)
            End If

            If Not P_Dt_Outward_Table Is Nothing Then
                'Save Current Tabel
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "SELECT * FROM I_OUTWARD_DT"
                da = New SqlDataAdapter(cmd)
                cmdb = New SqlCommandBuilder(da)
                da.Update(P_Dt_Outward_Table)
            End If

            Dim I As Integer
            ' The loop reads the same rows that were just inserted. Their xx_ent_no and xx_sr_no
            ' values pick the challan lines to mark.
            For I = 0 To P_Dt_Detail_Table.Rows.Count - 1

                ' A non-zero xx_ent_no links the line to a challan line in I_SL_CH_IT, which is
                ' marked "C" when saved here. DataDelete_ROLL sets it back to "P". EXCEL lines
                ' carry 0 and never touch it.
                If Val(P_Dt_Detail_Table.Rows(I)("xx_ent_no").ToString) <> 0 Then
                    ' Both key values pass through Val before they are concatenated, so only
                    ' numbers reach the statement text.
                    cmd.CommandText = "UPDATE I_SL_CH_IT set stock_cp='C' where " & ccc_co_query & " and ent_no=" & Val(P_Dt_Detail_Table.Rows(I)("xx_ent_no").ToString) & " and sr_no= " & Val(P_Dt_Detail_Table.Rows(I)("xx_sr_no").ToString) & ""
                    cmd.ExecuteNonQuery()
                End If
            Next
            ' Commit happens only after every table and stock flag has been written.
            tran.Commit()
        Catch ex As Exception
            ' Rollback undoes every delete, insert and update issued since BeginTransaction,
            ' including the header insert or update.
            tran.Rollback()
            ' The parameter is untyped and passed ByRef, so VB copies True back into the caller's
            ' Boolean HasError when the Sub returns.
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' The connection is closed whether the work committed or rolled back.
            If Not (con Is Nothing) Then
                con.Close()
                con = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the invoice's quantity details, item lines, ledger rows with sp_type '1SL', header
    ''' and outward rows in one transaction. It then sets the linked challan lines back to "P" and
    ''' returns 1 on success or 0 after a rollback, without showing a message.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer
        ' Deletion uses its own connection and transaction, built the same way as in
        ' SaveFinal_ROLL.
        Dim SAVEcon As String = All_sSQL_Strg
        Dim con As New SqlConnection(SAVEcon)
        Dim da As New SqlDataAdapter
        Dim cmdb As New SqlCommandBuilder
        Dim tran As SqlTransaction
        Dim cmd As SqlCommand = con.CreateCommand()

        ' As in SaveFinal_ROLL, Open and BeginTransaction sit outside the Try, so a failure there
        ' is not turned into a 0 result.
        con.Open()
        tran = con.BeginTransaction

        Try
            cmd.Transaction = tran
            ' One @ent_no parameter is bound once and serves every delete below.
            cmd.Parameters.AddWithValue("@ent_no", P_EntNo)
            ' The child rows are deleted before the header, and the outward rows are deleted last.
            ' All of these deletes run inside the same transaction.
            cmd.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            ' The sp_type filter keeps ledger rows of other voucher kinds that share this ent_no.
            cmd.CommandText = "delete from " & Js_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type='" & TABLE_SPTYPE & "'"
            cmd.ExecuteNonQuery()

            ' The header is matched only by company and ent_no, with no type filter.
            cmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            cmd.CommandText = "delete from i_outward_dt where " & ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            Dim I As Integer
            ' Challan links are taken from the grid, not from the stored item lines, so the grid
            ' must still hold the invoice being deleted. The last grid row is skipped, as in the
            ' save loop.
            For I = 0 To P_Dgv.Rows.Count - 2
                ' If a grid cell's Value is Nothing, ToString throws. The Catch then rolls back
                ' every delete above and returns 0.
                If Val(P_Dgv.Item("col_xx_ent_no", I).Value.ToString) <> 0 Then
                    ' This is the reverse of the save path. Challan lines marked "C" when this
                    ' invoice was saved are set back to "P".
                    cmd.CommandText = "UPDATE I_SL_CH_IT set stock_cp='P' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("col_xx_ent_no", I).Value.ToString) & " and sr_no= " & Val(P_Dgv.Item("col_xx_sr_no", I).Value.ToString) & ""
                    cmd.ExecuteNonQuery()
                End If
            Next

            ' Commit runs only after every delete and every challan update has succeeded.
            tran.Commit()
            Return 1
        Catch ex As Exception
            tran.Rollback()
            ' Unlike SaveFinal_ROLL, the failure is reported only through the 0 return value,
            ' without showing a message.
            Return 0
        Finally
            If Not (con Is Nothing) Then
                con.Close()
                con = Nothing
            End If

        End Try
    End Function


End Class
End Namespace
