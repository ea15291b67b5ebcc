' Reads and writes sales bills: one header row in T_SALES, its item lines, per-item quantity
' breakdowns, outward send lines and the ledger rows the bill posts. GetDataObj maps one query row
' into an Obj_T_Sales. SaveData_ROLL turns the header object, the item grid and two temporary
' tables into in-memory DataTables and balanced ledger rows, then hands them to SaveFinal_ROLL.
' SaveFinal_ROLL writes everything inside one SQL transaction and, when editing, deletes the old
' child and ledger rows first. DataDelete_ROLL removes the same set of rows in one transaction,
' and both writers flip stock_cp on linked I_SL_CH_IT lines.
Imports System.Data.SqlClient
Imports Js_DataGridView
Imports EltaNex
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils

Namespace BusinessLogic
''' <summary>
''' Every save and delete keys rows by ENT_NO together with the shared ccc_co_query condition, so a
''' bill's header, item lines, quantity lines, outward lines and ledger rows share a single entry
''' number.
''' </summary>
Public Class BLogic_T_SalesDigital
    ''' <summary>
    ''' Used only by GetDataObj; SaveData_ROLL creates its own DataAccess, and the two transactional
    ''' methods open their own SqlConnection from All_sSQL_Strg.
    ''' </summary>
    Dim Obj_DataAccess As DataAccess
    ''' <summary>
    ''' Header table, one row per bill keyed by ENT_NO; rows are written through a SqlCommandBuilder
    ''' built from SELECT *, so the column names assigned in this class must match its schema.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_SALES"
    ''' <summary>
    ''' Item-line table; each saved grid row becomes one row here with SR_NO 1, 2, 3 in grid order
    ''' under the bill's ENT_NO, and on edit the whole set is deleted and re-inserted rather than
    ''' updated.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_SL_ITEM"
    ''' <summary>
    ''' Per-item quantity breakdown rows, copied from the temporary table named by P_sl_detail_tbl
    ''' and, like the item lines, replaced wholesale on edit.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL_QTY As String = "T_SL_DT"
    ''' <summary>
    ''' Outward send lines copied from the temporary table named by P_SendDetail; the delete
    ''' statements in this class spell the table as the literal i_outward_dt instead of using this
    ''' constant, so a rename has to change both.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DT_QTY As String = "I_OUTWARD_DT"


    ''' <summary>
    ''' Every ledger row written here carries this sp_type, and the edit and delete paths filter
    ''' their ledger delete on it so only this bill's sales postings go; it also selects the
    ''' matching t_cash_rpd adjustments when the pending flag is worked out.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1SL"
    ''' <summary>
    ''' Written to tr_type on every item line and every ledger row this class creates.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "SL"
    ''' <summary>
    ''' Only creates the DataAccess used by GetDataObj; no connection is opened here.
    ''' </summary>
    Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Runs P_Query through GetRecordsByQuery and copies only the first row into a new Obj_T_Sales;
    ''' later rows are ignored and an empty result returns Nothing, so callers must test for
    ''' Nothing. Numeric fields pass through Val on their text, so NULL or blank reads as 0 and only
    ''' the leading number is kept ("12.5x" gives 12.5). Text and date fields keep the column's
    ''' string form. The query must return every column named below, including joined name columns
    ''' such as book, p_name and d_name, or the row indexer throws.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Sales
        Dim Tbl_GetDatatable As New DataTable
        Tbl_GetDatatable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim Obj_I_ch1em As New Obj_T_Sales
        If Tbl_GetDatatable.Rows.Count > 0 Then
            Obj_I_ch1em.T_ENT_NO = Val(Tbl_GetDatatable.Rows(0)("ent_no").ToString())
            Obj_I_ch1em.T_CO_PATH = Tbl_GetDatatable.Rows(0)("co_path").ToString
            Obj_I_ch1em.T_TR_CODE = Val(Tbl_GetDatatable.Rows(0)("tr_code").ToString())
            Obj_I_ch1em.T_SRAL_NO = Val(Tbl_GetDatatable.Rows(0)("sral_no").ToString())
            Obj_I_ch1em.T_BILL_NO = Val(Tbl_GetDatatable.Rows(0)("bill_no").ToString())
            Obj_I_ch1em.T_CBILL_NO = Tbl_GetDatatable.Rows(0)("cbill_no").ToString
            Obj_I_ch1em.T_NCBILL_NO = Tbl_GetDatatable.Rows(0)("ncbill_no").ToString
            Obj_I_ch1em.T_BILL_DATE = Tbl_GetDatatable.Rows(0)("bill_date").ToString
            Obj_I_ch1em.T_CHLN_NO = Tbl_GetDatatable.Rows(0)("chln_no").ToString()
            Obj_I_ch1em.T_CCHLN_NO = Tbl_GetDatatable.Rows(0)("cchln_no").ToString
            Obj_I_ch1em.T_NCCHLN_NO = Tbl_GetDatatable.Rows(0)("ncchln_no").ToString
            Obj_I_ch1em.T_CHLN_DATE = Tbl_GetDatatable.Rows(0)("chln_date").ToString
            Obj_I_ch1em.T_ORD_NO = Tbl_GetDatatable.Rows(0)("ord_no").ToString
            Obj_I_ch1em.T_ORD_DATE = Tbl_GetDatatable.Rows(0)("ord_date").ToString
            Obj_I_ch1em.T_LOT_NO = Tbl_GetDatatable.Rows(0)("lot_no").ToString
            Obj_I_ch1em.T_DL_CODE = Val(Tbl_GetDatatable.Rows(0)("dl_code").ToString())
            Obj_I_ch1em.T_AC_CODE = Val(Tbl_GetDatatable.Rows(0)("ac_code").ToString())
            Obj_I_ch1em.T_BR_CODE = Val(Tbl_GetDatatable.Rows(0)("br_code").ToString())
            Obj_I_ch1em.T_TRNS_CODE = Val(Tbl_GetDatatable.Rows(0)("trns_code").ToString())
            Obj_I_ch1em.T_ST_CODE = Val(Tbl_GetDatatable.Rows(0)("st_code").ToString())
            Obj_I_ch1em.T_TY_CODE = Val(Tbl_GetDatatable.Rows(0)("ty_code").ToString())
            Obj_I_ch1em.T_HASTE = Tbl_GetDatatable.Rows(0)("haste").ToString
            Obj_I_ch1em.T_TO_PCS = Val(Tbl_GetDatatable.Rows(0)("to_pcs").ToString())
            Obj_I_ch1em.T_TO_QTY = Val(Tbl_GetDatatable.Rows(0)("to_qty").ToString())
            Obj_I_ch1em.T_TO_QTY1 = Val(Tbl_GetDatatable.Rows(0)("to_qty1").ToString())
            Obj_I_ch1em.T_TO_KGS = Val(Tbl_GetDatatable.Rows(0)("to_kgs").ToString())
            Obj_I_ch1em.T_SUB_TOT = Val(Tbl_GetDatatable.Rows(0)("sub_tot").ToString())
            Obj_I_ch1em.T_NET_TOT = Val(Tbl_GetDatatable.Rows(0)("net_tot").ToString())
            Obj_I_ch1em.T_ROUND_OFF = Val(Tbl_GetDatatable.Rows(0)("round_off").ToString())
            Obj_I_ch1em.T_LR_NO = Tbl_GetDatatable.Rows(0)("lr_no").ToString
            Obj_I_ch1em.T_LR_DATE = Tbl_GetDatatable.Rows(0)("lr_date").ToString
            Obj_I_ch1em.T_WEIGHT = Val(Tbl_GetDatatable.Rows(0)("weight").ToString())
            Obj_I_ch1em.T_FREIGHT = Val(Tbl_GetDatatable.Rows(0)("freight").ToString())
            Obj_I_ch1em.T_DUE_DAYS = Val(Tbl_GetDatatable.Rows(0)("due_days").ToString())
            Obj_I_ch1em.T_DUE_DATE = Tbl_GetDatatable.Rows(0)("due_date").ToString
            Obj_I_ch1em.T_STATUS = Tbl_GetDatatable.Rows(0)("status").ToString
            Obj_I_ch1em.T_REMARK_1 = Tbl_GetDatatable.Rows(0)("remark_1").ToString
            Obj_I_ch1em.T_REMARK_2 = Tbl_GetDatatable.Rows(0)("remark_2").ToString
            Obj_I_ch1em.T_REMARK_3 = Tbl_GetDatatable.Rows(0)("remark_3").ToString
            Obj_I_ch1em.T_PER_1 = Val(Tbl_GetDatatable.Rows(0)("per_1").ToString())
            Obj_I_ch1em.T_AMT_1 = Val(Tbl_GetDatatable.Rows(0)("amt_1").ToString())
            Obj_I_ch1em.T_PER_2 = Val(Tbl_GetDatatable.Rows(0)("per_2").ToString())
            Obj_I_ch1em.T_AMT_2 = Val(Tbl_GetDatatable.Rows(0)("amt_2").ToString())
            Obj_I_ch1em.T_PER_3 = Val(Tbl_GetDatatable.Rows(0)("per_3").ToString())
            Obj_I_ch1em.T_AMT_3 = Val(Tbl_GetDatatable.Rows(0)("amt_3").ToString())
            Obj_I_ch1em.T_PER_4 = Val(Tbl_GetDatatable.Rows(0)("per_4").ToString())
            Obj_I_ch1em.T_AMT_4 = Val(Tbl_GetDatatable.Rows(0)("amt_4").ToString())
            Obj_I_ch1em.T_PER_5 = Val(Tbl_GetDatatable.Rows(0)("per_5").ToString())
            Obj_I_ch1em.T_AMT_5 = Val(Tbl_GetDatatable.Rows(0)("amt_5").ToString())
            Obj_I_ch1em.T_PER_6 = Val(Tbl_GetDatatable.Rows(0)("per_6").ToString())
            Obj_I_ch1em.T_AMT_6 = Val(Tbl_GetDatatable.Rows(0)("amt_6").ToString())
            Obj_I_ch1em.T_AL_HEAD1 = Tbl_GetDatatable.Rows(0)("al_head1").ToString
            Obj_I_ch1em.T_AL_HEAD2 = Tbl_GetDatatable.Rows(0)("al_head2").ToString
            Obj_I_ch1em.T_SGC = Tbl_GetDatatable.Rows(0)("sgc").ToString
            Obj_I_ch1em.T_SEND_ENTNO = Val(Tbl_GetDatatable.Rows(0)("send_entno").ToString())
            Obj_I_ch1em.T_T_ADD = Val(Tbl_GetDatatable.Rows(0)("t_add").ToString())
            Obj_I_ch1em.T_T_LESS = Val(Tbl_GetDatatable.Rows(0)("t_less").ToString())
            Obj_I_ch1em.T_PM_1 = Tbl_GetDatatable.Rows(0)("pm_1").ToString
            Obj_I_ch1em.T_PM_2 = Tbl_GetDatatable.Rows(0)("pm_2").ToString
            Obj_I_ch1em.T_PM_3 = Tbl_GetDatatable.Rows(0)("pm_3").ToString
            Obj_I_ch1em.T_PM_4 = Tbl_GetDatatable.Rows(0)("pm_4").ToString
            Obj_I_ch1em.T_PM_5 = Tbl_GetDatatable.Rows(0)("pm_5").ToString
            Obj_I_ch1em.T_PM_6 = Tbl_GetDatatable.Rows(0)("pm_6").ToString
            Obj_I_ch1em.T_BOOK_NO = Val(Tbl_GetDatatable.Rows(0)("book_no").ToString())
            Obj_I_ch1em.T_PM_7 = Tbl_GetDatatable.Rows(0)("pm_7").ToString
            Obj_I_ch1em.T_PER_7 = Val(Tbl_GetDatatable.Rows(0)("per_7").ToString())
            Obj_I_ch1em.T_AMT_7 = Val(Tbl_GetDatatable.Rows(0)("amt_7").ToString())
            Obj_I_ch1em.T_PRINT_COPY = Val(Tbl_GetDatatable.Rows(0)("print_copy").ToString())
            Obj_I_ch1em.T_OPEN_CLOSE = Tbl_GetDatatable.Rows(0)("open_close").ToString
            ' DOLLAR_RATE is copied as text without Val, unlike the other amounts.
            Obj_I_ch1em.T_DOLLAR_RATE = Tbl_GetDatatable.Rows(0)("dollar_rate").ToString()
            Obj_I_ch1em.T_CREATED_BY = Tbl_GetDatatable.Rows(0)("created_by").ToString
            Obj_I_ch1em.T_CREATED_TIME = Tbl_GetDatatable.Rows(0)("created_time").ToString
            Obj_I_ch1em.T_MODIFY_BY = Tbl_GetDatatable.Rows(0)("modify_by").ToString
            Obj_I_ch1em.T_MODIFY_TIME = Tbl_GetDatatable.Rows(0)("modify_time").ToString
            Obj_I_ch1em.T_EWAY_NO = Tbl_GetDatatable.Rows(0)("EWAY_NO").ToString
            Obj_I_ch1em.T_EWAY_DATE = Tbl_GetDatatable.Rows(0)("EWAY_DATE").ToString
            Obj_I_ch1em.T_EWAY_DATE_UPTO = Tbl_GetDatatable.Rows(0)("EWAY_DATE_UPTO").ToString
            Obj_I_ch1em.T_BALE_NO_INT = Tbl_GetDatatable.Rows(0)("BALE_NO_INT").ToString()
            Obj_I_ch1em.T_SL_STATE_CODE = Tbl_GetDatatable.Rows(0)("SL_STATE_CODE").ToString()
            ' These seven name fields are read for display and logic but never written back to
            ' T_SALES by SaveData_ROLL; T_DL_NAME drives the cash-sale handling there and
            ' T_AC_NAME feeds the ledger remarks.
            Obj_I_ch1em.T_BOOK_NAME = Tbl_GetDatatable.Rows(0)("book").ToString()
            Obj_I_ch1em.T_AC_NAME = Tbl_GetDatatable.Rows(0)("p_name").ToString()
            Obj_I_ch1em.T_DL_NAME = Tbl_GetDatatable.Rows(0)("d_name").ToString()
            Obj_I_ch1em.T_BR_NAME = Tbl_GetDatatable.Rows(0)("b_name").ToString()
            Obj_I_ch1em.T_ST_NAME = Tbl_GetDatatable.Rows(0)("st_name").ToString()
            Obj_I_ch1em.T_TRNS_NAME = Tbl_GetDatatable.Rows(0)("trns_name").ToString()
            Obj_I_ch1em.T_TYPE_NAME = Tbl_GetDatatable.Rows(0)("type").ToString()

            Obj_I_ch1em.T_SGST_PER = Val(Tbl_GetDatatable.Rows(0)("SGST_PER").ToString())
            Obj_I_ch1em.T_CGST_PER = Val(Tbl_GetDatatable.Rows(0)("CGST_PER").ToString())
            Obj_I_ch1em.T_IGST_PER = Val(Tbl_GetDatatable.Rows(0)("IGST_PER").ToString())
            Obj_I_ch1em.T_CESS_PER = Val(Tbl_GetDatatable.Rows(0)("CESS_PER").ToString())
            Obj_I_ch1em.T_SGST_AMT = Val(Tbl_GetDatatable.Rows(0)("SGST_AMT").ToString())
            Obj_I_ch1em.T_CGST_AMT = Val(Tbl_GetDatatable.Rows(0)("CGST_AMT").ToString())
            Obj_I_ch1em.T_IGST_AMT = Val(Tbl_GetDatatable.Rows(0)("IGST_AMT").ToString())
            Obj_I_ch1em.T_CESS_AMT = Val(Tbl_GetDatatable.Rows(0)("CESS_AMT").ToString())
            Obj_I_ch1em.T_RD_AMT1 = Val(Tbl_GetDatatable.Rows(0)("RD_AMT1").ToString())
            Obj_I_ch1em.T_ADD_AMT1 = Val(Tbl_GetDatatable.Rows(0)("ADD_AMT1").ToString())
            Obj_I_ch1em.T_ADD_AMT1_HEAD = Tbl_GetDatatable.Rows(0)("ADD_AMT1_HEAD").ToString
            Obj_I_ch1em.T_ADD_AMT3_HEAD = Tbl_GetDatatable.Rows(0)("ADD_AMT3_HEAD").ToString
            ' The TDS values are read from columns literally named T_TDS_PER and T_TDS_AMT, the
            ' same names SaveData_ROLL writes to.
            Obj_I_ch1em.T_TDS_PER = Val(Tbl_GetDatatable.Rows(0)("T_TDS_PER").ToString())
            Obj_I_ch1em.T_TDS_AMT = Val(Tbl_GetDatatable.Rows(0)("T_TDS_AMT").ToString())
            Obj_I_ch1em.T_SLAB_CODE = Val(Tbl_GetDatatable.Rows(0)("SLAB_CODE").ToString())
            Obj_I_ch1em.T_TOT_GST_PER = Val(Tbl_GetDatatable.Rows(0)("TOT_GST_PER").ToString())

            'Added on 19.07.2021
            Obj_I_ch1em.T_TAXABLE_AMT = Val(Tbl_GetDatatable.Rows(0)("TAXABLE_AMT").ToString())
            Obj_I_ch1em.T_TCS_PER = Val(Tbl_GetDatatable.Rows(0)("TCS_PER").ToString())
            Obj_I_ch1em.T_TCS_AMT = Val(Tbl_GetDatatable.Rows(0)("TCS_AMT").ToString())
            Obj_I_ch1em.T_BRKCOMMI_PER = Val(Tbl_GetDatatable.Rows(0)("BRKCOMMI_PER").ToString())
            Obj_I_ch1em.T_BRK_NCBILL_NO = Tbl_GetDatatable.Rows(0)("BRK_NCBILL_NO").ToString()

            ' IRN, ACK_NO and ACK_DATE are carried as plain text and written back unchanged by
            ' SaveData_ROLL.
            Obj_I_ch1em.T_IRN = Tbl_GetDatatable.Rows(0)("IRN").ToString()
            Obj_I_ch1em.T_ACK_NO = Tbl_GetDatatable.Rows(0)("ACK_NO").ToString()
            Obj_I_ch1em.T_ACK_DATE = Tbl_GetDatatable.Rows(0)("ACK_DATE").ToString()

        Else
            ' Nothing, not an empty object, is how a caller learns that no row matched.
            Obj_I_ch1em = Nothing
        End If

        Return Obj_I_ch1em
    End Function

    ''' <summary>
    ''' Builds every row of one bill in memory and then calls SaveFinal_ROLL to write them in one
    ''' transaction. Returns 1 on success, 0 when the transactional write rolled back, -1 when
    ''' T_ENT_NO names a header that cannot be found, and 0 again (Boolean False converted to
    ''' Integer) when building any in-memory table throws, after showing the message. P_BtnClick = 2
    ''' marks an edit. DirectSave = "EXCEL" reads a reduced column set from the grid and builds no
    ''' quantity or outward rows.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Sales, ByVal P_Dgv As Js1_DataGridView, ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_sl_detail_tbl As String, ByVal P_SendDetail As String, Optional ByVal DirectSave As String = "") As Integer
        Dim Dt_Main_Table As DataTable = Nothing
        Dim Dr_Main As DataRow
        Dim Dt_Data_Access As DataAccess = Nothing
        Dt_Data_Access = New DataAccess
        Dim INOBJ As Integer
        Dim GR_NO As Integer
        Dim NCBILL_NO As String
        Dim BILL_DATE As String
        Dim SGC As String

        '-------- SAVE Master Table --------
        Try
            ' A nonzero T_ENT_NO means an existing bill: its stored header row is fetched so the
            ' adapter later sends an UPDATE for it. Zero means a new bill: a blank row from the
            ' table schema is filled and only added to the table after its entry number is
            ' assigned.
            If objAddress.T_ENT_NO <> 0 Then
                Dt_Main_Table = Dt_Data_Access.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                ' Returns before anything is written when the header is gone; -1 lets the caller
                ' tell this apart from a failed write.
                If Dt_Main_Table Is Nothing OrElse Dt_Main_Table.Rows.Count = 0 Then Return -1
                Dr_Main = Dt_Main_Table.Rows(0)
            Else
                Dt_Main_Table = Dt_Data_Access.GetSchema(TABLE_NAME)
                Dr_Main = Dt_Main_Table.NewRow
            End If
            ' NCBILL_NO, BILL_DATE and SGC are captured here and repeated on every item line built
            ' below.
            INOBJ = objAddress.T_TR_CODE
            NCBILL_NO = objAddress.T_NCBILL_NO
            BILL_DATE = objAddress.T_BILL_DATE
            SGC = objAddress.T_SGC

            ' Company path and code come from the shared EltaNex values at save time, not from
            ' objAddress.
            Dr_Main("CO_PATH") = EltaNex.EltaNex.ccc_co_path
            Dr_Main("CO_CODE") = EltaNex.EltaNex.ccc_co_code
            ' For a new bill this 0 is overwritten further down once the next free number is
            ' known.
            Dr_Main("ENT_NO") = objAddress.T_ENT_NO
            Dr_Main("TR_CODE") = objAddress.T_TR_CODE
            Dr_Main("BOOK_NO") = objAddress.T_BOOK_NO
            Dr_Main("SRAL_NO") = objAddress.T_SRAL_NO
            Dr_Main("BILL_NO") = objAddress.T_BILL_NO
            Dr_Main("CBILL_NO") = objAddress.T_CBILL_NO
            Dr_Main("NCBILL_NO") = objAddress.T_NCBILL_NO

            Dr_Main("BILL_DATE") = objAddress.T_BILL_DATE
            Dr_Main("CHLN_NO") = objAddress.T_CHLN_NO
            Dr_Main("CCHLN_NO") = objAddress.T_CCHLN_NO
            Dr_Main("NCCHLN_NO") = objAddress.T_NCCHLN_NO

            Dr_Main("CHLN_DATE") = objAddress.T_CHLN_DATE
            Dr_Main("ORD_NO") = objAddress.T_ORD_NO
            Dr_Main("ORD_DATE") = objAddress.T_ORD_DATE
            Dr_Main("LOT_NO") = objAddress.T_LOT_NO
            Dr_Main("DL_CODE") = objAddress.T_DL_CODE
            Dr_Main("AC_CODE") = objAddress.T_AC_CODE
            Dr_Main("BR_CODE") = objAddress.T_BR_CODE
            Dr_Main("TRNS_CODE") = objAddress.T_TRNS_CODE
            Dr_Main("ST_CODE") = objAddress.T_ST_CODE
            Dr_Main("TY_CODE") = objAddress.T_TY_CODE
            Dr_Main("HASTE") = objAddress.T_HASTE
            Dr_Main("TO_PCS") = objAddress.T_TO_PCS
            Dr_Main("TO_QTY") = objAddress.T_TO_QTY

            Dr_Main("TO_QTY1") = objAddress.T_TO_QTY1
            Dr_Main("TO_KGS") = objAddress.T_TO_KGS
            Dr_Main("SUB_TOT") = objAddress.T_SUB_TOT

            Dr_Main("NET_TOT") = objAddress.T_NET_TOT
            Dr_Main("ROUND_OFF") = objAddress.T_ROUND_OFF
            Dr_Main("LR_NO") = objAddress.T_LR_NO

            Dr_Main("LR_DATE") = objAddress.T_LR_DATE
            Dr_Main("WEIGHT") = objAddress.T_WEIGHT
            Dr_Main("FREIGHT") = objAddress.T_FREIGHT
            Dr_Main("DUE_DAYS") = objAddress.T_DUE_DAYS
            Dr_Main("DUE_DATE") = objAddress.T_DUE_DATE
            Dr_Main("STATUS") = objAddress.T_STATUS

            Dr_Main("REMARK_1") = objAddress.T_REMARK_1
            Dr_Main("REMARK_2") = objAddress.T_REMARK_2
            Dr_Main("REMARK_3") = objAddress.T_REMARK_3
            Dr_Main("PER_1") = objAddress.T_PER_1
            Dr_Main("AMT_1") = objAddress.T_AMT_1
            Dr_Main("PER_2") = objAddress.T_PER_2
            Dr_Main("AMT_2") = objAddress.T_AMT_2
            Dr_Main("PER_3") = objAddress.T_PER_3
            Dr_Main("AMT_3") = objAddress.T_AMT_3
            Dr_Main("PER_4") = objAddress.T_PER_4

            Dr_Main("AMT_4") = objAddress.T_AMT_4
            Dr_Main("PER_5") = objAddress.T_PER_5
            Dr_Main("AMT_5") = objAddress.T_AMT_5
            Dr_Main("PER_6") = objAddress.T_PER_6
            Dr_Main("AMT_6") = objAddress.T_AMT_6
            Dr_Main("AL_HEAD1") = objAddress.T_AL_HEAD1
            Dr_Main("AL_HEAD2") = objAddress.T_AL_HEAD2
            Dr_Main("SGC") = objAddress.T_SGC
            Dr_Main("SEND_ENTNO") = objAddress.T_SEND_ENTNO
            Dr_Main("T_ADD") = objAddress.T_T_ADD
            Dr_Main("T_LESS") = objAddress.T_T_LESS
            Dr_Main("PM_1") = objAddress.T_PM_1
            Dr_Main("PM_2") = objAddress.T_PM_2
            Dr_Main("PM_3") = objAddress.T_PM_3
            Dr_Main("PM_4") = objAddress.T_PM_4
            Dr_Main("PM_5") = objAddress.T_PM_5
            Dr_Main("PM_6") = objAddress.T_PM_6
            Dr_Main("PM_7") = objAddress.T_PM_7
            Dr_Main("PER_7") = objAddress.T_PER_7
            Dr_Main("AMT_7") = objAddress.T_AMT_7
            Dr_Main("PRINT_COPY") = objAddress.T_PRINT_COPY

            ' A cash sale is recognised only by the exact dealer names "CASH BOOK" or "CASH IN
            ' HAND"; such a bill is stored closed ("C") and the same test later sends the ledger
            ' debit to the dealer code instead of the party. Any other spelling or spacing is
            ' treated as a credit sale and keeps the caller's OPEN_CLOSE.
            If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                Dr_Main("OPEN_CLOSE") = "C"
            Else
                Dr_Main("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            End If
            Dr_Main("DOLLAR_RATE") = objAddress.T_DOLLAR_RATE
            Dr_Main("SGST_PER") = objAddress.T_SGST_PER
            Dr_Main("CGST_PER") = objAddress.T_CGST_PER
            Dr_Main("IGST_PER") = objAddress.T_IGST_PER
            Dr_Main("CESS_PER") = objAddress.T_CESS_PER

            Dr_Main("SGST_AMT") = objAddress.T_SGST_AMT
            Dr_Main("CGST_AMT") = objAddress.T_CGST_AMT
            Dr_Main("IGST_AMT") = objAddress.T_IGST_AMT
            Dr_Main("CESS_AMT") = objAddress.T_CESS_AMT
            Dr_Main("TXA_GST_AMT") = objAddress.T_TXA_GST_AMT

            Dr_Main("RD_AMT1") = objAddress.T_RD_AMT1
            Dr_Main("ADD_AMT1") = objAddress.T_ADD_AMT1
            Dr_Main("ADD_AMT1_HEAD") = objAddress.T_ADD_AMT1_HEAD
            Dr_Main("ADD_AMT3_HEAD") = objAddress.T_ADD_AMT3_HEAD

            Dr_Main("EWAY_NO") = objAddress.T_EWAY_NO
            Dr_Main("EWAY_DATE") = objAddress.T_EWAY_DATE
            Dr_Main("EWAY_DATE_UPTO") = objAddress.T_EWAY_DATE_UPTO
            Dr_Main("BALE_NO_INT") = objAddress.T_BALE_NO_INT
            Dr_Main("SL_STATE_CODE") = objAddress.T_SL_STATE_CODE

            Dr_Main("T_TDS_PER") = objAddress.T_TDS_PER
            Dr_Main("T_TDS_AMT") = objAddress.T_TDS_AMT
            Dr_Main("SLAB_CODE") = objAddress.T_SLAB_CODE
            Dr_Main("TOT_GST_PER") = objAddress.T_TOT_GST_PER
            Dr_Main("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
            Dr_Main("TCS_PER") = objAddress.T_TCS_PER
            Dr_Main("TCS_AMT") = objAddress.T_TCS_AMT
            Dr_Main("BRKCOMMI_PER") = objAddress.T_BRKCOMMI_PER

            Dr_Main("IRN") = objAddress.T_IRN
            Dr_Main("ACK_NO") = objAddress.T_ACK_NO
            Dr_Main("ACK_DATE") = objAddress.T_ACK_DATE

            ' An edit stamps only the modify columns, leaving the created-by values already in the
            ' fetched row; any other value of P_BtnClick stamps only the created columns.
            If P_BtnClick = 2 Then
                Dr_Main("MODIFY_BY") = objAddress.T_MODIFY_BY
                Dr_Main("MODIFY_TIME") = objAddress.T_MODIFY_TIME
            Else
                Dr_Main("CREATED_BY") = objAddress.T_CREATED_BY
                Dr_Main("CREATED_TIME") = objAddress.T_CREATED_TIME
            End If

            ' New bill: the entry number is GetMaxID's result plus one, e.g. 120 gives 121, and
            ' GR_NO carries 121 to every child and ledger row. objAddress.T_ENT_NO is left holding
            ' 120, not the new number. The row is added to the table only now, so the adapter
            ' inserts it with its final ENT_NO.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = Dt_Data_Access.GetMaxID(TABLE_NAME, "ENT_NO")
                Dr_Main("ENT_NO") = objAddress.T_ENT_NO + 1
                GR_NO = objAddress.T_ENT_NO + 1
                Dt_Main_Table.Rows.Add(Dr_Main)
            Else
                ' An existing bill keeps its number; SaveFinal_ROLL removes the old child rows
                ' under it before inserting the new set.
                GR_NO = objAddress.T_ENT_NO
            End If

        Catch ex As Exception
            ' Only reads and in-memory rows have happened so far, so nothing is written to the
            ' database; the False returned here reaches the caller as 0.
            MsgBox(ex.Message)
            Return False
        End Try


        '-------- SAVE DETAIL Table ---------
        Dim Obj_I_ch1em_Dtl As New Obj_T_Sl_Item
        Dim Dt_Detail_Table As DataTable = Nothing
        Dim Dr_Detail As DataRow
        Dim COUNT_AMT As Decimal
        Dim XX_AMT As Decimal
        Dim FINAL_AMT As Decimal

        Try
            ' Walks grid rows 0 to Count - 2, so the last grid row is never saved; a grid of 4
            ' rows gives lines SR_NO 1 to 3. The detail schema is fetched on the first pass only,
            ' so a grid with nothing before that last row leaves Dt_Detail_Table as Nothing.
            For I = 0 To P_Dgv.Rows.Count - 2
                If I = 0 Then Dt_Detail_Table = Dt_Data_Access.GetSchema(TABLE_NAME_DTL)
                Dr_Detail = Dt_Detail_Table.NewRow
                Dr_Detail("CO_PATH") = ccc_co_path
                Dr_Detail("CO_CODE") = ccc_co_code
                Dr_Detail("ENT_NO") = GR_NO
                Dr_Detail("SR_NO") = I + 1
                Dr_Detail("TR_TYPE") = TABLE_TRTYPE
                Dr_Detail("TR_CODE") = objAddress.T_TR_CODE
                Dr_Detail("NCBILL_NO") = NCBILL_NO.ToString()
                Dr_Detail("BILL_DATE") = BILL_DATE.ToString()
                Dr_Detail("SGC") = SGC.ToString()
                ' Spreadsheet rows supply only item, pieces, quantity, rate, unit, amount, GST,
                ' first discount and add-amount columns; every other line field is set to zero or
                ' blank, IT_QTY1 repeats col_qty and STOCK_CP is fixed to "P".
                If DirectSave = "EXCEL" Then
                    Dr_Detail("ITEM_CODE") = P_Dgv("col_item_cd", I).Value
                    Dr_Detail("IT_DISC1") = ""
                    Dr_Detail("IT_DISC2") = ""
                    Dr_Detail("IT_DISC3") = ""
                    Dr_Detail("IT_DISC4") = ""
                    Dr_Detail("IT_DISC5") = ""
                    Dr_Detail("IT_DISC6") = ""
                    Dr_Detail("IT_FLD") = 0
                    Dr_Detail("IT_CUT") = 0
                    Dr_Detail("IT_PCS") = Val(P_Dgv("col_pcs", I).Value)
                    Dr_Detail("IT_QTY") = Val(P_Dgv("col_qty", I).Value)

                    Dr_Detail("IT_QTY1") = Val(P_Dgv("col_qty", I).Value)
                    Dr_Detail("IT_KGS") = 0
                    Dr_Detail("IT_MRP") = 0
                    Dr_Detail("IT_RATE") = Val(P_Dgv("col_rate", I).Value)
                    Dr_Detail("UNIT_CODE") = Val(P_Dgv("col_unit_cd", I).Value)
                    Dr_Detail("IT_AMOUNT") = Val(P_Dgv("col_amt", I).Value)
                    Dr_Detail("DISC_PER1") = 0
                    Dr_Detail("DISC_AMT1") = 0
                    Dr_Detail("DISC_PER2") = 0
                    Dr_Detail("DISC_AMT2") = 0
                    Dr_Detail("DISC_PER3") = 0.0
                    Dr_Detail("DISC_AMT3") = 0.0

                    Dr_Detail("VAT_PER1") = 0
                    Dr_Detail("VAT_AMT1") = 0
                    Dr_Detail("VAT_PER2") = 0
                    Dr_Detail("VAT_AMT2") = 0
                    Dr_Detail("XX_ENT_NO") = 0
                    Dr_Detail("XX_SR_NO") = 0
                    Dr_Detail("IT_NET_AMOUNT") = Val(P_Dgv("col_amt", I).Value)
                    Dr_Detail("IT_RT_PCS") = 0
                    Dr_Detail("IT_BL_PCS") = 0
                    Dr_Detail("FOLD_PER") = 0
                    Dr_Detail("FOLD_AMT") = 0
                    Dr_Detail("STOCK_CP") = "P"
                    Dr_Detail("PU_CODE") = 0
                    Dr_Detail("PU_BILLNO") = 0
                    Dr_Detail("PU_SRALNO") = 0
                    Dr_Detail("PU_LESSPER1") = 0
                    Dr_Detail("PU_LESSAMT1") = 0
                    Dr_Detail("SGST_P") = Val(P_Dgv("col_sgst_p", I).Value)
                    Dr_Detail("SGST_A") = Val(P_Dgv("col_sgst_a", I).Value)
                    Dr_Detail("CGST_P") = Val(P_Dgv("col_cgst_p", I).Value)
                    Dr_Detail("CGST_A") = Val(P_Dgv("col_cgst_a", I).Value)
                    Dr_Detail("IGST_P") = Val(P_Dgv("col_igst_p", I).Value)
                    Dr_Detail("IGST_A") = Val(P_Dgv("col_igst_a", I).Value)
                    Dr_Detail("TOT_GST_P") = Val(P_Dgv("col_tot_gst_p", I).Value)
                    Dr_Detail("TOT_GST_A") = Val(P_Dgv("col_tot_gst_a", I).Value)
                    Dr_Detail("DIS_PER1") = 0
                    Dr_Detail("DIS_AMT1") = Val(P_Dgv("col_dis_amt1", I).Value)
                    Dr_Detail("DIS_PER2") = 0
                    Dr_Detail("DIS_AMT2") = 0
                    Dr_Detail("RD_RATE1") = 0
                    Dr_Detail("RD_AMT1") = 0
                    Dr_Detail("ADD_PER1") = 0
                    Dr_Detail("ADD_AMT1") = Val(P_Dgv("col_Add_Amt1", I).Value)
                    Dr_Detail("IT_ROUND_OFF") = 0.0
                    Dr_Detail("NET_MRP") = 0

                    Dr_Detail("HSN_CODE") = ""
                    Dr_Detail("CESS_P") = 0
                    Dr_Detail("CESS_A") = 0

                    Dr_Detail("REF_LOTNO") = ""
                    Dr_Detail("INWARD_QTY") = 0
                    Dr_Detail("SHTG_QTY") = 0

                    'Added on 30.06.2021
                    Dr_Detail("IT_ADLS") = -Val(P_Dgv("col_dis_amt1", I).Value) + Val(P_Dgv("col_Add_Amt1", I).Value)
                    ' Taxable value is the amount less col_dis_amt1 plus col_Add_Amt1, the same
                    ' net stored in IT_ADLS just above; IT_FINAL then adds TOT_GST_A read back
                    ' from the row. Example: amount 1000, discount 50, add 20 give IT_ADLS -30 and
                    ' IT_TAXABLE 970, and with TOT_GST_A 48.5 IT_FINAL is 1018.5.
                    Dr_Detail("IT_TAXABLE") = Val(P_Dgv("col_amt", I).Value) - Val(P_Dgv("col_dis_amt1", I).Value) + Val(P_Dgv("col_Add_Amt1", I).Value)
                    Dr_Detail("IT_FINAL") = Dr_Detail("IT_TAXABLE") + Dr_Detail("TOT_GST_A")

                Else

                    ' Hand-entered rows carry the full column set, including remarks, fold and
                    ' cut, both discount pairs, VAT, purchase references and the link columns
                    ' col_xx_ent_no and col_xx_sr_no.
                    Dr_Detail("ITEM_CODE") = P_Dgv("col_item_cd", I).Value
                    Dr_Detail("IT_DISC1") = P_Dgv("col_rem1", I).Value
                    Dr_Detail("IT_DISC2") = P_Dgv("col_rem2", I).Value
                    Dr_Detail("IT_DISC3") = P_Dgv("col_rem3", I).Value
                    Dr_Detail("IT_DISC4") = P_Dgv("col_rem4", I).Value
                    Dr_Detail("IT_DISC5") = P_Dgv("col_rem5", I).Value
                    Dr_Detail("IT_DISC6") = P_Dgv("col_rem6", I).Value

                    Dr_Detail("IT_FLD") = Val(P_Dgv("col_fold", I).Value)
                    Dr_Detail("IT_CUT") = Val(P_Dgv("col_cut", I).Value)
                    Dr_Detail("IT_PCS") = Val(P_Dgv("col_pcs", I).Value)
                    Dr_Detail("IT_QTY") = Val(P_Dgv("col_qty", I).Value)

                    Dr_Detail("IT_QTY1") = Val(P_Dgv("col_qty1", I).Value)
                    Dr_Detail("IT_KGS") = Val(P_Dgv("col_kgs", I).Value)
                    Dr_Detail("IT_MRP") = Val(P_Dgv("col_mrp", I).Value)
                    Dr_Detail("IT_RATE") = Val(P_Dgv("col_rate", I).Value)
                    Dr_Detail("UNIT_CODE") = Val(P_Dgv("col_unit_cd", I).Value)
                    Dr_Detail("IT_AMOUNT") = Val(P_Dgv("col_amt", I).Value)

                    Dr_Detail("DISC_PER1") = Val(P_Dgv("col_adls_p1", I).Value)
                    Dr_Detail("DISC_AMT1") = Val(P_Dgv("col_adls_a1", I).Value)
                    Dr_Detail("DISC_PER2") = Val(P_Dgv("col_adls_p2", I).Value)
                    Dr_Detail("DISC_AMT2") = Val(P_Dgv("col_adls_a2", I).Value)
                    Dr_Detail("DISC_PER3") = 0.0
                    Dr_Detail("DISC_AMT3") = 0.0

                    Dr_Detail("VAT_PER1") = Val(P_Dgv("col_vat_p1", I).Value)
                    Dr_Detail("VAT_AMT1") = Val(P_Dgv("col_vat_a1", I).Value)
                    Dr_Detail("VAT_PER2") = Val(P_Dgv("col_vat_p2", I).Value)
                    Dr_Detail("VAT_AMT2") = Val(P_Dgv("col_vat_a2", I).Value)
                    ' A nonzero XX_ENT_NO with its XX_SR_NO ties this line to an I_SL_CH_IT line;
                    ' SaveFinal_ROLL marks that line stock_cp 'C' after saving and DataDelete_ROLL
                    ' sets it back to 'P'.
                    Dr_Detail("XX_ENT_NO") = Val(P_Dgv("col_xx_ent_no", I).Value)
                    Dr_Detail("XX_SR_NO") = Val(P_Dgv("col_xx_sr_no", I).Value)
                    Dr_Detail("IT_NET_AMOUNT") = Val(P_Dgv("col_net_amt", I).Value)
                    Dr_Detail("IT_RT_PCS") = Val(P_Dgv("col_rt_pcs", I).Value)
                    Dr_Detail("IT_BL_PCS") = Val(P_Dgv("col_bl_pcs", I).Value)
                    Dr_Detail("FOLD_PER") = Val(P_Dgv("col_fold_per", I).Value)
                    Dr_Detail("FOLD_AMT") = Val(P_Dgv("col_fold_amt", I).Value)
                    Dr_Detail("STOCK_CP") = P_Dgv("col_stock_cp", I).Value
                    Dr_Detail("PU_CODE") = Val(P_Dgv("col_pu_code", I).Value)
                    Dr_Detail("PU_BILLNO") = P_Dgv("col_pu_billno", I).Value
                    Dr_Detail("PU_SRALNO") = P_Dgv("col_pu_sralno", I).Value
                    Dr_Detail("PU_LESSPER1") = Val(P_Dgv("col_pu_lessper1", I).Value)
                    Dr_Detail("PU_LESSAMT1") = Val(P_Dgv("col_pu_lessamt1", I).Value)
                    Dr_Detail("SGST_P") = Val(P_Dgv("col_sgst_p", I).Value)
                    Dr_Detail("SGST_A") = Val(P_Dgv("col_sgst_a", I).Value)
                    Dr_Detail("CGST_P") = Val(P_Dgv("col_cgst_p", I).Value)
                    Dr_Detail("CGST_A") = Val(P_Dgv("col_cgst_a", I).Value)
                    Dr_Detail("IGST_P") = Val(P_Dgv("col_igst_p", I).Value)
                    Dr_Detail("IGST_A") = Val(P_Dgv("col_igst_a", I).Value)
                    Dr_Detail("TOT_GST_P") = Val(P_Dgv("col_tot_gst_p", I).Value)
                    Dr_Detail("TOT_GST_A") = Val(P_Dgv("col_tot_gst_a", I).Value)

                    Dr_Detail("DIS_PER1") = Val(P_Dgv("col_dis_per1", I).Value)
                    Dr_Detail("DIS_AMT1") = Val(P_Dgv("col_dis_amt1", I).Value)
                    Dr_Detail("DIS_PER2") = Val(P_Dgv("col_dis_per2", I).Value)
                    Dr_Detail("DIS_AMT2") = Val(P_Dgv("col_dis_amt2", I).Value)
                    Dr_Detail("RD_RATE1") = Val(P_Dgv("col_rd_rate1", I).Value)
                    Dr_Detail("RD_AMT1") = Val(P_Dgv("col_rd_amt1", I).Value)
                    Dr_Detail("ADD_PER1") = Val(P_Dgv("col_add_per1", I).Value)
                    Dr_Detail("ADD_AMT1") = Val(P_Dgv("col_add_amt1", I).Value)
                    Dr_Detail("IT_ROUND_OFF") = 0.0
                    Dr_Detail("NET_MRP") = Val(P_Dgv("col_net_mrp", I).Value)


                    ' With no lot reference the inward and shortage quantities are forced to 0
                    ' even if their cells hold values.
                    If P_Dgv("col_ref_lotno", I).Value = Nothing Then
                        Dr_Detail("REF_LOTNO") = ""
                        Dr_Detail("INWARD_QTY") = 0
                        Dr_Detail("SHTG_QTY") = 0
                    Else
                        Dr_Detail("REF_LOTNO") = P_Dgv("col_ref_lotno", I).Value
                        Dr_Detail("INWARD_QTY") = Val(P_Dgv("col_inward_qty", I).Value)
                        Dr_Detail("SHTG_QTY") = Val(P_Dgv("col_shtg_qty", I).Value)
                    End If

                    ' The HSN code is trimmed, and an empty cell stores an empty string rather
                    ' than NULL.
                    If P_Dgv("col_hsnCd", I).Value = Nothing Then
                        Dr_Detail("HSN_CODE") = ""
                    Else
                        Dr_Detail("HSN_CODE") = P_Dgv("col_hsnCd", I).Value.ToString().Trim()
                    End If
                    Dr_Detail("CESS_P") = Val(P_Dgv("col_cess_p", I).Value)
                    Dr_Detail("CESS_A") = Val(P_Dgv("col_cess_a", I).Value)

                    ' Line adjustment is the add amount less rate difference, both discounts and
                    ' the first adjustment amount. Example: add 20, rd 5, dis1 30, dis2 10,
                    ' adls_a1 15 give -40; with amount 1000 the taxable value below is 960, and
                    ' with total GST 48 the final value is 1008.
                    COUNT_AMT = Val(P_Dgv("col_add_amt1", I).Value) - Val(P_Dgv("col_rd_amt1", I).Value) - Val(P_Dgv("col_dis_amt1", I).Value) - Val(P_Dgv("col_dis_amt2", I).Value) - Val(P_Dgv("col_adls_a1", I).Value)
                    Dr_Detail("IT_ADLS") = COUNT_AMT

                    XX_AMT = Val(P_Dgv("col_amt", I).Value) + COUNT_AMT
                    Dr_Detail("IT_TAXABLE") = XX_AMT

                    FINAL_AMT = XX_AMT + Val(P_Dgv("col_tot_gst_a", I).Value)
                    Dr_Detail("IT_FINAL") = FINAL_AMT

                End If
                ' Rows only join the in-memory table here; the database sees them when
                ' SaveFinal_ROLL calls Update.
                Dt_Detail_Table.Rows.Add(Dr_Detail)
            Next


        Catch ex As Exception
            ' A failure while building lines also returns 0 through the False conversion, before
            ' the header has been written.
            MsgBox(ex.Message)
            Return False
        End Try

        ''-----------------------------Save Transaction File for Detail Qty(T_SL_DT)----------------------''
        Dim Dr_Detail_Qty As New Obj_T_Sl_Dt
        Dim Dt_Detail_Qty_Table As DataTable
        Dim DrrQtyDetail As DataRow

        ' Spreadsheet saves build no quantity breakdown, so Dt_Detail_Qty_Table stays Nothing and
        ' SaveFinal_ROLL skips its insert; on an edit the old breakdown rows are still deleted
        ' there.
        If DirectSave = "EXCEL" Then
        Else
            Dt_Detail_Qty_Table = Nothing
            Try
                Dim Dt As DataTable = New DataTable
                ' Reads every row of the temporary table whose name the caller passes in
                ' P_sl_detail_tbl; each copy gets this bill's GR_NO and TR_CODE, while SR_NO and
                ' NO_SR keep the source values without renumbering.
                Dt = Dt_Data_Access.GetAllRecords(" " + P_sl_detail_tbl + " ")
                For I = 0 To Dt.Rows.Count - 1
                    ' The schema is loaded only when the first source row arrives, so an empty
                    ' source leaves Dt_Detail_Qty_Table as Nothing and no breakdown rows are
                    ' inserted.
                    If I = 0 Then Dt_Detail_Qty_Table = Dt_Data_Access.GetSchema(TABLE_NAME_DTL_QTY)
                    DrrQtyDetail = Dt_Detail_Qty_Table.NewRow
                    DrrQtyDetail("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                    DrrQtyDetail("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                    DrrQtyDetail("ENT_NO") = GR_NO
                    DrrQtyDetail("TR_CODE") = objAddress.T_TR_CODE
                    DrrQtyDetail("SR_NO") = Dt.Rows(I)("sr_no").ToString()
                    DrrQtyDetail("NO_SR") = Dt.Rows(I)("no_sr").ToString()
                    ' Values are assigned as text and the DataRow converts them to each column's
                    ' type; only WEIGHT goes through Val first, so a blank weight becomes 0.
                    DrrQtyDetail("QTY") = Dt.Rows(I)("qty").ToString()
                    DrrQtyDetail("REMARK_1") = Dt.Rows(I)("remark_1").ToString()
                    DrrQtyDetail("ITEM_CODE") = Dt.Rows(I)("item_code").ToString()
                    DrrQtyDetail("IT_CUT") = Dt.Rows(I)("it_cut").ToString()
                    DrrQtyDetail("IT_DT_PCS") = Dt.Rows(I)("IT_DT_PCS").ToString()
                    DrrQtyDetail("IT_DT_NETQTY") = Dt.Rows(I)("IT_DT_NETQTY").ToString()
                    DrrQtyDetail("WEIGHT") = Val(Dt.Rows(I)("WEIGHT").ToString())
                    Dt_Detail_Qty_Table.Rows.Add(DrrQtyDetail)
                Next
                Dt = Nothing
                DrrQtyDetail = Nothing

            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
        End If

        ''-----------------------------------END -------------------------------------------------------------''

        ''-----------------------------Save Outward Details(I_OUTWARD_DT)----------------------''
        Dim Dr_Detail_Do As New Obj_I_OUTWARD_DT
        Dim Dt_Detail_Do_Table As DataTable
        Dim DrrDoDetail As DataRow
        Dim Dt_DO As DataTable

        If DirectSave = "EXCEL" Then
        Else
            Dt_Detail_Do_Table = Nothing
            Try
                Dt_DO = New DataTable
                ' Copies every row of the temporary table named by P_SendDetail under GR_NO,
                ' keeping lot, item line, sequence and the three send quantities as they are;
                ' these rows get CO_PATH but no CO_CODE, unlike the other children.
                Dt_DO = Dt_Data_Access.GetAllRecords(" " + P_SendDetail + " ")
                For I = 0 To Dt_DO.Rows.Count - 1
                    ' Same first-row schema rule as above: an empty source leaves
                    ' Dt_Detail_Do_Table as Nothing and SaveFinal_ROLL inserts no outward rows.
                    If I = 0 Then Dt_Detail_Do_Table = Dt_Data_Access.GetSchema(TABLE_NAME_DT_QTY)
                    DrrDoDetail = Dt_Detail_Do_Table.NewRow
                    DrrDoDetail("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                    DrrDoDetail("ENT_NO") = GR_NO
                    DrrDoDetail("LOT_NO") = Dt_DO.Rows(I)("LOT_NO").ToString()
                    DrrDoDetail("ITEMSR_NO") = Dt_DO.Rows(I)("ITEMSR_NO").ToString()
                    DrrDoDetail("NO_SR") = Dt_DO.Rows(I)("NO_SR").ToString()
                    DrrDoDetail("SEND_GQTY") = Dt_DO.Rows(I)("SEND_GQTY").ToString()
                    DrrDoDetail("SEND_FQTY") = Dt_DO.Rows(I)("SEND_FQTY").ToString()
                    DrrDoDetail("SEND_TPQTY") = Dt_DO.Rows(I)("SEND_TPQTY").ToString()
                    Dt_Detail_Do_Table.Rows.Add(DrrDoDetail)
                Next
                Dt_DO = Nothing
                DrrDoDetail = Nothing

            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
        End If

        ''-----------------------------------END -------------------------------------------------------------''


        ''----------------MOVE SLS Data to TRANDATA------------------''

        Dim STAUS As String
        ' Pending flag for the party's debit row: 'P' unless adjustments already recorded against
        ' this entry equal the net total.
        STAUS = "P"

        Dim Dt1 As New DataTable
        ' Sums adjust less tot_disc over t_cash_rpd rows for this company, this sp_type and this
        ' entry with new = 'N'. Example: adjustments 1200 and discounts 20 give 1180, which
        ' matches a net total of 1180 and turns the flag to 'C'. With no matching rows SUM yields
        ' NULL, which Val reads as 0, so the flag stays 'P' unless the net total is itself 0.
        Dt1 = Dt_Data_Access.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path='" + EltaNex.EltaNex.ccc_co_path + "' and sp_type = '" + TABLE_SPTYPE + "' and xx_ent = " & GR_NO & " and new='N'", Nothing)
        If Dt1.Rows.Count > 0 Then
            If objAddress.T_NET_TOT = Val(Dt1.Rows(0)("Adjust_Amt").ToString()) Then
                STAUS = "C"
            End If
        End If
        Dt1 = Nothing

        Dim GST_Amt As Decimal = 0
        Dim ROUNDOFF_AMT As Decimal = 0
        Dim GRAND_TOT As Decimal = 0

        ' Added on 19.07.2021
        Dim T_SGST_AMT As Decimal = objAddress.T_SGST_AMT
        Dim T_CGST_AMT As Decimal = objAddress.T_CGST_AMT
        Dim T_IGST_AMT As Decimal = objAddress.T_IGST_AMT
        Dim T_CESS_AMT As Decimal = objAddress.T_CESS_AMT
        Dim T_TCS_AMT As Decimal = objAddress.T_TCS_AMT
        Dim T_TDS_AMT As Decimal = objAddress.T_TDS_AMT

        GST_Amt = T_SGST_AMT + T_CGST_AMT + T_IGST_AMT
        ' The bill date is placed in TInvDate and compared with TRoundOffDt: from that date on the
        ' round-off is taken out of the sales credit and posted on its own row; before it the
        ' round-off stays inside the credit and no round-off row is written.
        TInvDate = objAddress.T_BILL_DATE
        If TInvDate >= TRoundOffDt Then
            ROUNDOFF_AMT = Val(objAddress.T_ROUND_OFF)
            ' Sales credit is the net total less round-off less TCS, because those two are
            ' credited on rows of their own. Example: net 11800, round-off 0.40 and TCS 10 give
            ' 11789.60; for a bill dated before the cutoff it would be 11790.
            GRAND_TOT = Val(objAddress.T_NET_TOT) - ROUNDOFF_AMT - Val(objAddress.T_TCS_AMT)
        Else
            ROUNDOFF_AMT = 0.0
            GRAND_TOT = Val(objAddress.T_NET_TOT) - Val(objAddress.T_TCS_AMT)
        End If

        Dim Dt_Tran_Data As DataTable = Nothing
        Dim Dr_Tran_Data As DataRow
        Try
            ' One ledger table collects every row of the bill, all with ent_no GR_NO, the SL
            ' tr_type and the 1SL sp_type; sr_no tells them apart: 0 party debit, 1 sales credit,
            ' then tax, TCS, TDS and round-off rows at 2-3, 13-18, 25, 27-28 and 21.
            Dt_Tran_Data = Dt_Data_Access.GetSchema(Js_Validation.TABLE_TRANDATA)
            Dr_Tran_Data = Dt_Tran_Data.NewRow

            Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
            Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
            Dr_Tran_Data("ent_no") = GR_NO
            Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
            Dr_Tran_Data("tr_type") = TABLE_TRTYPE
            Dr_Tran_Data("sr_no") = 0

            Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
            Dr_Tran_Data("tr_code") = objAddress.T_TR_CODE
            ' Row 0 debits the full net total to the dealer code for a cash sale or to the party
            ' code otherwise, with T_TR_CODE in tr_code as the other side.
            If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                Dr_Tran_Data("ac_code") = objAddress.T_DL_CODE
            Else
                Dr_Tran_Data("ac_code") = objAddress.T_AC_CODE
            End If
            Dr_Tran_Data("dr_amount") = objAddress.T_NET_TOT
            Dr_Tran_Data("cr_amount") = 0.0
            Dr_Tran_Data("remark_1") = objAddress.T_REMARK_1
            Dr_Tran_Data("remark_2") = ""
            Dr_Tran_Data("sp_type") = TABLE_SPTYPE
            Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
            ' Only this party row carries the computed pending flag; every other ledger row gets
            ' an empty pend.
            Dr_Tran_Data("pend") = STAUS
            Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
            Dr_Tran_Data("chq_sele") = 0
            Dr_Tran_Data("cr_amt") = 0
            Dr_Tran_Data("db_amt") = 0
            Dr_Tran_Data("chq_code") = 0
            Dr_Tran_Data("cb_ent") = 0
            Dr_Tran_Data("tik_un") = 0
            Dt_Tran_Data.Rows.Add(Dr_Tran_Data)


            '------------------------------------------------------------------------------'
            Dr_Tran_Data = Dt_Tran_Data.NewRow

            Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
            Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
            Dr_Tran_Data("ent_no") = GR_NO
            Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
            Dr_Tran_Data("tr_type") = TABLE_TRTYPE
            Dr_Tran_Data("sr_no") = 1

            Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
            ' Row 1 mirrors row 0 with tr_code and ac_code swapped, crediting T_TR_CODE with
            ' GRAND_TOT against the same party or dealer code.
            If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                Dr_Tran_Data("tr_code") = objAddress.T_DL_CODE
            Else
                Dr_Tran_Data("tr_code") = objAddress.T_AC_CODE
            End If
            Dr_Tran_Data("ac_code") = objAddress.T_TR_CODE
            Dr_Tran_Data("dr_amount") = 0.0
            Dr_Tran_Data("cr_amount") = GRAND_TOT
            Dr_Tran_Data("remark_1") = objAddress.T_REMARK_1
            Dr_Tran_Data("remark_2") = ""
            Dr_Tran_Data("sp_type") = TABLE_SPTYPE
            Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
            Dr_Tran_Data("pend") = ""
            Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
            Dr_Tran_Data("chq_sele") = 0
            Dr_Tran_Data("cr_amt") = 0
            Dr_Tran_Data("db_amt") = 0
            Dr_Tran_Data("chq_code") = 0
            Dr_Tran_Data("cb_ent") = 0
            Dr_Tran_Data("tik_un") = 0
            Dt_Tran_Data.Rows.Add(Dr_Tran_Data)
            '---------------------------------------------------------------------------------------'

            If T_IGST_AMT <> 0.0 Then
                Dr_Tran_Data = Dt_Tran_Data.NewRow

                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 2
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("ac_code") = 77
                Dr_Tran_Data("dr_amount") = 0.0
                Dr_Tran_Data("cr_amount") = T_IGST_AMT
                ' Tax rows use the party name and bill number as remark, e.g. party X and bill 12
                ' give "X BlNo.12"; rows 0 and 1 use the bill's own REMARK_1 instead.
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)

                Dr_Tran_Data = Dt_Tran_Data.NewRow

                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 3
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = 77
                Dr_Tran_Data("ac_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("dr_amount") = T_IGST_AMT
                Dr_Tran_Data("cr_amount") = 0.0
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)
            End If

            ' Entered only when T_SGST_AMT is nonzero; it writes the SGST pair on fixed code 71
            ' (sr_no 13 and 14) and also the CGST pair on fixed code 74 (sr_no 15 and 16), so CGST
            ' rows appear only alongside a nonzero SGST.
            If T_SGST_AMT <> 0.0 Then
                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 13
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("ac_code") = 71
                Dr_Tran_Data("dr_amount") = 0.0
                Dr_Tran_Data("cr_amount") = T_SGST_AMT
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)


                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 14
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = 71
                Dr_Tran_Data("ac_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("dr_amount") = T_SGST_AMT
                Dr_Tran_Data("cr_amount") = 0.0
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)

                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 15
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("ac_code") = 74
                Dr_Tran_Data("dr_amount") = 0.0
                Dr_Tran_Data("cr_amount") = T_CGST_AMT
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)

                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 16
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = 74
                Dr_Tran_Data("ac_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("dr_amount") = T_CGST_AMT
                Dr_Tran_Data("cr_amount") = 0.0
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)
            End If

            ' Cess pair on fixed code 68, sr_no 17 and 18, written only when nonzero, in the same
            ' credit-then-debit pattern as the other taxes.
            If T_CESS_AMT <> 0.0 Then
                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 17
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("ac_code") = 68
                Dr_Tran_Data("dr_amount") = 0.0
                Dr_Tran_Data("cr_amount") = T_CESS_AMT
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)


                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 18
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = 68
                Dr_Tran_Data("ac_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("dr_amount") = T_CESS_AMT
                Dr_Tran_Data("cr_amount") = 0.0
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)
            End If

            ' TCS gets a single credit row, sr_no 25 on fixed code 69, with no matching debit;
            ' with row 1 and any round-off row the credits equal the party debit, e.g. 11789.60 +
            ' 0.40 + 10 = 11800, while the tax pairs cancel out.
            If T_TCS_AMT <> 0.0 Then
                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 25
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("ac_code") = 69
                Dr_Tran_Data("dr_amount") = 0.0
                Dr_Tran_Data("cr_amount") = T_TCS_AMT
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)
            End If

            ' The TDS pair is keyed to the party code rather than T_TR_CODE, even for cash sales:
            ' sr_no 27 debits fixed code 67 with the party as tr_code, and sr_no 28 credits the
            ' party with 67 as tr_code.
            If T_TDS_AMT <> 0.0 Then
                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 27
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = objAddress.T_AC_CODE
                Dr_Tran_Data("ac_code") = 67
                Dr_Tran_Data("dr_amount") = T_TDS_AMT
                Dr_Tran_Data("cr_amount") = 0.0
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)


                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 28
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = 67
                Dr_Tran_Data("ac_code") = objAddress.T_AC_CODE
                Dr_Tran_Data("dr_amount") = 0.0
                Dr_Tran_Data("cr_amount") = T_TDS_AMT
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)
            End If

            ' Round-off row sr_no 21 on fixed code 83 appears only from the cutoff date on, since
            ' ROUNDOFF_AMT stays 0 before it; the credit is the raw T_ROUND_OFF, so a negative
            ' round-off becomes a negative credit.
            If ROUNDOFF_AMT <> 0.0 Then
                Dr_Tran_Data = Dt_Tran_Data.NewRow
                Dr_Tran_Data("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Tran_Data("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Tran_Data("ent_no") = GR_NO
                Dr_Tran_Data("ent_date") = objAddress.T_BILL_DATE
                Dr_Tran_Data("tr_type") = TABLE_TRTYPE
                Dr_Tran_Data("sr_no") = 21
                Dr_Tran_Data("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Tran_Data("tr_code") = objAddress.T_TR_CODE
                Dr_Tran_Data("ac_code") = 83
                Dr_Tran_Data("dr_amount") = 0.0
                Dr_Tran_Data("cr_amount") = objAddress.T_ROUND_OFF
                Dr_Tran_Data("remark_1") = objAddress.T_AC_NAME.ToString().Trim() + " BlNo." + objAddress.T_NCBILL_NO.ToString().Trim()
                Dr_Tran_Data("remark_2") = ""
                Dr_Tran_Data("sp_type") = TABLE_SPTYPE
                Dr_Tran_Data("cbj") = Js_Validation.TABLE_SL
                Dr_Tran_Data("pend") = ""
                Dr_Tran_Data("bill_no") = objAddress.T_BILL_NO
                Dr_Tran_Data("chq_sele") = 0
                Dr_Tran_Data("cr_amt") = 0
                Dr_Tran_Data("db_amt") = 0
                Dr_Tran_Data("chq_code") = 0
                Dr_Tran_Data("cb_ent") = 0
                Dr_Tran_Data("tik_un") = 0
                Dt_Tran_Data.Rows.Add(Dr_Tran_Data)

            End If


        Catch ex As Exception
            ' Ledger build failures also return 0, and nothing has been written yet at this point.
            MsgBox(ex.Message)
            Return False
        End Try

        '-----------------------------End Save MOVE SLS Data to TRANDATA------------------------'
        Dim Ref_HasError As Boolean = False
        ' All tables go to SaveFinal_ROLL in one call, and the quantity and outward tables may be
        ' Nothing. Ref_HasError is passed ByRef and only comes back True when the transaction
        ' rolled back, which becomes the return value 0.
        SaveFinal_ROLL(Dt_Main_Table, Dt_Detail_Table, Dt_Tran_Data, P_Dgv, Dt1, GR_NO, P_BtnClick, Ref_HasError, Dt_Detail_Qty_Table, Dt_Detail_Do_Table)

        If Ref_HasError = True Then
            Return 0
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Writes a prepared bill in one SqlTransaction on its own connection: header, ledger rows,
    ''' item lines, quantity and outward lines, then the stock_cp marks. Parameters are untyped and
    ''' late bound. When P_BtnClick is 2 the old ledger, item, quantity and outward rows of P_EntNo
    ''' are deleted just before each new set is inserted. Any exception rolls everything back, sets
    ''' p_HasError to True and shows the message; p_HasError is never reset here, so callers must
    ''' pass False in.
    ''' </summary>
    Public Sub SaveFinal_ROLL( _
                    ByVal P_Dt_Main_Table, _
                    ByVal P_Dt_Detail_Table, _
                    ByVal P_Dt_TranData_Table, _
                    ByVal P_Dgv, _
                    ByVal P_Tmp_Data_Table, _
                    ByVal P_EntNo, _
                    ByVal P_BtnClick, _
                    ByRef p_HasError, _
                    ByVal P_Dt_Qty_Detail_Table, _
                    ByVal P_Dt_Outward_Table)

        Dim AppStrg As String
        AppStrg = EltaNex.EltaNex.All_sSQL_Strg

        ' The single command created here is reused for every statement and carries the
        ' transaction; the connection is closed in Finally on both paths.
        Dim Conn As New SqlConnection(AppStrg)
        Dim Da As New SqlDataAdapter
        Dim DaCb As New SqlCommandBuilder
        Dim trn As SqlTransaction
        Dim scc As SqlCommand = Conn.CreateCommand

        Conn.Open()
        trn = Conn.BeginTransaction
        Try
            scc.Transaction = trn
            ' @ent_no is bound once and stays on the command, so each delete below filters on the
            ' same entry number; the SELECT statements simply do not reference it.
            scc.Parameters.AddWithValue("@ent_no", P_EntNo)
            scc.CommandType = CommandType.Text
            scc.CommandText = "select * from " + TABLE_NAME + ""

            ' SqlCommandBuilder derives INSERT and UPDATE commands from this SELECT, inheriting
            ' its connection and transaction; Update then sends an INSERT for a new header row or
            ' an UPDATE for the fetched one, according to each row's state.
            Da = New SqlDataAdapter(scc)
            DaCb = New SqlCommandBuilder(Da)
            Da.Update(P_Dt_Main_Table)

            If P_BtnClick = 2 Then
                ' On edit the bill's old ledger rows go first, limited to the 1SL sp_type and the
                ' company condition, so the save leaves only the rows just built in SaveData_ROLL.
                scc.CommandText = "delete from " & SybeLor.LibAlveZo.Utils.JS_Validation.TABLE_TRANDATA & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no and sp_type = '" & TABLE_SPTYPE & "'"
                scc.ExecuteNonQuery()
            End If

            scc.CommandType = CommandType.Text
            scc.CommandText = "select * from " & SybeLor.LibAlveZo.Utils.JS_Validation.TABLE_TRANDATA & ""
            Da = New SqlDataAdapter(scc)
            DaCb = New SqlCommandBuilder(Da)
            ' All ledger rows are new, so this Update only inserts.
            Da.Update(P_Dt_TranData_Table)

            If P_BtnClick = 2 Then
                ' Item lines are replaced rather than updated: every line of the entry is deleted,
                ' then the freshly numbered set is inserted after the header already exists.
                scc.CommandText = "delete from " & TABLE_NAME_DTL & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
                scc.ExecuteNonQuery()
            End If

            scc.CommandText = "select * from " + TABLE_NAME_DTL + ""
            Da = New SqlDataAdapter(scc)
            DaCb = New SqlCommandBuilder(Da)
            Da.Update(P_Dt_Detail_Table)

            If P_BtnClick = 2 Then
                ' Old quantity and outward rows are deleted on every edit, even when a spreadsheet
                ' save passes Nothing for them, so such an edit leaves the bill without those
                ' rows.
                scc.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
                scc.ExecuteNonQuery()
                scc.CommandText = "delete from i_outward_dt where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
                scc.ExecuteNonQuery()
            End If

            ' Nothing means no rows were built for this table, and its insert is skipped.
            If Not P_Dt_Qty_Detail_Table Is Nothing Then
                scc.CommandType = CommandType.Text
                scc.CommandText = "select * from " & TABLE_NAME_DTL_QTY & ""
                Da = New SqlDataAdapter(scc)
                DaCb = New SqlCommandBuilder(Da)
                Da.Update(P_Dt_Qty_Detail_Table)
            End If

            If Not P_Dt_Outward_Table Is Nothing Then
                scc.CommandType = CommandType.Text
                scc.CommandText = "SELECT * FROM I_OUTWARD_DT"
                Da = New SqlDataAdapter(scc)
                DaCb = New SqlCommandBuilder(Da)
                Da.Update(P_Dt_Outward_Table)
            End If

            ' For each saved line linked to another entry (xx_ent_no nonzero), the matching
            ' I_SL_CH_IT line identified by ent_no and sr_no is marked stock_cp 'C' inside the
            ' same transaction.
            For I As Integer = 0 To P_Dt_Detail_Table.Rows.Count - 1
                If Val(P_Dt_Detail_Table.Rows(I)("xx_ent_no").ToString()) <> 0 Then
                    scc.CommandText = "UPDATE I_SL_CH_IT set stock_cp='C' where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=" & Val(P_Dt_Detail_Table.Rows(I)("xx_ent_no").ToString()) & " and sr_no= " & Val(P_Dt_Detail_Table.Rows(I)("xx_sr_no").ToString()) & ""
                    scc.ExecuteNonQuery()
                End If
            Next

            ' Commit runs only after every step succeeds, so a failure anywhere, including the
            ' stock updates, undoes the header and all child writes together.
            trn.Commit()

        Catch ex As Exception
            ' Rollback undoes the database writes of this call, and the flag tells SaveData_ROLL
            ' to return 0.
            trn.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            If Not Conn Is Nothing Then
                Conn.Close()
                Conn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one bill by entry number inside a transaction: quantity lines, item lines, its 1SL
    ''' ledger rows, the header and outward lines, then resets stock_cp to 'P' on I_SL_CH_IT lines
    ''' linked from the grid. Returns 1 after commit and 0 after rollback, and shows no message.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer

        Dim AppStrg As String
        AppStrg = EltaNex.EltaNex.All_sSQL_Strg

        Dim Conn As New SqlConnection(AppStrg)
        Dim Da As New SqlDataAdapter
        Dim DaCb As New SqlCommandBuilder
        Dim Trans As SqlTransaction
        Dim scc As SqlCommand = Conn.CreateCommand

        Conn.Open()
        Trans = Conn.BeginTransaction
        Try
            scc.Transaction = Trans
            scc.Parameters.AddWithValue("@ent_no", P_EntNo)

            ' Child rows are removed before the header row; every delete shares @ent_no and the
            ' company condition.
            scc.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
            scc.ExecuteNonQuery()

            scc.CommandText = "delete from " & TABLE_NAME_DTL & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
            scc.ExecuteNonQuery()

            ' Only ledger rows tagged with this class's sp_type are removed, so other postings
            ' that share the entry number stay.
            scc.CommandText = "delete from " & SybeLor.LibAlveZo.Utils.JS_Validation.TABLE_TRANDATA & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no and sp_type='" & TABLE_SPTYPE & "'"
            scc.ExecuteNonQuery()

            scc.CommandText = "delete from " & TABLE_NAME & "     where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
            scc.ExecuteNonQuery()

            scc.CommandText = "delete from i_outward_dt where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
            scc.ExecuteNonQuery()

            ' The links are read from the grid the caller passes, not from the stored item lines,
            ' so the grid must still show the bill being deleted; rows 0 to Count - 2 are read,
            ' skipping the last one as the save does. A link cell whose Value is Nothing throws on
            ' ToString, which rolls the whole delete back and returns 0.
            For i As Integer = 0 To P_Dgv.Rows.Count - 2
                If Val(P_Dgv.Item("col_xx_ent_no", i).Value.ToString()) <> 0 Then
                    scc.CommandText = "UPDATE I_SL_CH_IT set stock_cp='P' where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("col_xx_ent_no", i).Value.ToString()) & " and sr_no= " & Val(P_Dgv.Item("col_xx_sr_no", i).Value.ToString()) & ""
                    scc.ExecuteNonQuery()
                End If
            Next

            ' Commit runs only after all deletes and stock resets succeed.
            Trans.Commit()
            Return 1
        Catch ex As Exception
            Trans.Rollback()
            Return 0
        Finally
            If Not Conn Is Nothing Then
                Conn.Close()
                Conn = Nothing
            End If
        End Try
    End Function
End Class
End Namespace
