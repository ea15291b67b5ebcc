' Loads and saves sales bills: header rows in T_SALES, item lines in T_SL_ITEM, and ledger
' postings in the table named by JS_Validation.TABLE_TRANDATA. GetDataObj maps the first row of a
' caller-supplied query onto an Obj_T_Sales. SaveData_ROLL only builds DataTables in memory: the
' header row, one item row per grid row except the grid's last, and debit/credit ledger rows for
' the net total, GST, TCS and TDS. It then hands them to SaveFinal_ROLL, which writes them inside
' one SQL transaction. SaveData_ROLL stores the net total in the T_Net_Tot field and
' SaveFinal_ROLL reads it back, so the two must run in that order on the same instance.
' DataDelete_ROLL removes the item, ledger and header rows of one entry in a single transaction.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.Utils
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.BusinessLogic
Imports Js_DataGridView
Imports EltaNex.EltaNex

Namespace BusinessLogic
''' <summary>
''' Members use a mix of typed and untyped parameters (the untyped ones are Object), so several
''' calls here are late-bound and the class depends on Option Strict being off.
''' </summary>
Public Class BLogic_T_Sales_Emb
    ''' <summary>
    ''' Used by GetDataObj only; SaveData_ROLL declares a local of the same name that hides this
    ''' field.
    ''' </summary>
    Dim Obj_DataAccess As New DataAccess
    ''' <summary>
    ''' Shared state between the two save steps. SaveData_ROLL sets it from the bill's net total,
    ''' and SaveFinal_ROLL reads it to decide whether ledger rows are written. On a fresh instance
    ''' it is 0, so calling SaveFinal_ROLL first would skip the ledger update.
    ''' </summary>
    Dim T_Net_Tot As Decimal = 0
    ''' <summary>
    ''' Header table. Header rows are inserted or updated through a command builder, and
    ''' DataDelete_ROLL deletes them by ent_no.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_SALES"
    ''' <summary>
    ''' Item table. Its rows are always deleted and re-inserted for an entry rather than updated in
    ''' place.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_SL_ITEM"
    ''' <summary>
    ''' Tags every ledger row written here. It also filters both the cash-receipt lookup and the
    ''' ledger deletes, so only this module's postings for an ent_no are touched.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1SL"
    ''' <summary>
    ''' Written into each item row and each ledger row as tr_type.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "SL"

    ''' <summary>
    ''' Both parameters are untyped and passed straight to DataAccess.GetRecordsByQuery. Only row 0
    ''' of the result is used, so the query should select a single bill. Every column named below
    ''' must be present in the result, otherwise the DataRow indexer raises an exception for the
    ''' missing column.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Sales
        Dim Po_DataTable As New DataTable
        ' The DataTable created on the line above is replaced by the one returned here.
        Po_DataTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query) 'P_Query - Select Query
        Dim dataObjRet As New Obj_T_Sales
        ' An empty result leads to the Nothing return further down instead of an object with
        ' default values.
        If (Po_DataTable.Rows.Count > 0) Then
            ' Val turns the cell text into a number and stops at the first character it cannot
            ' parse. An empty or DBNull cell (whose ToString is "") gives 0, and "12AB" gives 12,
            ' so numeric columns never throw here.
            dataObjRet.T_ENT_NO = Val(Po_DataTable.Rows(0)("ent_no").ToString)
            dataObjRet.T_CO_PATH = Po_DataTable.Rows(0)("co_path").ToString
            dataObjRet.T_TR_CODE = Val(Po_DataTable.Rows(0)("tr_code").ToString)
            dataObjRet.T_SRAL_NO = Val(Po_DataTable.Rows(0)("sral_no").ToString)
            dataObjRet.T_BILL_NO = Val(Po_DataTable.Rows(0)("bill_no").ToString)
            dataObjRet.T_CBILL_NO = Po_DataTable.Rows(0)("cbill_no").ToString
            dataObjRet.T_NCBILL_NO = Po_DataTable.Rows(0)("ncbill_no").ToString
            dataObjRet.T_BILL_DATE = Po_DataTable.Rows(0)("bill_date").ToString
            ' Unlike the Val calls, CType needs the text to be a valid integer. A null chln_no
            ' (empty text) or a non-numeric value raises an exception, which is not caught in this
            ' method.
            dataObjRet.T_CHLN_NO = CType(Po_DataTable.Rows(0)("chln_no").ToString, Integer)
            dataObjRet.T_CCHLN_NO = Po_DataTable.Rows(0)("cchln_no").ToString
            dataObjRet.T_NCCHLN_NO = Po_DataTable.Rows(0)("ncchln_no").ToString
            dataObjRet.T_CHLN_DATE = Po_DataTable.Rows(0)("chln_date").ToString
            dataObjRet.T_ORD_NO = Po_DataTable.Rows(0)("ord_no").ToString
            dataObjRet.T_ORD_DATE = Po_DataTable.Rows(0)("ord_date").ToString
            dataObjRet.T_LOT_NO = Po_DataTable.Rows(0)("lot_no").ToString
            dataObjRet.T_DL_CODE = Val(Po_DataTable.Rows(0)("dl_code").ToString)
            dataObjRet.T_AC_CODE = Val(Po_DataTable.Rows(0)("ac_code").ToString)
            dataObjRet.T_BR_CODE = Val(Po_DataTable.Rows(0)("br_code").ToString)
            dataObjRet.T_TRNS_CODE = Val(Po_DataTable.Rows(0)("trns_code").ToString)
            dataObjRet.T_ST_CODE = Val(Po_DataTable.Rows(0)("st_code").ToString)
            dataObjRet.T_TY_CODE = Val(Po_DataTable.Rows(0)("ty_code").ToString)
            dataObjRet.T_HASTE = Po_DataTable.Rows(0)("haste").ToString
            dataObjRet.T_TO_PCS = Val(Po_DataTable.Rows(0)("to_pcs").ToString)
            dataObjRet.T_TO_QTY = Val(Po_DataTable.Rows(0)("to_qty").ToString)
            dataObjRet.T_TO_QTY1 = Val(Po_DataTable.Rows(0)("to_qty1").ToString)
            dataObjRet.T_TO_KGS = Val(Po_DataTable.Rows(0)("to_kgs").ToString)
            dataObjRet.T_SUB_TOT = Val(Po_DataTable.Rows(0)("sub_tot").ToString)
            dataObjRet.T_NET_TOT = Val(Po_DataTable.Rows(0)("net_tot").ToString)
            dataObjRet.T_ROUND_OFF = Val(Po_DataTable.Rows(0)("round_off").ToString)
            dataObjRet.T_LR_NO = Po_DataTable.Rows(0)("lr_no").ToString
            dataObjRet.T_LR_DATE = Po_DataTable.Rows(0)("lr_date").ToString
            dataObjRet.T_WEIGHT = Val(Po_DataTable.Rows(0)("weight").ToString)
            dataObjRet.T_FREIGHT = Val(Po_DataTable.Rows(0)("freight").ToString)
            dataObjRet.T_DUE_DAYS = Val(Po_DataTable.Rows(0)("due_days").ToString)
            dataObjRet.T_DUE_DATE = Po_DataTable.Rows(0)("due_date").ToString
            dataObjRet.T_STATUS = Po_DataTable.Rows(0)("status").ToString
            dataObjRet.T_REMARK_1 = Po_DataTable.Rows(0)("remark_1").ToString
            dataObjRet.T_REMARK_2 = Po_DataTable.Rows(0)("remark_2").ToString
            dataObjRet.T_PER_1 = Val(Po_DataTable.Rows(0)("per_1").ToString)
            dataObjRet.T_AMT_1 = Val(Po_DataTable.Rows(0)("amt_1").ToString)
            dataObjRet.T_PER_2 = Val(Po_DataTable.Rows(0)("per_2").ToString)
            dataObjRet.T_AMT_2 = Val(Po_DataTable.Rows(0)("amt_2").ToString)
            dataObjRet.T_PER_3 = Val(Po_DataTable.Rows(0)("per_3").ToString)
            dataObjRet.T_AMT_3 = Val(Po_DataTable.Rows(0)("amt_3").ToString)
            dataObjRet.T_PER_4 = Val(Po_DataTable.Rows(0)("per_4").ToString)
            dataObjRet.T_AMT_4 = Val(Po_DataTable.Rows(0)("amt_4").ToString)
            dataObjRet.T_PER_5 = Val(Po_DataTable.Rows(0)("per_5").ToString)
            dataObjRet.T_AMT_5 = Val(Po_DataTable.Rows(0)("amt_5").ToString)
            dataObjRet.T_PER_6 = Val(Po_DataTable.Rows(0)("per_6").ToString)
            dataObjRet.T_AMT_6 = Val(Po_DataTable.Rows(0)("amt_6").ToString)
            dataObjRet.T_AL_HEAD1 = Po_DataTable.Rows(0)("al_head1").ToString
            dataObjRet.T_AL_HEAD2 = Po_DataTable.Rows(0)("al_head2").ToString
            dataObjRet.T_SGC = Po_DataTable.Rows(0)("sgc").ToString
            dataObjRet.T_SEND_ENTNO = Val(Po_DataTable.Rows(0)("send_entno").ToString) 'Khong lay data vi la su dung cu
            dataObjRet.T_T_ADD = Val(Po_DataTable.Rows(0)("t_add").ToString)
            dataObjRet.T_T_LESS = Val(Po_DataTable.Rows(0)("t_less").ToString)
            dataObjRet.T_PM_1 = Po_DataTable.Rows(0)("pm_1").ToString
            dataObjRet.T_PM_2 = Po_DataTable.Rows(0)("pm_2").ToString
            dataObjRet.T_PM_3 = Po_DataTable.Rows(0)("pm_3").ToString
            dataObjRet.T_PM_4 = Po_DataTable.Rows(0)("pm_4").ToString
            dataObjRet.T_PM_5 = Po_DataTable.Rows(0)("pm_5").ToString
            dataObjRet.T_PM_6 = Po_DataTable.Rows(0)("pm_6").ToString
            dataObjRet.T_BOOK_NO = Val(Po_DataTable.Rows(0)("book_no").ToString)
            dataObjRet.T_PM_7 = Po_DataTable.Rows(0)("pm_7").ToString
            dataObjRet.T_PER_7 = Val(Po_DataTable.Rows(0)("per_7").ToString)
            dataObjRet.T_AMT_7 = Val(Po_DataTable.Rows(0)("amt_7").ToString)
            dataObjRet.T_PRINT_COPY = Val(Po_DataTable.Rows(0)("print_copy").ToString)
            dataObjRet.T_OPEN_CLOSE = Po_DataTable.Rows(0)("open_close").ToString
            dataObjRet.T_DOLLAR_RATE = (Po_DataTable.Rows(0)("dollar_rate").ToString)
            ' These name columns (book, p_name, d_name, b_name, st_name, trns_name, type) are not
            ' written by SaveData_ROLL. They must come from joins or aliases in the caller's
            ' query.
            dataObjRet.T_BOOK_NAME = Po_DataTable.Rows(0)("book").ToString
            dataObjRet.T_AC_NAME = Po_DataTable.Rows(0)("p_name").ToString
            dataObjRet.T_DL_NAME = Po_DataTable.Rows(0)("d_name").ToString
            dataObjRet.T_BR_NAME = Po_DataTable.Rows(0)("b_name").ToString
            dataObjRet.T_ST_NAME = Po_DataTable.Rows(0)("st_name").ToString
            dataObjRet.T_TRNS_NAME = Po_DataTable.Rows(0)("trns_name").ToString
            dataObjRet.T_TYPE_NAME = Po_DataTable.Rows(0)("type").ToString
            dataObjRet.T_BALE_NO_INT = (Po_DataTable.Rows(0)("BALE_NO_INT").ToString)
            dataObjRet.T_SL_STATE_CODE = (Po_DataTable.Rows(0)("SL_STATE_CODE").ToString)
            dataObjRet.T_SGST_PER = Val(Po_DataTable.Rows(0)("SGST_PER").ToString)
            dataObjRet.T_CGST_PER = Val(Po_DataTable.Rows(0)("CGST_PER").ToString)
            dataObjRet.T_IGST_PER = Val(Po_DataTable.Rows(0)("IGST_PER").ToString)
            dataObjRet.T_CESS_PER = Val(Po_DataTable.Rows(0)("CESS_PER").ToString)
            dataObjRet.T_SGST_AMT = Val(Po_DataTable.Rows(0)("SGST_AMT").ToString)
            dataObjRet.T_CGST_AMT = Val(Po_DataTable.Rows(0)("CGST_AMT").ToString)
            dataObjRet.T_IGST_AMT = Val(Po_DataTable.Rows(0)("IGST_AMT").ToString)
            dataObjRet.T_CESS_AMT = Val(Po_DataTable.Rows(0)("CESS_AMT").ToString)
            dataObjRet.T_TCS_PER = Val(Po_DataTable.Rows(0)("TCS_PER").ToString)
            dataObjRet.T_TCS_AMT = Val(Po_DataTable.Rows(0)("TCS_AMT").ToString)
            ' The TDS columns carry a T_ prefix in the table itself. These are the same names
            ' SaveData_ROLL writes, so the prefix here is part of the column name, not of the
            ' property.
            dataObjRet.T_TDS_PER = Val(Po_DataTable.Rows(0)("T_TDS_PER").ToString)
            dataObjRet.T_TDS_AMT = Val(Po_DataTable.Rows(0)("T_TDS_AMT").ToString)
            dataObjRet.T_ON_TDS_AMT = Val(Po_DataTable.Rows(0)("ON_TDS_AMT").ToString)
            dataObjRet.T_SLAB_CODE = Val(Po_DataTable.Rows(0)("SLAB_CODE").ToString)
            dataObjRet.T_TOT_GST_PER = Val(Po_DataTable.Rows(0)("TOT_GST_PER").ToString)
            dataObjRet.T_TAXABLE_AMT = Val(Po_DataTable.Rows(0)("TAXABLE_AMT").ToString)
            dataObjRet.T_EWAY_NO = Po_DataTable.Rows(0)("EWAY_NO").ToString
            dataObjRet.T_EWAY_DATE = Po_DataTable.Rows(0)("EWAY_DATE").ToString
            dataObjRet.T_EWAY_DATE_UPTO = Po_DataTable.Rows(0)("EWAY_DATE_UPTO").ToString
            dataObjRet.T_IRN = Po_DataTable.Rows(0)("IRN").ToString
            dataObjRet.T_ACK_NO = Po_DataTable.Rows(0)("ACK_NO").ToString
            dataObjRet.T_ACK_DATE = Po_DataTable.Rows(0)("ACK_DATE").ToString
        Else
            ' Callers get Nothing when no row matches and must test for it before using any
            ' property.
            dataObjRet = Nothing
        End If
        Return dataObjRet
    End Function
    ''' <summary>
    ''' Builds the header, item and ledger tables for one bill, then passes them to SaveFinal_ROLL.
    ''' The return value is 1 on success, -1 when an edited entry no longer exists, and 0 on any
    ''' caught exception or a failed final save. P_BtnClick = 2 means edit, and any other value is
    ''' treated as a new bill. P_T_Tds_Book_Code is the account used for the TDS pair.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Sales, ByVal P_Dgv As Js1_DataGridView, ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_T_Tds_Book_Code As Integer) As Integer
        Dim EntNo As Integer
        Dim v_TrCode As Integer
        Dim v_NcBillNo, v_BillDate, v_Sgc As String
        Dim Dtline As DataTable = Nothing
        Dim Drow As DataRow
        ' This local hides the class-level Obj_DataAccess, so every data call in this method goes
        ' through a fresh instance.
        Dim Obj_DataAccess As New DataAccess

        'Save table t_sales
        Try
            ' A non-zero ENT_NO means the bill already exists. Its current row is loaded so that
            ' the edits below update it. Zero means a new bill built on an empty row with the
            ' table's schema.
            If (objAddress.T_ENT_NO <> 0) Then
                Dtline = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                If (Dtline Is Nothing OrElse Dtline.Rows.Count = 0) Then
                    ' Returned before any row is touched, so the caller can tell "entry not found"
                    ' apart from the 0 that exceptions produce.
                    Return -1
                End If
                Drow = Dtline.Rows(0)
            Else
                ' Only the column layout is needed here; the new row is added to this table after
                ' its key is assigned below.
                Dtline = Obj_DataAccess.GetSchema(TABLE_NAME)
                Drow = Dtline.NewRow
            End If

            ' Copied once so the item loop can reuse them. Note that objAddress.T_ENT_NO itself
            ' changes further down for new bills.
            v_TrCode = objAddress.T_TR_CODE
            v_NcBillNo = objAddress.T_NCBILL_NO
            v_BillDate = objAddress.T_BILL_DATE
            v_Sgc = objAddress.T_SGC

            ' The company columns come from module-level values, not from the bill object. Each
            ' item and ledger row below is stamped the same way.
            Drow("CO_PATH") = ccc_co_path
            Drow("CO_CODE") = ccc_co_code
            Drow("ENT_NO") = objAddress.T_ENT_NO
            Drow("TR_CODE") = objAddress.T_TR_CODE
            Drow("BOOK_NO") = objAddress.T_BOOK_NO
            Drow("SRAL_NO") = objAddress.T_SRAL_NO
            Drow("BILL_NO") = objAddress.T_BILL_NO
            Drow("CBILL_NO") = objAddress.T_CBILL_NO
            Drow("NCBILL_NO") = objAddress.T_NCBILL_NO
            Drow("BILL_DATE") = objAddress.T_BILL_DATE
            Drow("CHLN_NO") = objAddress.T_CHLN_NO
            Drow("CCHLN_NO") = objAddress.T_CCHLN_NO
            Drow("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            Drow("CHLN_DATE") = objAddress.T_CHLN_DATE
            Drow("ORD_NO") = objAddress.T_ORD_NO
            Drow("ORD_DATE") = objAddress.T_ORD_DATE
            Drow("LOT_NO") = objAddress.T_LOT_NO
            Drow("DL_CODE") = objAddress.T_DL_CODE
            Drow("AC_CODE") = objAddress.T_AC_CODE
            Drow("BR_CODE") = objAddress.T_BR_CODE
            Drow("TRNS_CODE") = objAddress.T_TRNS_CODE
            Drow("ST_CODE") = objAddress.T_ST_CODE
            Drow("TY_CODE") = objAddress.T_TY_CODE
            Drow("HASTE") = objAddress.T_HASTE
            Drow("TO_PCS") = objAddress.T_TO_PCS
            Drow("TO_QTY") = objAddress.T_TO_QTY
            Drow("TO_QTY1") = objAddress.T_TO_QTY1
            Drow("TO_KGS") = objAddress.T_TO_KGS
            Drow("SUB_TOT") = objAddress.T_SUB_TOT
            Drow("NET_TOT") = objAddress.T_NET_TOT
            Drow("ROUND_OFF") = objAddress.T_ROUND_OFF
            Drow("LR_NO") = objAddress.T_LR_NO
            Drow("LR_DATE") = objAddress.T_LR_DATE
            Drow("WEIGHT") = objAddress.T_WEIGHT
            Drow("FREIGHT") = objAddress.T_FREIGHT
            Drow("DUE_DAYS") = objAddress.T_DUE_DAYS
            Drow("DUE_DATE") = objAddress.T_DUE_DATE
            Drow("STATUS") = objAddress.T_STATUS
            Drow("REMARK_1") = objAddress.T_REMARK_1
            Drow("REMARK_2") = objAddress.T_REMARK_2
            Drow("PER_1") = objAddress.T_PER_1
            Drow("AMT_1") = objAddress.T_AMT_1
            Drow("PER_2") = objAddress.T_PER_2
            Drow("AMT_2") = objAddress.T_AMT_2
            Drow("PER_3") = objAddress.T_PER_3
            Drow("AMT_3") = objAddress.T_AMT_3
            Drow("PER_4") = objAddress.T_PER_4
            Drow("AMT_4") = objAddress.T_AMT_4
            Drow("PER_5") = objAddress.T_PER_5
            Drow("AMT_5") = objAddress.T_AMT_5
            Drow("PER_6") = objAddress.T_PER_6
            Drow("AMT_6") = objAddress.T_AMT_6
            Drow("AL_HEAD1") = objAddress.T_AL_HEAD1
            Drow("AL_HEAD2") = objAddress.T_AL_HEAD2
            Drow("SGC") = objAddress.T_SGC
            Drow("SEND_ENTNO") = objAddress.T_SEND_ENTNO
            Drow("T_ADD") = objAddress.T_T_ADD
            Drow("T_LESS") = objAddress.T_T_LESS
            Drow("PM_1") = objAddress.T_PM_1
            Drow("PM_2") = objAddress.T_PM_2
            Drow("PM_3") = objAddress.T_PM_3
            Drow("PM_4") = objAddress.T_PM_4
            Drow("PM_5") = objAddress.T_PM_5
            Drow("PM_6") = objAddress.T_PM_6
            Drow("PM_7") = objAddress.T_PM_7
            Drow("PER_7") = objAddress.T_PER_7
            Drow("AMT_7") = objAddress.T_AMT_7
            Drow("PRINT_COPY") = objAddress.T_PRINT_COPY
            Drow("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            Drow("DOLLAR_RATE") = objAddress.T_DOLLAR_RATE
            Drow("BALE_NO_INT") = objAddress.T_BALE_NO_INT
            Drow("SL_STATE_CODE") = objAddress.T_SL_STATE_CODE
            Drow("SGST_AMT") = objAddress.T_SGST_AMT
            Drow("CGST_AMT") = objAddress.T_CGST_AMT
            Drow("IGST_AMT") = objAddress.T_IGST_AMT
            Drow("CESS_AMT") = objAddress.T_CESS_AMT
            Drow("SGST_PER") = objAddress.T_SGST_PER
            Drow("CGST_PER") = objAddress.T_CGST_PER
            Drow("IGST_PER") = objAddress.T_IGST_PER
            Drow("CESS_PER") = objAddress.T_CESS_PER
            Drow("TXA_GST_AMT") = objAddress.T_TXA_GST_AMT
            Drow("T_TDS_PER") = objAddress.T_TDS_PER
            Drow("T_TDS_AMT") = objAddress.T_TDS_AMT
            Drow("ON_TDS_AMT") = objAddress.T_ON_TDS_AMT
            Drow("SLAB_CODE") = objAddress.T_SLAB_CODE
            Drow("TOT_GST_PER") = objAddress.T_TOT_GST_PER
            Drow("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
            Drow("EWAY_NO") = objAddress.T_EWAY_NO
            Drow("EWAY_DATE") = objAddress.T_EWAY_DATE
            Drow("EWAY_DATE_UPTO") = objAddress.T_EWAY_DATE_UPTO
            Drow("IRN") = objAddress.T_IRN
            Drow("ACK_NO") = objAddress.T_ACK_NO
            Drow("ACK_DATE") = objAddress.T_ACK_DATE
            ' Fixed values: this save path never takes these two columns from the bill object.
            Drow("AL_HEAD3_RD") = ""
            Drow("TCS_PER") = objAddress.T_TCS_PER
            Drow("TCS_AMT") = objAddress.T_TCS_AMT
            Drow("BRKCOMMI_PER") = 0


            ' On edit only the modify audit columns are set, so the stored created-by values
            ' survive. On a new bill only the created ones are filled.
            If P_BtnClick = 2 Then 'edit button
                Drow("MODIFY_BY") = objAddress.T_MODIFY_BY
                Drow("MODIFY_TIME") = objAddress.T_MODIFY_TIME
            Else
                Drow("CREATED_BY") = objAddress.T_CREATED_BY
                Drow("CREATED_TIME") = objAddress.T_CREATED_TIME
            End If

            ' Must be set before SaveFinal_ROLL runs, because that method reads this field rather
            ' than the bill object.
            T_Net_Tot = objAddress.T_NET_TOT

            If objAddress.T_ENT_NO = 0 Then
                ' New key is the current maximum plus one. For example, if the highest ENT_NO is
                ' 120, the row and EntNo get 121. objAddress.T_ENT_NO is left holding 120, so the
                ' caller's object does not carry the new key.
                objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                Drow("ENT_NO") = objAddress.T_ENT_NO + 1
                EntNo = objAddress.T_ENT_NO + 1
                ' Adding the row marks it as Added, so the adapter's Update issues an INSERT for
                ' it.
                Dtline.Rows.Add(Drow)
            Else
                ' For an edit the row already belongs to Dtline. Changing its columns marks it as
                ' Modified, and Update turns that into an UPDATE.
                EntNo = objAddress.T_ENT_NO
            End If
        Catch ex As Exception
            ' Any failure while filling the header shows a message and returns 0 before anything
            ' is written to the database.
            MsgBox(ex.Message)
            Return 0
        End Try
        'Save t_sl_item
        Dim ObjItem As New Obj_T_Sl_Item
        ' Stays Nothing when the grid has only one row, because the loop below then does not run.
        Dim Dt_DetailTable As DataTable = Nothing
        Dim Dr_Item As DataRow
        'Save table t_sl_item
        Try

            ' The grid's last row is never saved. With Rows.Count = 3, rows 0 and 1 are written
            ' with SR_NO 1 and 2. With Rows.Count = 1 the range 0 To -1 is empty and no item rows
            ' are built.
            For i As Integer = 0 To P_Dgv.Rows.Count - 2
                ' The schema is fetched only on the first pass, so all item rows go into one
                ' table.
                If i = 0 Then Dt_DetailTable = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                Dr_Item = Dt_DetailTable.NewRow

                Dr_Item("CO_PATH") = ccc_co_path
                Dr_Item("CO_CODE") = ccc_co_code
                ' EntNo is the new key (max + 1) or the existing one. It links every item row to
                ' its header row.
                Dr_Item("ENT_NO") = EntNo
                ' Line numbers restart at 1 on every save. On edit the old item rows are deleted
                ' first in SaveFinal_ROLL, so numbers are not duplicated.
                Dr_Item("SR_NO") = i + 1
                Dr_Item("TR_TYPE") = TABLE_TRTYPE
                Dr_Item("TR_CODE") = objAddress.T_TR_CODE
                Dr_Item("NCBILL_NO") = v_NcBillNo.ToString
                Dr_Item("BILL_DATE") = v_BillDate.ToString
                Dr_Item("SGC") = v_Sgc.ToString
                ' Numeric cells go through Val, so an empty cell stores 0 instead of failing.
                Dr_Item("ITEM_CODE") = Val(P_Dgv("col_item_cd", i).Value)
                ' The text columns take the raw cell value with no conversion.
                Dr_Item("IT_DISC1") = P_Dgv("col_rem1", i).Value
                Dr_Item("IT_DISC2") = P_Dgv("col_rem2", i).Value
                ' The same grid column feeds both IT_DISC3 and PartyChNo further down.
                Dr_Item("IT_DISC3") = P_Dgv("col_PartyChNo", i).Value
                Dr_Item("IT_DISC4") = P_Dgv("col_rem4", i).Value
                Dr_Item("IT_DISC5") = P_Dgv("col_rem5", i).Value
                Dr_Item("IT_DISC6") = ""
                Dr_Item("IT_FLD") = 0
                Dr_Item("IT_CUT") = Val(P_Dgv("Col_Cut", i).Value)
                Dr_Item("IT_PCS") = 0
                Dr_Item("IT_QTY") = Val(P_Dgv("Col_Qty", i).Value)
                ' IT_QTY and IT_QTY1 both come from Col_Qty, so the two quantities are always
                ' equal for rows saved here.
                Dr_Item("IT_QTY1") = Val(P_Dgv("Col_Qty", i).Value)
                Dr_Item("IT_KGS") = 0
                Dr_Item("IT_MRP") = 0             ' Not Show
                Dr_Item("IT_RATE") = Val(P_Dgv("col_rate", i).Value)
                Dr_Item("UNIT_CODE") = Val(P_Dgv("col_unit_cd", i).Value)
                ' IT_AMOUNT and IT_NET_AMOUNT are both taken from col_amt. No per-line discount or
                ' tax changes the net figure in this path.
                Dr_Item("IT_AMOUNT") = Val(P_Dgv("col_amt", i).Value)
                Dr_Item("DISC_PER1") = 0
                Dr_Item("DISC_AMT1") = 0
                Dr_Item("DISC_PER2") = 0     ' Not Show
                Dr_Item("DISC_AMT2") = 0
                Dr_Item("DISC_PER3") = 0     ' Not Show
                Dr_Item("DISC_AMT3") = 0
                Dr_Item("VAT_PER1") = 0
                Dr_Item("VAT_AMT1") = 0
                Dr_Item("VAT_PER2") = 0     ' Not Show
                Dr_Item("VAT_AMT2") = 0
                Dr_Item("XX_ENT_NO") = Val(P_Dgv("col_xx_ent_no", i).Value)
                Dr_Item("XX_SR_NO") = Val(P_Dgv("col_xx_sr_no", i).Value)
                Dr_Item("IT_NET_AMOUNT") = Val(P_Dgv("col_amt", i).Value)
                Dr_Item("IT_RT_PCS") = 0
                Dr_Item("IT_BL_PCS") = 0
                Dr_Item("FOLD_PER") = 0
                Dr_Item("FOLD_AMT") = 0
                Dr_Item("STOCK_CP") = ""
                Dr_Item("PU_CODE") = 0
                Dr_Item("PU_BILLNO") = 0
                Dr_Item("PU_SRALNO") = 0
                Dr_Item("PU_LESSPER1") = 0
                Dr_Item("PU_LESSAMT1") = 0
                Dr_Item("VouNo") = Val(P_Dgv("col_VouNo", i).Value)
                Dr_Item("VouSrNo") = Val(P_Dgv("Col_VouSrNo", i).Value)
                Dr_Item("PartyChNo") = (P_Dgv("col_PartyChNo", i).Value)
                Dr_Item("InwardPcs") = Val(P_Dgv("Col_InwardPcs", i).Value)
                Dr_Item("InwardQty") = Val(P_Dgv("col_InwardQty", i).Value)
                Dr_Item("PlainQty") = Val(P_Dgv("col_Plain", i).Value)
                Dr_Item("SecondQty") = Val(P_Dgv("col_Second", i).Value)
                Dr_Item("ShortQty") = Val(P_Dgv("col_Short", i).Value)
                ' Per-line GST columns are stored as 0; GST for the bill is held only in the
                ' header and in the ledger rows below.
                Dr_Item("SGST_P") = 0
                Dr_Item("SGST_A") = 0
                Dr_Item("CGST_P") = 0
                Dr_Item("CGST_A") = 0
                Dr_Item("IGST_P") = 0
                Dr_Item("IGST_A") = 0
                Dr_Item("CESS_P") = 0
                Dr_Item("CESS_A") = 0
                Dr_Item("TOT_GST_P") = 0
                Dr_Item("TOT_GST_A") = 0
                Dr_Item("RD_RATE1") = 0
                Dr_Item("RD_AMT1") = 0
                Dr_Item("ADD_PER1") = 0
                Dr_Item("ADD_AMT1") = 0
                Dr_Item("IT_ROUND_OFF") = 0
                Dr_Item("NET_MRP") = 0
                Dr_Item("DIS_PER1") = Val(P_Dgv("col_dis_per1", i).Value)
                Dr_Item("DIS_AMT1") = Val(P_Dgv("col_dis_amt1", i).Value)
                Dr_Item("IT_ADLS") = 0
                Dr_Item("IT_TAXABLE") = 0
                Dr_Item("IT_FINAL") = 0
                Dr_Item("IT_GRS_PCS") = 0
                Dr_Item("IT_GRS_KGS") = 0
                Dr_Item("IT_LESS_KGS") = 0
                Dr_Item("REF_LOTNO") = ""
                Dr_Item("INWARD_QTY") = 0
                Dr_Item("SHTG_QTY") = 0
                Dr_Item("REF_CHLNNO") = ""
                Dr_Item("IT_CHADTI") = 0
                Dr_Item("REF_ORDNO") = ""
                Dr_Item("IT_BALE") = 0

                ' New rows are marked Added, so the detail adapter inserts all of them.
                Dt_DetailTable.Rows.Add(Dr_Item)

            Next i

        Catch ex As Exception
            ' A failure here also returns 0 before any database write; the header table built
            ' above is simply discarded.
            MsgBox(ex.Message)
            Return 0
        End Try

        ' The debit ledger row starts as "P" and becomes "C" only when the adjustments already
        ' recorded for this entry match the net total exactly.
        Dim v_Pend As String = "P"
        Dim Dt_Tmp As New DataTable

        ' Sums adjust minus tot_disc over cash-receipt rows that point at this entry (xx_ent) with
        ' sp_type "1SL" and new='N'. For a brand-new bill EntNo is the fresh key, so normally
        ' nothing matches.
        Dt_Tmp = Obj_DataAccess.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path='" & ccc_co_path & "' and sp_type = '" & TABLE_SPTYPE & "' and xx_ent = " & EntNo & " and new='N'", Nothing)

        If Dt_Tmp.Rows.Count > 0 Then
            ' Example: net total 1000, with matching rows summing adjust 1050 and tot_disc 50,
            ' gives 1000, so pend is "C". When no rows match, SUM yields NULL, Val("") gives 0,
            ' and the bill stays "P" unless its net total is 0. The comparison is exact, with no
            ' tolerance.
            If CType(objAddress.T_NET_TOT, Double) = Val(Dt_Tmp.Rows(0)("Adjust_Amt").ToString) Then
                v_Pend = "C"
            End If
        End If

        Dt_Tmp = Nothing

        Dim v_Gst_Amt As Decimal = 0
        v_Gst_Amt = objAddress.T_SGST_AMT + objAddress.T_CGST_AMT + objAddress.T_IGST_AMT

        Dim v_TcsAmt, v_Main_Sgstamount, v_Main_Cgstamount, v_Main_Igstamount As Decimal

        ' The tax amounts are copied once and drive both the conditions and the amounts of the
        ' ledger rows below.
        v_TcsAmt = objAddress.T_TCS_AMT
        v_Main_Sgstamount = objAddress.T_SGST_AMT : v_Main_Cgstamount = objAddress.T_CGST_AMT : v_Main_Igstamount = objAddress.T_IGST_AMT



        ' Stays Nothing when the net total is 0. SaveFinal_ROLL checks the same T_Net_Tot field
        ' and then skips the ledger update.
        Dim Dt_TranData As DataTable = Nothing
        Dim Dr_TranData As DataRow
        '--------------------------- T_Net_Tot --------------------------------
        If T_Net_Tot <> 0 Then
            Try
                ' Every ledger row for this bill goes into this one table. On edit the old rows
                ' are not loaded; they are deleted in SaveFinal_ROLL.
                Dt_TranData = Obj_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)

                ' Row 0: debits the full net total with tr_code = TR_CODE and ac_code = AC_CODE.
                ' It is the only row that carries the pending status computed above.
                Dr_TranData = Dt_TranData.NewRow

                Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                ' Every ledger row takes the bill date as its entry date.
                Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                Dr_TranData("sr_no") = 0                                         'sr_no ,
                Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                Dr_TranData("tr_code") = objAddress.T_TR_CODE                   'tr_code ,
                Dr_TranData("ac_code") = objAddress.T_AC_CODE                   'ac_code ,
                Dr_TranData("dr_amount") = objAddress.T_NET_TOT     'dr_amount ,  '-------------------- OK Script ping
                Dr_TranData("cr_amount") = 0     'cr_amount ,

                Dr_TranData("remark_1") = objAddress.T_REMARK_1                   'remark_1 ,
                Dr_TranData("remark_2") = ""                   'remark_2 ,
                Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                Dr_TranData("cbj") = JS_Validation.TABLE_SL
                Dr_TranData("pend") = v_Pend                           'pend ,
                Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                Dr_TranData("chq_sele") = 0                             'chq_settled ,
                Dr_TranData("cr_amt") = 0                  'cr_amt ,
                Dr_TranData("db_amt") = 0                  'pend_amt ,
                Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                Dt_TranData.Rows.Add(Dr_TranData)

                ' Row 1 is the counterpart of row 0, with tr_code and ac_code swapped.
                Dr_TranData = Dt_TranData.NewRow

                Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                ' This row mirrors row 0: the codes are swapped and the net total less TCS (credited
                ' in row 25) moves to the credit side.
                Dr_TranData("sr_no") = 1                                         'sr_no ,
                Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                Dr_TranData("tr_code") = objAddress.T_AC_CODE                   'tr_code ,
                Dr_TranData("ac_code") = objAddress.T_TR_CODE                   'ac_code ,
                Dr_TranData("dr_amount") = 0     'dr_amount ,
                Dr_TranData("cr_amount") = objAddress.T_NET_TOT - v_TcsAmt     'cr_amount ,

                Dr_TranData("remark_1") = objAddress.T_REMARK_1                   'remark_1 ,
                Dr_TranData("remark_2") = ""                   'remark_2 ,
                Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                Dr_TranData("cbj") = JS_Validation.TABLE_SL
                Dr_TranData("pend") = ""                           'pend ,
                Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                Dr_TranData("chq_sele") = 0                             'chq_settled ,
                Dr_TranData("cr_amt") = 0                  'cr_amt ,
                Dr_TranData("db_amt") = 0                  'pend_amt ,
                Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                Dt_TranData.Rows.Add(Dr_TranData)

                '******************** For GST ********************************
                If v_Main_IGSTAmount <> 0 Then
                    ' GST postings come in pairs. The first row credits the tax to the fixed
                    ' account code 77 under TR_CODE. The next row reverses the codes and debits
                    ' the same amount, so each pair nets to zero.
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 2                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = objAddress.T_TR_CODE                   'tr_code ,
                    Dr_TranData("ac_code") = 77     'ac_code ,
                    Dr_TranData("dr_amount") = 0     'dr_amount ,
                    Dr_TranData("cr_amount") = v_Main_Igstamount     'cr_amount ,

                    ' The remark combines the account name and the bill number, for example "NAME
                    ' BlNo.45".
                    Dr_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim        'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_SL
                    Dr_TranData("pend") = ""                           'pend ,
                    Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)

                    ' Row 3 is row 2 with tr_code and ac_code swapped and the IGST moved to the
                    ' debit side.
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 3                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = 77     'tr_code ,
                    Dr_TranData("ac_code") = objAddress.T_TR_CODE     'ac_code ,
                    Dr_TranData("dr_amount") = v_Main_Igstamount     'dr_amount ,
                    Dr_TranData("cr_amount") = 0     'cr_amount ,
                    Dr_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim        'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_SL
                    Dr_TranData("pend") = ""                           'pend ,
                    Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)
                End If
                ' Both the SGST pair (rows 13/14, account 71) and the CGST pair (rows 15/16,
                ' account 74) are inside this test. CGST rows are therefore written only when the
                ' SGST amount is non-zero.
                If v_Main_Sgstamount <> 0 Then

                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 13                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = objAddress.T_TR_CODE                   'tr_code ,
                    Dr_TranData("ac_code") = 71     'ac_code ,
                    Dr_TranData("dr_amount") = 0     'dr_amount ,
                    Dr_TranData("cr_amount") = v_Main_Sgstamount     'cr_amount ,
                    Dr_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim        'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_SL
                    Dr_TranData("pend") = ""                           'pend ,
                    Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)

                    ' Row 14 is row 13 with tr_code and ac_code swapped and the SGST moved to the
                    ' debit side.
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 14                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = 71     'tr_code ,
                    Dr_TranData("ac_code") = objAddress.T_TR_CODE     'ac_code ,
                    Dr_TranData("dr_amount") = v_Main_Sgstamount     'dr_amount ,
                    Dr_TranData("cr_amount") = 0     'cr_amount ,
                    Dr_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim        'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_SL
                    Dr_TranData("pend") = ""                           'pend ,
                    Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)

                    ' CGST credit row, placed under the SGST condition above.
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 15                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = objAddress.T_TR_CODE                   'tr_code ,
                    Dr_TranData("ac_code") = 74     'ac_code ,
                    Dr_TranData("dr_amount") = 0     'dr_amount ,
                    Dr_TranData("cr_amount") = v_Main_Cgstamount     'cr_amount ,
                    Dr_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim       'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_SL
                    Dr_TranData("pend") = ""                           'pend ,
                    Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)

                    ' Row 16 is row 15 with tr_code and ac_code swapped and the CGST moved to the
                    ' debit side.
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 16                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = 74     'tr_code ,
                    Dr_TranData("ac_code") = objAddress.T_TR_CODE     'ac_code ,
                    Dr_TranData("dr_amount") = v_Main_Cgstamount     'dr_amount ,
                    Dr_TranData("cr_amount") = 0     'cr_amount ,
                    Dr_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim        'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_SL
                    Dr_TranData("pend") = ""                           'pend ,
                    Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)
                End If
                ' TCS gets a single credit row with no counterpart. Row 1 already credits the net
                ' total less TCS, so together they match the debit in row 0. Example: net 1180 and
                ' TCS 10 give a row 0 debit of 1180, a row 1 credit of 1170 and a row 25 credit of
                ' 10.
                If v_TcsAmt <> 0 Then
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 25                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = objAddress.T_TR_CODE                   'tr_code ,
                    Dr_TranData("ac_code") = 69     'ac_code ,
                    Dr_TranData("dr_amount") = 0     'dr_amount ,
                    Dr_TranData("cr_amount") = v_TcsAmt     'cr_amount ,
                    Dr_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim   'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_SL
                    Dr_TranData("pend") = ""                           'pend ,
                    Dr_TranData("bill_no") = objAddress.T_BILL_NO                   'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)
                End If

                ' The TDS pair is posted between the party code and the TDS account passed in by
                ' the caller. Row 27 debits and row 28 credits the same amount.
                If objAddress.T_TDS_AMT <> 0 Then
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 27                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = objAddress.T_AC_CODE                   'tr_code ,
                    Dr_TranData("ac_code") = P_T_Tds_Book_Code     'ac_code ,
                    Dr_TranData("dr_amount") = objAddress.T_TDS_AMT     'dr_amount ,
                    Dr_TranData("cr_amount") = 0     'cr_amount ,
                    Dr_TranData("remark_1") = ""        'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    ' Unlike every other row here, the TDS rows carry TABLE_PU as cbj and a fixed
                    ' pend of "C".
                    Dr_TranData("cbj") = JS_Validation.TABLE_PU
                    Dr_TranData("pend") = "C"                           'pend ,
                    ' bill_no here comes from the text bill number through Val. "45A" stores 45,
                    ' and a number that starts with a letter stores 0.
                    Dr_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)     'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)
                    Dr_TranData = Dt_TranData.NewRow
                    Dr_TranData("co_path") = ccc_co_path                           'co_path ,
                    Dr_TranData("co_code") = ccc_co_code                           'co_code ,
                    Dr_TranData("ent_no") = EntNo                                   'ent_no ,
                    Dr_TranData("ent_date") = objAddress.T_BILL_DATE
                    Dr_TranData("tr_type") = TABLE_TRTYPE                           'tr_type ,
                    Dr_TranData("sr_no") = 28                                         'sr_no ,
                    Dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO                   'ncbill_no ,
                    Dr_TranData("tr_code") = P_T_Tds_Book_Code                   'tr_code ,
                    Dr_TranData("ac_code") = objAddress.T_AC_CODE                   'ac_code ,
                    Dr_TranData("dr_amount") = 0     'dr_amount ,
                    Dr_TranData("cr_amount") = objAddress.T_TDS_AMT     'cr_amount ,
                    Dr_TranData("remark_1") = ""        'remark_1 ,
                    Dr_TranData("remark_2") = ""                   'remark_2 ,
                    Dr_TranData("sp_type") = TABLE_SPTYPE                           'sp_type ,
                    Dr_TranData("cbj") = JS_Validation.TABLE_PU
                    Dr_TranData("pend") = "C"                           'pend ,
                    Dr_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)     'bill_no ,
                    Dr_TranData("chq_sele") = 0                             'chq_settled ,
                    Dr_TranData("cr_amt") = 0                  'cr_amt ,
                    Dr_TranData("db_amt") = 0                  'pend_amt ,
                    Dr_TranData("chq_code") = 0                              'oh_tr_code ,
                    Dr_TranData("cb_ent") = 0                            'oh_ent_no ,
                    Dr_TranData("tik_un") = 0       '-------------------- OK Script ping
                    Dt_TranData.Rows.Add(Dr_TranData)
                End If

            Catch ex As Exception
                ' A failure while building ledger rows returns 0 before any save, the same as the
                ' two earlier blocks.
                MsgBox(ex.Message)
                Return 0
            End Try
        End If

        ' Passed ByRef; SaveFinal_ROLL sets it to True only when its transaction fails.
        Dim v_HasError As Boolean = False

        ' Dt_Tmp was set to Nothing above, so the temporary-data argument arrives empty.
        ' Dt_DetailTable or Dt_TranData may also be Nothing, as noted where they are declared.
        SaveFinal_ROLL(Dtline, Dt_DetailTable, Dt_TranData, P_Dgv, Dt_Tmp, EntNo, P_BtnClick, v_HasError)

        If v_HasError = False Then
            ' 1 means the transaction committed. A failed commit attempt falls through to the 0
            ' below, after SaveFinal_ROLL has already shown its message.
            Return 1
        End If

        Return 0
    End Function
    '
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_Dgv, ByVal P_Tmp_Data_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)
        ' Writes the three tables prepared by SaveData_ROLL inside one transaction. Parameters are
        ' untyped, so P_BtnClick = 2 (edit) and T_Net_Tot from the same instance decide which
        ' steps run. Errors are reported through p_HasError and a message box, not thrown.
        Dim sSQL As String = All_sSQL_Strg
        Dim objConn As New SqlConnection(sSQL)
        Dim dataPrd As New SqlDataAdapter
        Dim commandBuiderPrd As New SqlCommandBuilder

        Dim Transaction As SqlTransaction
        Dim grdCommand As SqlCommand = objConn.CreateCommand

        ' The connection is opened before the transaction starts; every command below has to run
        ' inside that transaction.
        objConn.Open()
        Transaction = objConn.BeginTransaction()

        Try
            ' A command on a connection with an open transaction must be given that transaction,
            ' or SqlClient refuses to run it.
            grdCommand.Transaction = Transaction
            grdCommand.CommandType = CommandType.Text

            '*************************** Save Table T_Sales ******************************
            grdCommand.CommandText = "select * from " & TABLE_NAME & ""
            ' The adapter's select command only tells the command builder which table and columns
            ' to target; Update does not run a select here.
            dataPrd = New SqlDataAdapter(grdCommand)
            ' The builder derives the INSERT and UPDATE commands from "select *". Generating
            ' UPDATE statements needs the table to expose a primary key.
            commandBuiderPrd = New SqlCommandBuilder(dataPrd)
            ' Sends only changed rows: a new bill's Added row becomes an INSERT, and an edited
            ' bill's Modified row becomes an UPDATE.
            dataPrd.Update(P_Dt_Main_Table)
            If P_BtnClick = 2 Then
                ' On edit, all ledger rows for this entry with sp_type "1SL" are removed before
                ' the new set is inserted, so re-saving replaces the postings rather than
                ' duplicating them. This runs even when T_Net_Tot is 0, in which case the entry is
                ' left with no ledger rows.
                grdCommand.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type = '" & TABLE_SPTYPE & "'"
                grdCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
                grdCommand.ExecuteNonQuery()
                ' The same command object is reused. Without clearing, the later item delete would
                ' add a second @ent_no parameter and fail.
                grdCommand.Parameters.Clear()
            End If
            '********************* Save Table T_TranData ************************
            If T_Net_Tot <> 0 Then
                grdCommand.CommandType = CommandType.Text
                grdCommand.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
                dataPrd = New SqlDataAdapter(grdCommand)
                commandBuiderPrd = New SqlCommandBuilder(dataPrd)
                ' All ledger rows were newly created, so each becomes an INSERT.
                dataPrd.Update(P_Dt_TranData_Table)
            End If

            '*********************** Save Table T_SL_ItemDtl *************************
            If P_BtnClick = 2 Then
                ' On edit, the entry's item rows are deleted and then re-inserted from the grid,
                ' which is why item line numbers are rebuilt on every save.
                grdCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                grdCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
                grdCommand.ExecuteNonQuery()
                grdCommand.Parameters.Clear()
            End If
            grdCommand.CommandText = "select * from " & TABLE_NAME_DTL & ""
            dataPrd = New SqlDataAdapter(grdCommand)
            commandBuiderPrd = New SqlCommandBuilder(dataPrd)
            ' Inserts every item row built from the grid.
            dataPrd.Update(P_Dt_Detail_Table)

            ' Header, ledger and item changes become visible together only at this point.
            Transaction.Commit()
        Catch ex As Exception
            ' Any failure in the steps above undoes all of them, including the deletes done for an
            ' edit.
            Transaction.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' The connection is closed whether the transaction committed or rolled back.
            If Not (objConn Is Nothing) Then
                objConn.Close()
                objConn = Nothing
            End If
        End Try
    End Sub
    '
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer
        ' Removes one entry's item rows, its "1SL" ledger rows and its header row, all or nothing.
        ' Returns 1 on commit and 0 on any failure, without showing a message. Ledger rows with
        ' the same ent_no but another sp_type are kept.
        Dim sSQL As String = All_sSQL_Strg
        Dim objConn As New SqlConnection(sSQL)
        Dim dataPrd As New SqlDataAdapter
        Dim commandBuiderPrd As New SqlCommandBuilder

        Dim Transaction As SqlTransaction
        Dim grdCommand As SqlCommand = objConn.CreateCommand

        objConn.Open()
        Transaction = objConn.BeginTransaction()

        Try
            grdCommand.Transaction = Transaction
            ' Added once and reused by all three deletes, since only CommandText changes between
            ' them.
            grdCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
            '******************************** Save Table Stock Item ******************************

            grdCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
            ' Item rows for the entry go first.
            grdCommand.ExecuteNonQuery()

            '******************************** Save Table Stock Item ******************************

            grdCommand.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type='" & TABLE_SPTYPE & "'"
            ' The sp_type filter limits this delete to postings made by this module.
            grdCommand.ExecuteNonQuery()

            grdCommand.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
            ' The header row is deleted last.
            grdCommand.ExecuteNonQuery()
            Transaction.Commit()
            ' Return values match the save path: 1 success, 0 failure.
            Return 1
        Catch ex As Exception
            Transaction.Rollback()
            ' A rollback leaves all three tables as they were before the call.
            Return 0
        Finally
            If Not (objConn Is Nothing) Then
                objConn.Close()
                objConn = Nothing
            End If
        End Try
    End Function
End Class
End Namespace
