' Loads and saves sales entries that span four tables: a header row in T_SALES, item lines in
' T_SL_ITEM, quantity lines in T_SL_DT, and two balancing ledger rows in the TranData table.
' GetDataObj maps the first row of a query onto an Obj_T_Sales. SaveData_ROLL builds in-memory
' DataTables from that object, the item grid and a named quantity table, then passes them to
' SaveFinal_ROLL, which writes everything inside one SQL transaction. For edits, old child rows
' are deleted before their replacements are inserted. Saving marks the referenced I_SL_CH_IT rows
' with stock_cp 'C', and DataDelete_ROLL removes the same rows and sets those flags back to 'P'.
Imports EltaNex
Imports SybeLor.LibAlveZo.BusinessLogic
Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.DataAccessLogic
Imports SybeLor.LibAlveZo.Utils
Imports Js_DataGridView


Namespace BusinessLogic

Public Class BLogic_T_SalesPurchase

    ''' <summary>
    ''' Only GetDataObj reads through this instance; SaveData_ROLL creates its own DataAccess for
    ''' each save.
    ''' </summary>
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "T_SALES" 'PUT TABLE NAME HERE
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_SL_ITEM" 'PUT TABLE NAME HERE
    Private Shared ReadOnly TABLE_NAME_DTL_QTY As String = "T_SL_DT" 'PUT TABLE NAME HERE
    ''' <summary>
    ''' Stored in sp_type so that TranData deletes and the t_cash_rpd lookup only touch rows
    ''' belonging to this kind of entry.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1SL"
    ''' <summary>
    ''' Stamped into TR_TYPE on every item line and on both TranData rows.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "SL"

    'Constructor
    Public Sub New()
        Obj_DataAccess = New DataAccess()
    End Sub


    ''' <summary>
    ''' Runs the caller's query and copies only the first returned row, or returns Nothing when the
    ''' query finds no rows. Besides the header columns, the query must also return the lookup
    ''' columns book, p_name, d_name, b_name, st_name, trns_name and type, because the DataRow
    ''' indexer throws when a column is missing.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Sales

        Dim P_dt As New DataTable

        P_dt = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query) 'execute query        

        Dim Obj_Item As New Obj_T_Sales


        If P_dt.Rows.Count > 0 Then 'validate dt

            ' Val reads only the leading number in the text, so an empty or DBNull field (whose
            ' ToString is "") becomes 0, and "12abc" becomes 12.
            Obj_Item.T_ENT_NO = Val(P_dt.Rows(0)("ent_no").ToString)
            Obj_Item.T_CO_PATH = P_dt.Rows(0)("co_path").ToString
            Obj_Item.T_TR_CODE = Val(P_dt.Rows(0)("tr_code").ToString)
            Obj_Item.T_SRAL_NO = Val(P_dt.Rows(0)("sral_no").ToString)
            Obj_Item.T_BILL_NO = Val(P_dt.Rows(0)("bill_no").ToString)
            Obj_Item.T_CBILL_NO = P_dt.Rows(0)("cbill_no").ToString
            Obj_Item.T_NCBILL_NO = P_dt.Rows(0)("ncbill_no").ToString
            Obj_Item.T_BILL_DATE = P_dt.Rows(0)("bill_date").ToString
            Obj_Item.T_CHLN_NO = P_dt.Rows(0)("chln_no").ToString
            Obj_Item.T_CCHLN_NO = P_dt.Rows(0)("cchln_no").ToString
            Obj_Item.T_NCCHLN_NO = P_dt.Rows(0)("ncchln_no").ToString
            Obj_Item.T_CHLN_DATE = P_dt.Rows(0)("chln_date").ToString
            Obj_Item.T_ORD_NO = P_dt.Rows(0)("ord_no").ToString
            Obj_Item.T_ORD_DATE = P_dt.Rows(0)("ord_date").ToString
            Obj_Item.T_LOT_NO = P_dt.Rows(0)("lot_no").ToString
            Obj_Item.T_DL_CODE = Val(P_dt.Rows(0)("dl_code").ToString)
            Obj_Item.T_AC_CODE = Val(P_dt.Rows(0)("ac_code").ToString)
            Obj_Item.T_BR_CODE = Val(P_dt.Rows(0)("br_code").ToString)
            Obj_Item.T_TRNS_CODE = Val(P_dt.Rows(0)("trns_code").ToString)
            Obj_Item.T_ST_CODE = Val(P_dt.Rows(0)("st_code").ToString)
            Obj_Item.T_TY_CODE = Val(P_dt.Rows(0)("ty_code").ToString)
            Obj_Item.T_HASTE = P_dt.Rows(0)("haste").ToString
            Obj_Item.T_TO_PCS = Val(P_dt.Rows(0)("to_pcs").ToString)
            Obj_Item.T_TO_QTY = Val(P_dt.Rows(0)("to_qty").ToString)
            Obj_Item.T_TO_QTY1 = Val(P_dt.Rows(0)("to_qty1").ToString)
            Obj_Item.T_TO_KGS = Val(P_dt.Rows(0)("to_kgs").ToString)
            Obj_Item.T_SUB_TOT = Val(P_dt.Rows(0)("sub_tot").ToString)
            Obj_Item.T_NET_TOT = Val(P_dt.Rows(0)("net_tot").ToString)
            Obj_Item.T_ROUND_OFF = Val(P_dt.Rows(0)("round_off").ToString)
            Obj_Item.T_LR_NO = P_dt.Rows(0)("lr_no").ToString
            Obj_Item.T_LR_DATE = P_dt.Rows(0)("lr_date").ToString
            Obj_Item.T_WEIGHT = Val(P_dt.Rows(0)("weight").ToString)
            Obj_Item.T_FREIGHT = Val(P_dt.Rows(0)("freight").ToString)
            Obj_Item.T_DUE_DAYS = Val(P_dt.Rows(0)("due_days").ToString)
            Obj_Item.T_DUE_DATE = P_dt.Rows(0)("due_date").ToString
            Obj_Item.T_STATUS = P_dt.Rows(0)("status").ToString
            Obj_Item.T_REMARK_1 = P_dt.Rows(0)("remark_1").ToString
            Obj_Item.T_REMARK_2 = P_dt.Rows(0)("remark_2").ToString
            Obj_Item.T_PER_1 = Val(P_dt.Rows(0)("per_1").ToString)
            Obj_Item.T_AMT_1 = Val(P_dt.Rows(0)("amt_1").ToString)
            Obj_Item.T_PER_2 = Val(P_dt.Rows(0)("per_2").ToString)
            Obj_Item.T_AMT_2 = Val(P_dt.Rows(0)("amt_2").ToString)
            Obj_Item.T_PER_3 = Val(P_dt.Rows(0)("per_3").ToString)
            Obj_Item.T_AMT_3 = Val(P_dt.Rows(0)("amt_3").ToString)
            Obj_Item.T_PER_4 = Val(P_dt.Rows(0)("per_4").ToString)
            Obj_Item.T_AMT_4 = Val(P_dt.Rows(0)("amt_4").ToString)
            Obj_Item.T_PER_5 = Val(P_dt.Rows(0)("per_5").ToString)
            Obj_Item.T_AMT_5 = Val(P_dt.Rows(0)("amt_5").ToString)
            Obj_Item.T_PER_6 = Val(P_dt.Rows(0)("per_6").ToString)
            Obj_Item.T_AMT_6 = Val(P_dt.Rows(0)("amt_6").ToString)
            Obj_Item.T_AL_HEAD1 = P_dt.Rows(0)("al_head1").ToString
            Obj_Item.T_AL_HEAD2 = P_dt.Rows(0)("al_head2").ToString
            Obj_Item.T_SGC = P_dt.Rows(0)("sgc").ToString
            Obj_Item.T_SEND_ENTNO = Val(P_dt.Rows(0)("send_entno").ToString)
            Obj_Item.T_T_ADD = Val(P_dt.Rows(0)("t_add").ToString)
            Obj_Item.T_T_LESS = Val(P_dt.Rows(0)("t_less").ToString)
            Obj_Item.T_PM_1 = P_dt.Rows(0)("pm_1").ToString
            Obj_Item.T_PM_2 = P_dt.Rows(0)("pm_2").ToString
            Obj_Item.T_PM_3 = P_dt.Rows(0)("pm_3").ToString
            Obj_Item.T_PM_4 = P_dt.Rows(0)("pm_4").ToString
            Obj_Item.T_PM_5 = P_dt.Rows(0)("pm_5").ToString
            Obj_Item.T_PM_6 = P_dt.Rows(0)("pm_6").ToString
            Obj_Item.T_BOOK_NO = Val(P_dt.Rows(0)("book_no").ToString)
            Obj_Item.T_PM_7 = P_dt.Rows(0)("pm_7").ToString
            Obj_Item.T_PER_7 = Val(P_dt.Rows(0)("per_7").ToString)
            Obj_Item.T_AMT_7 = Val(P_dt.Rows(0)("amt_7").ToString)
            Obj_Item.T_PRINT_COPY = Val(P_dt.Rows(0)("print_copy").ToString)
            Obj_Item.T_OPEN_CLOSE = P_dt.Rows(0)("open_close").ToString
            Obj_Item.T_DOLLAR_RATE = P_dt.Rows(0)("dollar_rate").ToString

            '---------------------------------------------------------------------------------------
            Obj_Item.T_BOOK_NAME = P_dt.Rows(0)("book").ToString
            Obj_Item.T_AC_NAME = P_dt.Rows(0)("p_name").ToString
            Obj_Item.T_DL_NAME = P_dt.Rows(0)("d_name").ToString
            Obj_Item.T_BR_NAME = P_dt.Rows(0)("b_name").ToString
            Obj_Item.T_ST_NAME = P_dt.Rows(0)("st_name").ToString
            Obj_Item.T_TRNS_NAME = P_dt.Rows(0)("trns_name").ToString
            Obj_Item.T_TYPE_NAME = P_dt.Rows(0)("type").ToString

        Else
            ' Returning Nothing tells the caller that no entry matched, so it should not be given
            ' a half-filled object.
            Obj_Item = Nothing
        End If

        Return Obj_Item

    End Function

    ''' <summary>
    ''' Returns 1 when all tables are saved, 0 after any error (shown in a MsgBox), and -1 when the
    ''' entry being edited no longer exists. Nothing reaches the database until SaveFinal_ROLL runs,
    ''' so any early return of 0 or -1 leaves the stored data unchanged.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Sales, ByVal P_Dgv As Js1_DataGridView, ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_sl_detail_tbl As String) As Integer

        ' This value is replaced on every path that gets past the first Try, before any child row
        ' uses it.
        Dim P_Main_Entno As Integer = 999999
        Dim P_dt, P_dt_Detail, P_dt_TranData, P_Dt_Qty_Detail As DataTable
        P_dt = Nothing
        Dim P_dr As DataRow
        Dim Obj_DataAccess_Item As DataAccess = Nothing : Obj_DataAccess_Item = New DataAccess()

        Dim NCBILL_NO As String
        Dim BILL_DATE As String
        Dim SGC As String
        'Sales Main Table
        Try
            ' A nonzero entry number means an edit. The existing row is loaded, so the data
            ' adapter later sends an UPDATE. Zero means a new entry, so an empty row from the
            ' table schema is used and later sent as an INSERT.
            If objAddress.T_ENT_NO <> 0 Then
                P_Main_Entno = objAddress.T_ENT_NO
                P_dt = Obj_DataAccess_Item.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)

                ' The entry was removed since it was loaded, so the edit stops before building any
                ' child rows.
                If (P_dt Is Nothing OrElse P_dt.Rows.Count = 0) Then Return -1 'This unique id have already been deleted, 
                P_dr = P_dt.Rows(0)
            Else
                P_dt = Obj_DataAccess_Item.GetSchema(TABLE_NAME)
                P_dr = P_dt.NewRow
            End If
            Dim P_lgc_TrCode As Integer = objAddress.T_TR_CODE
            ' These are copied now because every item line repeats the header's bill number, bill
            ' date and SGC.
            NCBILL_NO = objAddress.T_NCBILL_NO
            BILL_DATE = objAddress.T_BILL_DATE
            SGC = objAddress.T_SGC
            'Filling with Data
            P_dr("CO_PATH") = ccc_co_path
            ' For a new entry this writes 0 first. The real number is assigned in the block below.
            P_dr("ENT_NO") = objAddress.T_ENT_NO
            P_dr("TR_CODE") = objAddress.T_TR_CODE
            P_dr("BOOK_NO") = objAddress.T_BOOK_NO
            P_dr("SRAL_NO") = objAddress.T_SRAL_NO
            P_dr("BILL_NO") = objAddress.T_BILL_NO
            P_dr("CBILL_NO") = objAddress.T_CBILL_NO
            P_dr("NCBILL_NO") = objAddress.T_NCBILL_NO
            P_dr("BILL_DATE") = objAddress.T_BILL_DATE
            P_dr("CHLN_NO") = objAddress.T_CHLN_NO
            P_dr("CCHLN_NO") = objAddress.T_CCHLN_NO
            P_dr("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            P_dr("CHLN_DATE") = objAddress.T_CHLN_DATE
            P_dr("ORD_NO") = objAddress.T_ORD_NO
            P_dr("ORD_DATE") = objAddress.T_ORD_DATE
            P_dr("LOT_NO") = objAddress.T_LOT_NO
            P_dr("DL_CODE") = objAddress.T_DL_CODE
            P_dr("AC_CODE") = objAddress.T_AC_CODE
            P_dr("BR_CODE") = objAddress.T_BR_CODE
            P_dr("TRNS_CODE") = objAddress.T_TRNS_CODE
            P_dr("ST_CODE") = objAddress.T_ST_CODE
            P_dr("TY_CODE") = objAddress.T_TY_CODE
            P_dr("HASTE") = objAddress.T_HASTE
            P_dr("TO_PCS") = objAddress.T_TO_PCS
            P_dr("TO_QTY") = objAddress.T_TO_QTY
            P_dr("TO_QTY1") = objAddress.T_TO_QTY1
            P_dr("TO_KGS") = objAddress.T_TO_KGS
            P_dr("SUB_TOT") = objAddress.T_SUB_TOT
            P_dr("NET_TOT") = objAddress.T_NET_TOT
            P_dr("ROUND_OFF") = objAddress.T_ROUND_OFF
            P_dr("LR_NO") = objAddress.T_LR_NO
            P_dr("LR_DATE") = objAddress.T_LR_DATE
            P_dr("WEIGHT") = objAddress.T_WEIGHT
            P_dr("FREIGHT") = objAddress.T_FREIGHT
            P_dr("DUE_DAYS") = objAddress.T_DUE_DAYS
            P_dr("DUE_DATE") = objAddress.T_DUE_DATE
            P_dr("STATUS") = objAddress.T_STATUS
            P_dr("REMARK_1") = objAddress.T_REMARK_1
            P_dr("REMARK_2") = objAddress.T_REMARK_2
            P_dr("PER_1") = objAddress.T_PER_1
            P_dr("AMT_1") = objAddress.T_AMT_1
            P_dr("PER_2") = objAddress.T_PER_2
            P_dr("AMT_2") = objAddress.T_AMT_2
            P_dr("PER_3") = objAddress.T_PER_3
            P_dr("AMT_3") = objAddress.T_AMT_3
            P_dr("PER_4") = objAddress.T_PER_4
            P_dr("AMT_4") = objAddress.T_AMT_4
            P_dr("PER_5") = objAddress.T_PER_5
            P_dr("AMT_5") = objAddress.T_AMT_5
            P_dr("PER_6") = objAddress.T_PER_6
            P_dr("AMT_6") = objAddress.T_AMT_6
            P_dr("AL_HEAD1") = objAddress.T_AL_HEAD1
            P_dr("AL_HEAD2") = objAddress.T_AL_HEAD2
            P_dr("SGC") = objAddress.T_SGC
            P_dr("SEND_ENTNO") = objAddress.T_SEND_ENTNO
            P_dr("T_ADD") = objAddress.T_T_ADD
            P_dr("T_LESS") = objAddress.T_T_LESS
            P_dr("PM_1") = objAddress.T_PM_1
            P_dr("PM_2") = objAddress.T_PM_2
            P_dr("PM_3") = objAddress.T_PM_3
            P_dr("PM_4") = objAddress.T_PM_4
            P_dr("PM_5") = objAddress.T_PM_5
            P_dr("PM_6") = objAddress.T_PM_6
            P_dr("PM_7") = objAddress.T_PM_7
            P_dr("PER_7") = objAddress.T_PER_7
            P_dr("AMT_7") = objAddress.T_AMT_7
            P_dr("PRINT_COPY") = objAddress.T_PRINT_COPY
            P_dr("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            P_dr("DOLLAR_RATE") = objAddress.T_DOLLAR_RATE
            'If ENTNO Zero Then It is New Row Then Generating new Entno
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = Obj_DataAccess_Item.GetMaxID(TABLE_NAME, "ENT_NO")
                P_dr("ENT_NO") = (objAddress.T_ENT_NO + 1)
                P_Main_Entno = objAddress.T_ENT_NO + 1
                ' Only a new row needs adding. An edited row already belongs to P_dt, and changing
                ' its fields marks it Modified.
                P_dt.Rows.Add(P_dr)
            Else
                P_Main_Entno = objAddress.T_ENT_NO
            End If
        Catch ex As Exception
            ' Each stage reports its own exception and returns 0 without having written anything.
            MsgBox(ex.Message)
            Return 0
        End Try

        'Sales Detail Table Grid Data
        Dim Obj_DataAccess As New Obj_T_Sl_Item
        P_dt_Detail = Nothing
        Try
            ' The last grid row is left out, so the loop uses Count - 2 as the last index. With 6
            ' grid rows, indexes 0 to 4 give five item lines. With one row or none, the loop never
            ' runs and P_dt_Detail stays Nothing.
            Dim totalRows As Integer = P_Dgv.Rows.Count - 2  'Excluding account row from the grid
            For TableCount As Integer = 0 To totalRows
                ' The schema is fetched only on the first pass, so every item line is added to the
                ' same table.
                If TableCount = 0 Then P_dt_Detail = Obj_DataAccess_Item.GetSchema(TABLE_NAME_DTL)
                'Defining DataRow
                Dim P_dr_Detail As DataRow
                P_dr_Detail = P_dt_Detail.NewRow
                P_dr_Detail("CO_PATH") = ccc_co_path
                P_dr_Detail("ENT_NO") = P_Main_Entno
                ' Line numbers are 1-based and follow grid order. An edit deletes the old lines
                ' first, so numbering always restarts at 1.
                P_dr_Detail("SR_NO") = TableCount + 1
                P_dr_Detail("TR_TYPE") = TABLE_TRTYPE
                P_dr_Detail("TR_CODE") = objAddress.T_TR_CODE
                P_dr_Detail("NCBILL_NO") = NCBILL_NO.ToString
                P_dr_Detail("BILL_DATE") = BILL_DATE.ToString
                P_dr_Detail("SGC") = SGC.ToString

                ' Code and remark cells are copied as raw cell values. The numeric cells below go
                ' through Val, so blank or non-numeric text is stored as 0.
                P_dr_Detail("ITEM_CODE") = P_Dgv.Item("col_item_cd", TableCount).Value
                P_dr_Detail("IT_DISC1") = P_Dgv.Item("col_rem1", TableCount).Value
                P_dr_Detail("IT_DISC2") = P_Dgv.Item("col_rem2", TableCount).Value
                P_dr_Detail("IT_DISC3") = P_Dgv.Item("col_rem3", TableCount).Value
                P_dr_Detail("IT_DISC4") = P_Dgv.Item("col_rem4", TableCount).Value
                P_dr_Detail("IT_DISC5") = P_Dgv.Item("col_rem5", TableCount).Value
                P_dr_Detail("IT_DISC6") = P_Dgv.Item("col_rem6", TableCount).Value
                P_dr_Detail("IT_FLD") = Val(P_Dgv.Item("col_fold", TableCount).Value)
                P_dr_Detail("IT_CUT") = Val(P_Dgv.Item("col_cut", TableCount).Value)


                P_dr_Detail("IT_PCS") = Val(P_Dgv.Item("col_pcs", TableCount).Value)
                P_dr_Detail("IT_QTY") = Val(P_Dgv.Item("col_qty", TableCount).Value)
                P_dr_Detail("IT_QTY1") = Val(P_Dgv.Item("col_qty1", TableCount).Value)
                P_dr_Detail("IT_KGS") = Val(P_Dgv.Item("col_kgs", TableCount).Value)
                P_dr_Detail("IT_MRP") = Val(P_Dgv.Item("col_mrp", TableCount).Value)
                P_dr_Detail("IT_RATE") = Val(P_Dgv.Item("col_rate", TableCount).Value)
                P_dr_Detail("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", TableCount).Value)
                P_dr_Detail("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", TableCount).Value)
                P_dr_Detail("DISC_PER1") = Val(P_Dgv.Item("col_adls_p1", TableCount).Value)
                P_dr_Detail("DISC_AMT1") = Val(P_Dgv.Item("col_adls_a1", TableCount).Value)
                P_dr_Detail("DISC_PER2") = Val(P_Dgv.Item("col_adls_p2", TableCount).Value)
                P_dr_Detail("DISC_AMT2") = Val(P_Dgv.Item("col_adls_a2", TableCount).Value)
                ' The third discount has no grid column, so it is always stored as zero.
                P_dr_Detail("DISC_PER3") = 0.0
                P_dr_Detail("DISC_AMT3") = 0.0
                P_dr_Detail("VAT_PER1") = Val(P_Dgv.Item("col_vat_p1", TableCount).Value)
                P_dr_Detail("VAT_AMT1") = Val(P_Dgv.Item("col_vat_a1", TableCount).Value)
                P_dr_Detail("VAT_PER2") = Val(P_Dgv.Item("col_vat_p2", TableCount).Value)
                P_dr_Detail("VAT_AMT2") = Val(P_Dgv.Item("col_vat_a2", TableCount).Value)
                ' A nonzero XX_ENT_NO with XX_SR_NO points at an I_SL_CH_IT row. SaveFinal_ROLL
                ' uses this pair to mark that row's stock_cp as 'C'.
                P_dr_Detail("XX_ENT_NO") = Val(P_Dgv.Item("col_xx_ent_no", TableCount).Value)
                P_dr_Detail("XX_SR_NO") = Val(P_Dgv.Item("col_xx_sr_no", TableCount).Value)
                P_dr_Detail("IT_NET_AMOUNT") = Val(P_Dgv.Item("col_net_amt", TableCount).Value)
                P_dr_Detail("IT_RT_PCS") = Val(P_Dgv.Item("col_rt_pcs", TableCount).Value)
                P_dr_Detail("IT_BL_PCS") = Val(P_Dgv.Item("col_bl_pcs", TableCount).Value)
                P_dr_Detail("FOLD_PER") = Val(P_Dgv.Item("col_fold_per", TableCount).Value)
                P_dr_Detail("FOLD_AMT") = Val(P_Dgv.Item("col_fold_amt", TableCount).Value)
                P_dr_Detail("STOCK_CP") = P_Dgv.Item("col_stock_cp", TableCount).Value

                P_dr_Detail("PU_CODE") = Val(P_Dgv.Item("col_pu_code", TableCount).Value)
                P_dr_Detail("PU_BILLNO") = P_Dgv.Item("col_pu_billno", TableCount).Value
                P_dr_Detail("PU_SRALNO") = P_Dgv.Item("col_pu_sralno", TableCount).Value
                P_dr_Detail("PU_LESSPER1") = Val(P_Dgv.Item("col_pu_lessper1", TableCount).Value)
                P_dr_Detail("PU_LESSAMT1") = Val(P_Dgv.Item("col_pu_lessamt1", TableCount).Value)

                'Adding row data to the table
                P_dt_Detail.Rows.Add(P_dr_Detail)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        'Sales Detail Purchase Qty Grid
        Dim Obj_Detail_Qty As New Obj_T_Sl_Dt
        P_Dt_Qty_Detail = Nothing
        Try
            Dim P_Tbl_DetailQty As New DataTable
            ' Every row of the table named by P_sl_detail_tbl becomes a T_SL_DT line for this
            ' entry. No rows are filtered out, so anything in that table is attached to this
            ' entry.
            P_Tbl_DetailQty = Obj_DataAccess_Item.GetAllRecords(" " & P_sl_detail_tbl & " ")
            ' With an empty source table the loop never runs and P_Dt_Qty_Detail stays Nothing.
            ' SaveFinal_ROLL then skips the insert, but on an edit it still deletes the old
            ' quantity lines.
            Dim totalRows As Integer = P_Tbl_DetailQty.Rows.Count - 1
            'Defining DataRow
            Dim P_Qty_Dr_Detail As DataRow
            For TableCount As Integer = 0 To totalRows
                If TableCount = 0 Then P_Dt_Qty_Detail = Obj_DataAccess_Item.GetSchema(TABLE_NAME_DTL_QTY)
                P_Qty_Dr_Detail = P_Dt_Qty_Detail.NewRow
                P_Qty_Dr_Detail("CO_PATH") = ccc_co_path
                P_Qty_Dr_Detail("ENT_NO") = P_Main_Entno

                P_Qty_Dr_Detail("TR_CODE") = objAddress.T_TR_CODE


                ' Most fields are copied as text and left to the column types to convert. Only
                ' WEIGHT is parsed with Val first.
                P_Qty_Dr_Detail("SR_NO") = P_Tbl_DetailQty.Rows(TableCount)("sr_no").ToString
                P_Qty_Dr_Detail("NO_SR") = P_Tbl_DetailQty.Rows(TableCount)("no_sr").ToString
                P_Qty_Dr_Detail("QTY") = P_Tbl_DetailQty.Rows(TableCount)("qty").ToString
                P_Qty_Dr_Detail("REMARK_1") = P_Tbl_DetailQty.Rows(TableCount)("remark_1").ToString
                P_Qty_Dr_Detail("ITEM_CODE") = P_Tbl_DetailQty.Rows(TableCount)("item_code").ToString
                P_Qty_Dr_Detail("IT_CUT") = P_Tbl_DetailQty.Rows(TableCount)("it_cut").ToString
                P_Qty_Dr_Detail("IT_DT_PCS") = P_Tbl_DetailQty.Rows(TableCount)("IT_DT_PCS").ToString
                P_Qty_Dr_Detail("IT_DT_NETQTY") = P_Tbl_DetailQty.Rows(TableCount)("IT_DT_NETQTY").ToString
                P_Qty_Dr_Detail("WEIGHT") = Val(P_Tbl_DetailQty.Rows(TableCount)("WEIGHT").ToString)
                'Adding row data to the table
                P_Dt_Qty_Detail.Rows.Add(P_Qty_Dr_Detail)
            Next
            P_Tbl_DetailQty = Nothing
            P_Qty_Dr_Detail = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ' The first TranData row gets pend = "P" unless the amount already adjusted against this
        ' entry equals its net total, in which case it gets "C".
        Dim FLAG_CLOSE_PEND As String = "P"

        Dim P_Dt_Rec As New DataTable
        ' An aggregate with no GROUP BY always returns one row. If no t_cash_rpd rows match, the
        ' sum is NULL, whose text is "", and Val gives 0. For example, net 1000 against
        ' adjustments of 1050 and discounts of 50 gives 1000, which matches and yields "C".
        P_Dt_Rec = Obj_DataAccess_Item.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path='" & ccc_co_path & "' and " _
                                          & "sp_type = '" & TABLE_SPTYPE & "' and xx_ent = " & P_Main_Entno & " and new='N'", Nothing)
        If P_Dt_Rec.Rows.Count > 0 Then
            If CDbl(objAddress.T_NET_TOT) = Val(P_Dt_Rec.Rows(0)("Adjust_Amt").ToString) Then FLAG_CLOSE_PEND = "C"
        End If
        P_Dt_Rec = Nothing


        'Sales TranData Entry Table Data
        P_dt_TranData = Nothing
        Try
            ' Two TranData rows are built. Row 0 debits AC_CODE with the net total and carries the
            ' pend flag. Row 1 credits the same amount with tr_code and ac_code swapped. With a
            ' net total of 1000, the rows are dr 1000 / cr 0 and dr 0 / cr 1000, so they balance.
            P_dt_TranData = Obj_DataAccess_Item.GetSchema(JS_Validation.TABLE_TRANDATA)
            'Defining DataRow for party
            Dim P_dr_TranData As DataRow
            P_dr_TranData = P_dt_TranData.NewRow
            P_dr_TranData("co_path") = ccc_co_path
            P_dr_TranData("ent_no") = P_Main_Entno
            ' The ledger date is the bill date, not a separate entry date.
            P_dr_TranData("ent_date") = objAddress.T_BILL_DATE
            P_dr_TranData("tr_type") = TABLE_TRTYPE
            P_dr_TranData("sr_no") = 0
            P_dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO
            P_dr_TranData("tr_code") = objAddress.T_TR_CODE
            P_dr_TranData("ac_code") = objAddress.T_AC_CODE
            P_dr_TranData("dr_amount") = objAddress.T_NET_TOT
            P_dr_TranData("cr_amount") = 0.0
            P_dr_TranData("remark_1") = objAddress.T_REMARK_1
            P_dr_TranData("remark_2") = ""
            P_dr_TranData("sp_type") = TABLE_SPTYPE
            P_dr_TranData("cbj") = JS_Validation.TABLE_SL
            P_dr_TranData("pend") = FLAG_CLOSE_PEND
            P_dr_TranData("bill_no") = objAddress.T_BILL_NO
            P_dr_TranData("chq_sele") = 0
            P_dr_TranData("cr_amt") = 0
            P_dr_TranData("db_amt") = 0
            P_dr_TranData("chq_code") = 0
            P_dr_TranData("cb_ent") = 0
            P_dr_TranData("tik_un") = 0
            'Adding row data to the table
            P_dt_TranData.Rows.Add(P_dr_TranData)

            P_dr_TranData = P_dt_TranData.NewRow
            P_dr_TranData("co_path") = ccc_co_path
            P_dr_TranData("ent_no") = P_Main_Entno
            P_dr_TranData("ent_date") = objAddress.T_BILL_DATE
            P_dr_TranData("tr_type") = TABLE_TRTYPE
            P_dr_TranData("sr_no") = 1
            P_dr_TranData("ncbill_no") = objAddress.T_NCBILL_NO
            ' Swapping the two codes makes each row name the other side of the posting as its
            ' counterpart account.
            P_dr_TranData("tr_code") = objAddress.T_AC_CODE
            P_dr_TranData("ac_code") = objAddress.T_TR_CODE

            P_dr_TranData("dr_amount") = 0.0
            P_dr_TranData("cr_amount") = objAddress.T_NET_TOT
            P_dr_TranData("remark_1") = objAddress.T_REMARK_1
            P_dr_TranData("remark_2") = ""
            P_dr_TranData("sp_type") = TABLE_SPTYPE
            P_dr_TranData("cbj") = JS_Validation.TABLE_SL
            ' Only the debit row carries the close/pending flag. The credit row is left blank.
            P_dr_TranData("pend") = ""
            P_dr_TranData("bill_no") = objAddress.T_BILL_NO
            P_dr_TranData("chq_sele") = 0
            P_dr_TranData("cr_amt") = 0
            P_dr_TranData("db_amt") = 0
            P_dr_TranData("chq_code") = 0
            P_dr_TranData("cb_ent") = 0
            P_dr_TranData("tik_un") = 0

            'Adding row data to the table
            P_dt_TranData.Rows.Add(P_dr_TranData)

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try


        'Defining Saving 
        Dim Sub_HasError As Boolean = False

        ' All database writes happen here. Sub_HasError is passed ByRef and comes back True only
        ' if the transaction was rolled back.
        SaveFinal_ROLL(P_dt, P_dt_Detail, P_dt_TranData, P_Dgv, P_Dt_Rec, P_Main_Entno, P_BtnClick, Sub_HasError, P_Dt_Qty_Detail)

        If (Sub_HasError = False) Then
            Return 1 ' When data saved Successfully then return 1
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Writes in this order: header, then TranData, item lines and quantity lines, each preceded by
    ''' a delete of the old rows when P_BtnClick is 2. It then flags the referenced I_SL_CH_IT rows.
    ''' The parameters are untyped. On success p_HasError is never set, so the caller must pass it
    ''' in as False.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_Dgv, ByVal P_Tmp_Data_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError, ByVal P_Dt_Qty_Detail_Table)

        'Premit All Your SQL Statment Here execute as transaction based
        Dim sSQL_Strg As String = All_sSQL_Strg
        ' All_sSQL_Strg provides the connection string. The connection is opened outside the Try,
        ' so an error while opening is not caught here.
        Dim sqlCon As SqlConnection = New SqlConnection(sSQL_Strg)
        Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
        Dim sqlMyCB As SqlCommandBuilder = New SqlCommandBuilder
        Dim sqlTrans As SqlTransaction
        Dim sqlComm As SqlCommand = sqlCon.CreateCommand
        sqlCon.Open()
        sqlTrans = sqlCon.BeginTransaction
        Try
            sqlComm.Transaction = sqlTrans
            ' A single command object is reused for every statement, so this parameter, added only
            ' for edits, stays attached for the rest of the method. It is needed only by the
            ' delete statements.
            If P_BtnClick = 2 Then sqlComm.Parameters.AddWithValue("@ent_no", P_EntNo)

            'Sales Sub(Main) Table

            sqlComm.CommandType = CommandType.Text
            ' SqlCommandBuilder derives INSERT and UPDATE statements from this select. Generating
            ' an UPDATE requires the table to have a primary key or unique column.
            sqlComm.CommandText = "select * from " & TABLE_NAME & ""
            sqlDA = New SqlDataAdapter(sqlComm)
            sqlMyCB = New SqlCommandBuilder(sqlDA)
            ' Added rows are sent as INSERT and Modified rows as UPDATE. For the header this is
            ' either the new entry or the edited one.
            sqlDA.Update(P_Dt_Main_Table)

            'Delete TranData
            If P_BtnClick = 2 Then
                ' The old ledger rows of an edited entry are deleted before the new pair is
                ' inserted, so an edit replaces them instead of duplicating them. The sp_type
                ' filter leaves other entry types with the same number untouched.
                sqlComm.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type = '" & TABLE_SPTYPE & "'"
                sqlComm.ExecuteNonQuery()
            End If

            'End of Sales Sub(Main) Table

            'Sales TranData Table
            sqlComm.CommandType = CommandType.Text
            sqlComm.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
            sqlDA = New SqlDataAdapter(sqlComm)
            sqlMyCB = New SqlCommandBuilder(sqlDA)
            sqlDA.Update(P_Dt_TranData_Table)

            'Delete Detail Table
            If P_BtnClick = 2 Then
                ' The item lines are replaced in the same way as the ledger rows: delete first,
                ' then insert the freshly built set.
                sqlComm.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no" & ""
                sqlComm.ExecuteNonQuery()
            End If
            'End of Sales TranData Table

            'Begin Sales Detail Save Table
            sqlComm.CommandText = "select * from " & TABLE_NAME_DTL & ""
            sqlDA = New SqlDataAdapter(sqlComm)
            sqlMyCB = New SqlCommandBuilder(sqlDA)
            sqlDA.Update(P_Dt_Detail_Table)

            'Delete qty Detail Table
            If P_BtnClick = 2 Then
                sqlComm.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & ccc_co_query & " and ent_no=@ent_no" & ""
                sqlComm.ExecuteNonQuery()
            End If

            ' Skipped when the source table had no rows. The delete above has still cleared any
            ' lines the edited entry had.
            If Not P_Dt_Qty_Detail_Table Is Nothing Then
                'Save Stock details in the Item Stock Table
                sqlComm.CommandType = CommandType.Text
                sqlComm.CommandText = "select * from " & TABLE_NAME_DTL_QTY & ""
                sqlDA = New SqlDataAdapter(sqlComm)
                sqlMyCB = New SqlCommandBuilder(sqlDA)
                sqlDA.Update(P_Dt_Qty_Detail_Table)

            End If

            Dim loop_counter As Integer
            loop_counter = 0

            ' Each saved line that points at an I_SL_CH_IT row marks that row's stock_cp as 'C'.
            ' The key values go through Val, so only numbers are placed into the statement.
            For loop_counter = 0 To P_Dt_Detail_Table.Rows.Count - 1
                If Val(P_Dt_Detail_Table.Rows(loop_counter)("xx_ent_no").ToString) <> 0 Then
                    sqlComm.CommandText = "UPDATE I_SL_CH_IT set stock_cp='C' where " & ccc_co_query & " and ent_no=" & Val(P_Dt_Detail_Table.Rows(loop_counter)("xx_ent_no").ToString) & " and sr_no= " & Val(P_Dt_Detail_Table.Rows(loop_counter)("xx_sr_no").ToString) & ""
                    sqlComm.ExecuteNonQuery()
                End If
            Next


            'End of Sales sub Table

            'Get All Entry Into the Database
            sqlTrans.Commit()

        Catch ex As Exception
            'Error In Transaction, Rollback Transaction
            sqlTrans.Rollback()
            ' The rollback undoes every step, including the header write, so a failure leaves the
            ' entry exactly as it was before the save.
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' The Finally block closes the connection whether the transaction was committed or
            ' rolled back.
            If Not sqlCon Is Nothing Then sqlCon.Close() : sqlCon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes an entry in one transaction and returns 1 on success or 0 after a rollback. Unlike
    ''' the save path, it shows no message on error. Child tables are deleted before the header, and
    ''' then the I_SL_CH_IT rows referenced in the grid are set back to stock_cp 'P'.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer

        'Premit All Your SQL Statment Here execute as transaction based

        Dim sSQL_Strg As String = All_sSQL_Strg
        Dim sqlCon As SqlConnection = New SqlConnection(sSQL_Strg)
        Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
        Dim sqlMyCB As SqlCommandBuilder = New SqlCommandBuilder
        Dim sqlTrans As SqlTransaction
        Dim sqlComm As SqlCommand = sqlCon.CreateCommand
        sqlCon.Open()

        sqlTrans = sqlCon.BeginTransaction

        Try
            sqlComm.Transaction = sqlTrans
            ' Every delete below reuses this one parameter, so all four tables are matched on the
            ' same entry number.
            sqlComm.Parameters.AddWithValue("@ent_no", P_EntNo)
            sqlComm.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & ccc_co_query & " and ent_no=@ent_no" & ""
            sqlComm.ExecuteNonQuery()

            sqlComm.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no" & ""
            sqlComm.ExecuteNonQuery()

            ' As in the save path, sp_type limits the TranData delete to this kind of entry.
            sqlComm.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type='" & TABLE_SPTYPE & "'"
            sqlComm.ExecuteNonQuery()

            sqlComm.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no" & ""
            sqlComm.ExecuteNonQuery()

            Dim loop_counter As Integer
            loop_counter = 0
            ' The loop skips the last grid row, using the same bounds as SaveData_ROLL, so it
            ' resets exactly the rows the save had flagged from this grid.
            For loop_counter = 0 To P_Dgv.Rows.Count - 2
                If Val(P_Dgv.Item("col_xx_ent_no", loop_counter).Value.ToString) <> 0 Then
                    sqlComm.CommandText = "UPDATE I_SL_CH_IT set stock_cp='P' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("col_xx_ent_no", loop_counter).Value.ToString) & " and sr_no= " & Val(P_Dgv.Item("col_xx_sr_no", loop_counter).Value.ToString) & ""
                    sqlComm.ExecuteNonQuery()
                End If
            Next

            sqlTrans.Commit()
            Return 1
        Catch ex As Exception
            'Error In Transaction, Rollback Transaction
            sqlTrans.Rollback()
            ' Any failed statement rolls back every delete and flag reset, so the entry stays
            ' whole, and the caller only receives 0.
            Return 0
        Finally
            If Not sqlCon Is Nothing Then sqlCon.Close() : sqlCon = Nothing
        End Try
    End Function
End Class
End Namespace
