' Saves, loads and deletes purchase bills across a header table, an item table, a per-item
' quantity table, a TDS book table and a shared ledger table. GetDataObj copies the first row of a
' caller-supplied query onto an Obj_T_Purchase. SaveData_ROLL turns that object, the item grid and
' a temporary quantity table into in-memory DataTables, adds paired ledger rows for the bill
' total, each tax, TDS, TCS and round off, and then hands everything to SaveFinal_ROLL.
' SaveFinal_ROLL writes all the tables inside one SQL transaction; when P_BtnClick is 2 it first
' deletes the old item, quantity, ledger and TDS rows of the entry. DataDelete_ROLL removes every
' part of one entry in one transaction, and every row built here is stamped with the company path
' and code held in shared global settings.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.DataAccess
Imports SybeLor.LibAlveZo.Utils
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.BusinessLogic
Imports EltaNex.EltaNex
Imports Js_DataGridView

Namespace BusinessLogic
''' <summary>
''' Keeps no per-bill state between calls; each save builds its own tables and its own DataAccess,
''' so one instance can serve several saves in a row.
''' </summary>
Public Class BLogic_T_Purchase
    ''' <summary>
    ''' Used only by GetDataObj; SaveData_ROLL creates a separate DataAccess of its own, so nothing
    ''' done through this field affects a save.
    ''' </summary>
    Dim Obj_DataAccess As New DataAccess

    ''' <summary>
    ''' Header table; its ENT_NO is the entry key repeated on every item, quantity and ledger row,
    ''' and in XX_ENT on the TDS row.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_PURCHASE"
    ''' <summary>
    ''' Item lines, keyed by ENT_NO plus SR_NO, where SR_NO is the grid row index plus one.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_PU_ITEM"
    ''' <summary>
    ''' Per-item quantity breakdown, filled by copying every row of the temporary table whose name
    ''' the caller passes in P_pu_detail_tbl.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL_QTY As String = "T_PU_DT"
    ''' <summary>
    ''' TDS book; purchase rows point back to the header through XX_ENT and are told apart from
    ''' other sources by SP_TYPE '1PU'.
    ''' </summary>
    Private Shared ReadOnly TABLE_TDS_NAME As String = "T_TDS_BOOK"

    ''' <summary>
    ''' Source tag written to sp_type on ledger and TDS rows and used to filter t_cash_rpd and the
    ''' ledger deletes. The TDS lookups and deletes spell out the literal '1PU' instead of reading
    ''' this field, so the two must be kept equal.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1PU"
    ''' <summary>
    ''' Written to TR_TYPE on every item row and tr_type on every ledger row of the bill.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "PU"

    ''' <summary>
    ''' Runs P_Query against P_Table through the data layer and copies only the first row into a new
    ''' Obj_T_Purchase; extra rows are ignored and an empty result gives Nothing, so callers must
    ''' test for Nothing. The query must also return the name columns read at the end (book, p_name,
    ''' d_name, b_name, st_name, trns_name, type), because indexing a DataRow by a column it lacks
    ''' throws.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Purchase

        Dim loDt As New DataTable
        loDt = Obj_DataAccess.GetRecordsByQuery(CStr(P_Table), CStr(P_Query))

        ' One object is filled field by field from row 0; nothing else in the table is looked at.
        Dim LObjAddress As New Obj_T_Purchase
        If loDt.Rows.Count > 0 Then
            LObjAddress.T_CO_PATH = loDt.Rows(0)("co_path").ToString()
            ' Numeric fields go through Val on the text form, so a NULL column (DBNull gives empty
            ' text) becomes 0, text with no leading digits becomes 0, and '12.5kg' becomes 12.5.
            LObjAddress.T_ENT_NO = Val(loDt.Rows(0)("ent_no").ToString())
            LObjAddress.T_TR_CODE = Val(loDt.Rows(0)("tr_code").ToString())
            LObjAddress.T_SRAL_NO = Val(loDt.Rows(0)("sral_no").ToString())

            LObjAddress.T_NCBILL_NO = loDt.Rows(0)("ncbill_no").ToString()
            ' Date fields are kept as the text the column produces, not parsed, and SaveData_ROLL
            ' writes that text straight back into the row.
            LObjAddress.T_BILL_DATE = loDt.Rows(0)("bill_date").ToString()
            LObjAddress.T_NCCHLN_NO = loDt.Rows(0)("ncchln_no").ToString()


            LObjAddress.T_CHLN_DATE = loDt.Rows(0)("chln_date").ToString()
            ' Read from ord_no into T_ORD_NO_2A; SaveData_ROLL writes T_ORD_NO_2A back to ORD_NO,
            ' so the pair round-trips.
            LObjAddress.T_ORD_NO_2A = loDt.Rows(0)("ord_no").ToString()
            LObjAddress.T_ORD_DATE = loDt.Rows(0)("ord_date").ToString()
            LObjAddress.T_LOT_NO = loDt.Rows(0)("lot_no").ToString()
            LObjAddress.T_DL_CODE = Val(loDt.Rows(0)("dl_code").ToString())
            LObjAddress.T_AC_CODE = Val(loDt.Rows(0)("ac_code").ToString())
            LObjAddress.T_BR_CODE = Val(loDt.Rows(0)("br_code").ToString())
            LObjAddress.T_TRNS_CODE = Val(loDt.Rows(0)("trns_code").ToString())


            LObjAddress.T_ST_CODE = Val(loDt.Rows(0)("st_code").ToString())
            LObjAddress.T_TY_CODE = Val(loDt.Rows(0)("ty_code").ToString())
            LObjAddress.T_HASTE = loDt.Rows(0)("haste").ToString()
            LObjAddress.T_TO_PCS = Val(loDt.Rows(0)("to_pcs").ToString())
            LObjAddress.T_TO_QTY = Val(loDt.Rows(0)("to_qty").ToString())
            LObjAddress.T_TO_QTY1 = Val(loDt.Rows(0)("to_qty1").ToString())
            LObjAddress.T_TO_KGS = Val(loDt.Rows(0)("to_kgs").ToString())
            LObjAddress.T_SUB_TOT = Val(loDt.Rows(0)("sub_tot").ToString())
            LObjAddress.T_NET_TOT = Val(loDt.Rows(0)("net_tot").ToString())
            LObjAddress.T_ROUND_OFF = Val(loDt.Rows(0)("round_off").ToString())
            LObjAddress.T_LR_NO = loDt.Rows(0)("lr_no").ToString()

            LObjAddress.T_LR_DATE = loDt.Rows(0)("lr_date").ToString()
            LObjAddress.T_WEIGHT = Val(loDt.Rows(0)("weight").ToString())
            LObjAddress.T_FREIGHT = Val(loDt.Rows(0)("freight").ToString())
            LObjAddress.T_DUE_DAYS = Val(loDt.Rows(0)("due_days").ToString())
            LObjAddress.T_DUE_DATE = loDt.Rows(0)("due_date").ToString()
            LObjAddress.T_STATUS = loDt.Rows(0)("status").ToString()
            LObjAddress.T_REMARK_1 = loDt.Rows(0)("remark_1").ToString()
            LObjAddress.T_REMARK_2 = loDt.Rows(0)("remark_2").ToString()
            LObjAddress.T_PER_1 = Val(loDt.Rows(0)("per_1").ToString())
            LObjAddress.T_AMT_1 = Val(loDt.Rows(0)("amt_1").ToString())

            LObjAddress.T_PER_2 = Val(loDt.Rows(0)("per_2").ToString())
            LObjAddress.T_AMT_2 = Val(loDt.Rows(0)("amt_2").ToString())
            LObjAddress.T_PER_3 = Val(loDt.Rows(0)("per_3").ToString())
            LObjAddress.T_AMT_3 = Val(loDt.Rows(0)("amt_3").ToString())
            LObjAddress.T_PER_4 = Val(loDt.Rows(0)("per_4").ToString())
            LObjAddress.T_AMT_4 = Val(loDt.Rows(0)("amt_4").ToString())
            LObjAddress.T_PER_5 = Val(loDt.Rows(0)("per_5").ToString())
            LObjAddress.T_AMT_5 = Val(loDt.Rows(0)("amt_5").ToString())
            LObjAddress.T_PER_6 = Val(loDt.Rows(0)("per_6").ToString())
            LObjAddress.T_AMT_6 = Val(loDt.Rows(0)("amt_6").ToString())

            LObjAddress.T_AL_HEAD1 = loDt.Rows(0)("al_head1").ToString()
            LObjAddress.T_AL_HEAD2 = loDt.Rows(0)("al_head2").ToString()
            LObjAddress.T_SGC = loDt.Rows(0)("sgc").ToString()
            LObjAddress.T_SEND_ENTNO = Val(loDt.Rows(0)("send_entno").ToString())
            LObjAddress.T_T_ADD = Val(loDt.Rows(0)("t_add").ToString())
            LObjAddress.T_T_LESS = Val(loDt.Rows(0)("t_less").ToString())
            LObjAddress.T_PM_1 = loDt.Rows(0)("pm_1").ToString()
            LObjAddress.T_PM_2 = loDt.Rows(0)("pm_2").ToString()
            LObjAddress.T_PM_3 = loDt.Rows(0)("pm_3").ToString()
            LObjAddress.T_PM_4 = loDt.Rows(0)("pm_4").ToString()

            LObjAddress.T_PM_5 = loDt.Rows(0)("pm_5").ToString()
            LObjAddress.T_PM_6 = loDt.Rows(0)("pm_6").ToString()
            LObjAddress.T_PM_7 = loDt.Rows(0)("pm_7").ToString()
            LObjAddress.T_PER_7 = Val(loDt.Rows(0)("per_7").ToString())
            LObjAddress.T_AMT_7 = Val(loDt.Rows(0)("amt_7").ToString())
            ' The reverse-charge flag is kept as text; SaveData_ROLL compares it with the exact
            ' string 'Yes' to choose the tax ledger codes.
            LObjAddress.T_RVRS_CHRG_YN = loDt.Rows(0)("RVRS_CHRG_YN").ToString()
            LObjAddress.T_RVRS_CHRG_AMT = Val(loDt.Rows(0)("RVRS_CHRG_AMT").ToString())
            LObjAddress.T_EXTRA_ADDLESS = Val(loDt.Rows(0)("EXTRA_ADDLESS").ToString())
            LObjAddress.T_OTH_TR_CODE = Val(loDt.Rows(0)("OTH_TR_CODE").ToString())
            LObjAddress.T_SL_BILLNO = loDt.Rows(0)("SL_BILLNO").ToString()
            LObjAddress.T_ORD_NO_NEW = loDt.Rows(0)("ORD_NO_NEW").ToString()

            ' The name fields from here down are not header columns written by SaveData_ROLL;
            ' T_AC_NAME is later used only in ledger remarks and in the error label.
            LObjAddress.T_BOOK_NAME = loDt.Rows(0)("book").ToString()
            LObjAddress.T_AC_NAME = loDt.Rows(0)("p_name").ToString()
            LObjAddress.T_DL_NAME = loDt.Rows(0)("d_name").ToString()
            LObjAddress.T_BR_NAME = loDt.Rows(0)("b_name").ToString()
            LObjAddress.T_ST_NAME = loDt.Rows(0)("st_name").ToString()
            LObjAddress.T_TRNS_NAME = loDt.Rows(0)("trns_name").ToString()
            LObjAddress.T_TYPE_NAME = loDt.Rows(0)("type").ToString()

            ' The TDS and GST percentages and amounts are passed as raw text without Val, unlike
            ' the numeric fields above; any conversion is left to the property types.
            LObjAddress.T_TDS_PER = loDt.Rows(0)("TDS_PER").ToString()
            LObjAddress.T_TDS_AMT = loDt.Rows(0)("TDS_AMT").ToString()
            LObjAddress.T_EDU_PER = loDt.Rows(0)("EDU_PER").ToString()
            LObjAddress.T_EDU_AMT = loDt.Rows(0)("EDU_AMT").ToString()
            LObjAddress.T_T_TDS_PER = loDt.Rows(0)("T_TDS_PER").ToString()
            LObjAddress.T_T_TDS_AMT = loDt.Rows(0)("T_TDS_AMT").ToString()
            LObjAddress.T_ON_TDS_AMT = loDt.Rows(0)("ON_TDS_AMT").ToString()
            ' LAST_YEAR and XX_ENTNO are loaded here, but a save writes them back only when the
            ' bill is new.
            LObjAddress.T_LAST_YEAR = loDt.Rows(0)("LAST_YEAR").ToString()
            LObjAddress.T_XX_ENTNO = loDt.Rows(0)("XX_ENTNO").ToString()
            LObjAddress.T_OPEN_CLOSE = loDt.Rows(0)("open_close").ToString()

            LObjAddress.T_TDS_CODE = Val(loDt.Rows(0)("TDS_CODE").ToString())

            LObjAddress.T_SGST_AMT = loDt.Rows(0)("SGST_AMT").ToString()
            LObjAddress.T_CGST_AMT = loDt.Rows(0)("CGST_AMT").ToString()
            LObjAddress.T_IGST_AMT = loDt.Rows(0)("IGST_AMT").ToString()
            LObjAddress.T_CESS_AMT = loDt.Rows(0)("CESS_AMT").ToString()
            LObjAddress.T_SGST_PER = loDt.Rows(0)("SGST_PER").ToString()
            LObjAddress.T_CGST_PER = loDt.Rows(0)("CGST_PER").ToString()
            LObjAddress.T_IGST_PER = loDt.Rows(0)("IGST_PER").ToString()
            LObjAddress.T_CESS_PER = loDt.Rows(0)("CESS_PER").ToString()

            ' Line-level add and rate-difference totals; T_ADD_AMT1_HEAD is trimmed, unlike the
            ' other text fields, so padding from a fixed-width column is dropped.
            LObjAddress.T_RD_AMT1 = Val(loDt.Rows(0)("RD_AMT1").ToString())
            LObjAddress.T_ADD_AMT1 = Val(loDt.Rows(0)("ADD_AMT1").ToString())
            LObjAddress.T_ADD_AMT1_HEAD = loDt.Rows(0)("ADD_AMT1_HEAD").ToString().Trim
            LObjAddress.T_TAXABLE_AMT = Val(loDt.Rows(0)("TAXABLE_AMT").ToString())

            ' TCS values drive the separate TCS ledger row and are subtracted from the
            ' purchase-side amount in SaveData_ROLL.
            LObjAddress.T_TCS_PER = Val(loDt.Rows(0)("TCS_PER").ToString())
            LObjAddress.T_TCS_AMT = Val(loDt.Rows(0)("TCS_AMT").ToString())

            LObjAddress.T_ITC_ELIGI = loDt.Rows(0)("ITC_ELIGI").ToString()
            LObjAddress.T_TDS_DATE = loDt.Rows(0)("tds_date").ToString()

            ' Audit fields are read back as text; SaveData_ROLL writes the two time fields only
            ' when they are non-blank.
            LObjAddress.T_CREATED_BY = loDt.Rows(0)("CREATED_BY").ToString()
            LObjAddress.T_CREATED_TIME = loDt.Rows(0)("CREATED_TIME").ToString()
            LObjAddress.T_MODIFY_BY = loDt.Rows(0)("MODIFY_BY").ToString()
            LObjAddress.T_MODIFY_TIME = loDt.Rows(0)("MODIFY_TIME").ToString()
        Else
            ' No matching row yields Nothing rather than an empty object, so field access on the
            ' result must be guarded.
            LObjAddress = Nothing
        End If
        Return LObjAddress
    End Function

    ''' <summary>
    ''' Builds every table for one purchase and saves them through SaveFinal_ROLL. Returns 1 on
    ''' success, 0 when any build step or the database write fails (the message is shown to the
    ''' user), and -1 when a non-zero T_ENT_NO has no stored header. T_ENT_NO 0 means a new bill;
    ''' P_BtnClick 2 selects edit behaviour in the TDS block and in SaveFinal_ROLL, and 1 resets the
    ''' TDS payment fields. DirectSave 'EXCEL' reads a reduced set of grid columns and builds no
    ''' quantity breakdown.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Purchase, ByVal P_Dgv As Js1_DataGridView, ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_pu_detail_tbl As String, ByVal P_T_Tds_Book_Code As Integer, Optional ByVal DirectSave As String = "") As Integer
        Dim RetnVal As Integer : Dim iINT As Integer
        Dim TR_CODE As Integer : Dim NCBILL_NO, BILL_DATE, SGC As String : Dim SRAL_NO As Integer

        Dim dt_main As DataTable = Nothing : Dim dr_main As DataRow
        Dim Obj_DataAccess1 As New DataAccess

        Dim dt_main_dt As DataTable : Dim dr_main_dt As DataRow
        Dim Obj_T_Pu_Item As New Obj_T_Pu_Item
        Dim Max_Ent_No As Integer : Dim sTime As String : Dim sTime1 As String

        Dim High_Level_sr_no As Integer : Dim No_Of_Rows As Integer : Dim Loop_No As Integer
        Dim dt_main_DtlQty As DataTable = Nothing

        'Main Record Of Purchase Start
        Try
            ' Edit path: the stored header row is fetched and overwritten in place; a missing row
            ' ends the call with -1 before anything is built or written.
            If objAddress.T_ENT_NO <> 0 Then
                dt_main = Obj_DataAccess1.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString())
                If dt_main Is Nothing OrElse dt_main.Rows.Count = 0 Then
                    Return -1
                End If
                dr_main = dt_main.Rows(0)
            Else
                ' New bill: an empty table with the header schema supplies a blank row, which is
                ' added to the table only further down, after its ENT_NO has been assigned.
                dt_main = Obj_DataAccess1.GetSchema(TABLE_NAME)
                dr_main = dt_main.NewRow()
            End If
            ' These copies of the bill identity are reused for every item and quantity row in the
            ' loops below.
            TR_CODE = objAddress.T_TR_CODE
            NCBILL_NO = objAddress.T_NCBILL_NO
            BILL_DATE = objAddress.T_BILL_DATE
            SGC = objAddress.T_SGC
            SRAL_NO = objAddress.T_SRAL_NO

            ' Company path and code come from the shared global settings, not from objAddress, so
            ' the header is stamped with the company currently open.
            dr_main("CO_PATH") = EltaNex.EltaNex.ccc_co_path
            dr_main("CO_CODE") = EltaNex.EltaNex.ccc_co_code
            ' For a new bill this writes 0 for now; the real number replaces it below, once
            ' GetMaxID has been read.
            dr_main("ENT_NO") = objAddress.T_ENT_NO
            dr_main("TR_CODE") = objAddress.T_TR_CODE
            dr_main("SRAL_NO") = objAddress.T_SRAL_NO
            dr_main("NCBILL_NO") = objAddress.T_NCBILL_NO
            dr_main("BILL_DATE") = objAddress.T_BILL_DATE
            dr_main("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            dr_main("CHLN_DATE") = objAddress.T_CHLN_DATE
            dr_main("ORD_NO") = objAddress.T_ORD_NO_2A
            dr_main("ORD_DATE") = objAddress.T_ORD_DATE
            dr_main("LOT_NO") = objAddress.T_LOT_NO
            dr_main("DL_CODE") = objAddress.T_DL_CODE
            dr_main("AC_CODE") = objAddress.T_AC_CODE
            dr_main("BR_CODE") = objAddress.T_BR_CODE
            dr_main("TRNS_CODE") = objAddress.T_TRNS_CODE
            dr_main("ST_CODE") = objAddress.T_ST_CODE
            dr_main("TY_CODE") = objAddress.T_TY_CODE
            dr_main("HASTE") = objAddress.T_HASTE
            dr_main("TO_PCS") = objAddress.T_TO_PCS
            dr_main("TO_QTY") = objAddress.T_TO_QTY
            dr_main("TO_QTY1") = objAddress.T_TO_QTY1
            dr_main("TO_KGS") = objAddress.T_TO_KGS
            dr_main("SUB_TOT") = objAddress.T_SUB_TOT
            dr_main("NET_TOT") = objAddress.T_NET_TOT
            dr_main("ROUND_OFF") = objAddress.T_ROUND_OFF
            dr_main("LR_NO") = objAddress.T_LR_NO
            dr_main("LR_DATE") = objAddress.T_LR_DATE
            dr_main("WEIGHT") = objAddress.T_WEIGHT
            dr_main("FREIGHT") = objAddress.T_FREIGHT
            dr_main("DUE_DAYS") = objAddress.T_DUE_DAYS
            dr_main("DUE_DATE") = objAddress.T_DUE_DATE
            dr_main("STATUS") = objAddress.T_STATUS
            dr_main("REMARK_1") = objAddress.T_REMARK_1
            dr_main("REMARK_2") = objAddress.T_REMARK_2
            dr_main("PER_1") = objAddress.T_PER_1
            dr_main("AMT_1") = objAddress.T_AMT_1
            dr_main("PER_2") = objAddress.T_PER_2
            dr_main("AMT_2") = objAddress.T_AMT_2
            dr_main("PER_3") = objAddress.T_PER_3
            dr_main("AMT_3") = objAddress.T_AMT_3
            dr_main("PER_4") = objAddress.T_PER_4
            dr_main("AMT_4") = objAddress.T_AMT_4
            dr_main("PER_5") = objAddress.T_PER_5
            dr_main("AMT_5") = objAddress.T_AMT_5
            dr_main("PER_6") = objAddress.T_PER_6
            dr_main("AMT_6") = objAddress.T_AMT_6
            dr_main("AL_HEAD1") = objAddress.T_AL_HEAD1
            dr_main("AL_HEAD2") = objAddress.T_AL_HEAD2
            ' SGC is also copied onto every item line through the local captured earlier.
            dr_main("SGC") = objAddress.T_SGC
            dr_main("SEND_ENTNO") = objAddress.T_SEND_ENTNO
            dr_main("T_ADD") = objAddress.T_T_ADD
            dr_main("T_LESS") = objAddress.T_T_LESS
            dr_main("PM_1") = objAddress.T_PM_1
            dr_main("PM_2") = objAddress.T_PM_2
            dr_main("PM_3") = objAddress.T_PM_3
            dr_main("PM_4") = objAddress.T_PM_4
            dr_main("PM_5") = objAddress.T_PM_5
            dr_main("PM_6") = objAddress.T_PM_6
            dr_main("PM_7") = objAddress.T_PM_7
            dr_main("PER_7") = objAddress.T_PER_7
            dr_main("AMT_7") = objAddress.T_AMT_7
            ' GST, TDS and reverse-charge values are stored on the header as given; the ledger
            ' rows below read the same properties again rather than these columns.
            dr_main("SGST_AMT") = objAddress.T_SGST_AMT
            dr_main("CGST_AMT") = objAddress.T_CGST_AMT
            dr_main("IGST_AMT") = objAddress.T_IGST_AMT
            dr_main("CESS_AMT") = objAddress.T_CESS_AMT
            dr_main("SGST_PER") = objAddress.T_SGST_PER
            dr_main("CGST_PER") = objAddress.T_CGST_PER
            dr_main("IGST_PER") = objAddress.T_IGST_PER
            dr_main("CESS_PER") = objAddress.T_CESS_PER
            dr_main("TDS_PER") = objAddress.T_TDS_PER
            dr_main("TDS_AMT") = objAddress.T_TDS_AMT
            dr_main("EDU_PER") = objAddress.T_EDU_PER
            dr_main("EDU_AMT") = objAddress.T_EDU_AMT
            dr_main("T_TDS_PER") = objAddress.T_T_TDS_PER
            dr_main("T_TDS_AMT") = objAddress.T_T_TDS_AMT
            dr_main("ON_TDS_AMT") = objAddress.T_ON_TDS_AMT
            dr_main("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            dr_main("RVRS_CHRG_YN") = objAddress.T_RVRS_CHRG_YN
            dr_main("RVRS_CHRG_AMT") = objAddress.T_RVRS_CHRG_AMT
            dr_main("EXTRA_ADDLESS") = objAddress.T_EXTRA_ADDLESS
            dr_main("OTH_TR_CODE") = objAddress.T_OTH_TR_CODE
            dr_main("SL_BILLNO") = objAddress.T_SL_BILLNO
            ' TDS_CODE is stored on the header only; the TDS book row uses P_T_Tds_Book_Code for
            ' its head instead.
            dr_main("TDS_CODE") = objAddress.T_TDS_CODE
            dr_main("ORD_NO_NEW") = objAddress.T_ORD_NO_NEW
            dr_main("RD_AMT1") = objAddress.T_RD_AMT1
            dr_main("ADD_AMT1") = objAddress.T_ADD_AMT1
            dr_main("ADD_AMT1_HEAD") = objAddress.T_ADD_AMT1_HEAD
            dr_main("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
            dr_main("TCS_PER") = objAddress.T_TCS_PER
            dr_main("TCS_AMT") = objAddress.T_TCS_AMT
            dr_main("ITC_ELIGI") = objAddress.T_ITC_ELIGI
            dr_main("TDS_DATE") = objAddress.T_TDS_DATE
            dr_main("CREATED_BY") = objAddress.T_CREATED_BY
            dr_main("MODIFY_BY") = objAddress.T_MODIFY_BY
            ' A blank created time leaves the column unassigned, so an edited row keeps its stored
            ' value and a new row keeps the schema default.
            If objAddress.T_CREATED_TIME = "" Then
            Else
                dr_main("CREATED_TIME") = objAddress.T_CREATED_TIME
            End If
            ' Same rule for the modify time: only a non-blank value is written.
            If objAddress.T_MODIFY_TIME = "" Then
            Else
                dr_main("MODIFY_TIME") = objAddress.T_MODIFY_TIME
            End If
            ' LAST_YEAR and XX_ENTNO are written only when the bill is first created, so editing
            ' never changes them.
            If objAddress.T_ENT_NO = 0 Then
                dr_main("LAST_YEAR") = objAddress.T_LAST_YEAR
                dr_main("XX_ENTNO") = objAddress.T_XX_ENTNO
            End If

            If objAddress.T_ENT_NO = 0 Then
                ' New ENT_NO is the table's current maximum plus one, e.g. a maximum of 120 gives
                ' 121. objAddress.T_ENT_NO is left holding the maximum (120), so the code below
                ' reads the new number back from the row into Max_Ent_No instead of using
                ' objAddress.
                objAddress.T_ENT_NO = Obj_DataAccess1.GetMaxID(TABLE_NAME, "ENT_NO")
                dr_main("ENT_NO") = objAddress.T_ENT_NO + 1
                ' Only a new row is added; an edited row is already part of the fetched table.
                dt_main.Rows.Add(dr_main)
            End If
            ' Max_Ent_No is the key stamped on every item, quantity, ledger and TDS row built
            ' below, on both new and edited bills.
            Max_Ent_No = CInt(dr_main("ent_no").ToString())
        Catch ex As Exception
            ' A failure while building the header stops the save with 0; nothing has been sent to
            ' the database at this point.
            MsgBox(ex.Message)
            Return 0
        End Try
        'Main Record Of Purchase End

        'Detail Record Of Purchase Start  
        Try
            dt_main_dt = Nothing

            sTime = Now.Minute.ToString
            sTime1 = Now.Second.ToString
            ' The loop stops at Rows.Count - 2, so the grid's last row is never saved; with 4
            ' rows, indices 0 to 2 become SR_NO 1 to 3. The schema table is created on the first
            ' pass only, so every item row lands in the same DataTable.
            For High_Level_sr_no = 0 To P_Dgv.Rows.Count - 2
                If High_Level_sr_no = 0 Then dt_main_dt = Obj_DataAccess1.GetSchema(TABLE_NAME_DTL)
                dr_main_dt = dt_main_dt.NewRow()
                '++++++++++++++++++++++++++++++++++++++++++++++++
                dr_main_dt("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                dr_main_dt("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                ' Each item line carries the header's ENT_NO and TR_CODE plus the bill number,
                ' date and SGC captured before the header block.
                dr_main_dt("ENT_NO") = Max_Ent_No
                dr_main_dt("SR_NO") = High_Level_sr_no + 1
                dr_main_dt("TR_TYPE") = TABLE_TRTYPE
                dr_main_dt("TR_CODE") = objAddress.T_TR_CODE
                dr_main_dt("NCBILL_NO") = NCBILL_NO.ToString()
                dr_main_dt("BILL_DATE") = BILL_DATE.ToString()
                dr_main_dt("SGC") = SGC.ToString()

                ' EXCEL rows take only item, pieces, quantity, rate, unit, amount, GST, first
                ' discount and add amounts from the grid; every other numeric column is set to 0
                ' and the six remark columns are blanked.
                If DirectSave = "EXCEL" Then
                    dr_main_dt("ITEM_CODE") = P_Dgv("col_item_cd", High_Level_sr_no).Value
                    dr_main_dt("IT_DISC1") = ""
                    dr_main_dt("IT_DISC2") = ""
                    dr_main_dt("IT_DISC3") = ""
                    dr_main_dt("IT_DISC4") = ""
                    dr_main_dt("IT_DISC5") = ""
                    dr_main_dt("IT_DISC6") = ""
                    dr_main_dt("IT_FLD") = 0
                    dr_main_dt("IT_CUT") = 0
                    dr_main_dt("IT_CHADTI") = 0
                    dr_main_dt("IT_PCS") = Val(P_Dgv("col_pcs", High_Level_sr_no).Value)
                    dr_main_dt("IT_QTY") = Val(P_Dgv("col_qty", High_Level_sr_no).Value)
                    ' IT_QTY1 is filled from col_qty, the same source as IT_QTY, because this path
                    ' reads no second quantity column.
                    dr_main_dt("IT_QTY1") = Val(P_Dgv("col_qty", High_Level_sr_no).Value)
                    dr_main_dt("IT_KGS") = 0
                    dr_main_dt("IT_MRP") = 0
                    dr_main_dt("IT_RATE") = Val(P_Dgv("col_rate", High_Level_sr_no).Value)
                    dr_main_dt("UNIT_CODE") = Val(P_Dgv("col_unit_cd", High_Level_sr_no).Value)
                    dr_main_dt("IT_AMOUNT") = Val(P_Dgv("col_amt", High_Level_sr_no).Value)
                    dr_main_dt("DISC_PER1") = 0
                    dr_main_dt("DISC_AMT1") = 0
                    dr_main_dt("DISC_PER2") = 0
                    dr_main_dt("DISC_AMT2") = 0
                    dr_main_dt("DISC_PER3") = 0.0
                    dr_main_dt("DISC_AMT3") = 0.0
                    dr_main_dt("DISC_PER5") = 0

                    dr_main_dt("DISC_AMT5") = 0.0
                    dr_main_dt("VAT_PER1") = 0
                    dr_main_dt("VAT_AMT1") = 0
                    dr_main_dt("VAT_PER2") = 0
                    dr_main_dt("VAT_AMT2") = 0
                    dr_main_dt("XX_ENT_NO") = 0
                    dr_main_dt("XX_SR_NO") = 0
                    dr_main_dt("IT_NET_AMOUNT") = Val(P_Dgv("col_amt", High_Level_sr_no).Value)
                    dr_main_dt("FOLD_PER") = 0
                    dr_main_dt("FOLD_AMT") = 0
                    ' Imported lines are all marked STOCK_CP 'P', while the grid path takes the
                    ' value from col_stock_cp.
                    dr_main_dt("STOCK_CP") = "P"
                    dr_main_dt("SGST_P") = Val(P_Dgv("col_sgst_p", High_Level_sr_no).Value)
                    dr_main_dt("SGST_A") = Val(P_Dgv("col_sgst_a", High_Level_sr_no).Value)
                    dr_main_dt("CGST_P") = Val(P_Dgv("col_cgst_p", High_Level_sr_no).Value)

                    dr_main_dt("CGST_A") = Val(P_Dgv("col_cgst_a", High_Level_sr_no).Value)
                    dr_main_dt("IGST_P") = Val(P_Dgv("col_igst_p", High_Level_sr_no).Value)
                    dr_main_dt("IGST_A") = Val(P_Dgv("col_igst_a", High_Level_sr_no).Value)
                    dr_main_dt("TOT_GST_P") = Val(P_Dgv("col_tot_gst_p", High_Level_sr_no).Value)
                    dr_main_dt("TOT_GST_A") = Val(P_Dgv("col_tot_gst_a", High_Level_sr_no).Value)
                    dr_main_dt("DIS_PER1") = 0
                    dr_main_dt("DIS_AMT1") = Val(P_Dgv("col_dis_amt1", High_Level_sr_no).Value)
                    dr_main_dt("DIS_PER2") = 0
                    dr_main_dt("DIS_AMT2") = 0
                    dr_main_dt("RD_RATE1") = 0
                    dr_main_dt("RD_AMT1") = 0
                    dr_main_dt("ADD_PER1") = 0
                    dr_main_dt("ADD_AMT1") = Val(P_Dgv("col_Add_Amt1", High_Level_sr_no).Value)
                    dr_main_dt("HSN_CODE") = ""
                    dr_main_dt("CESS_P") = 0
                    dr_main_dt("CESS_A") = 0

                    dr_main_dt("NET_MRP") = 0

                    ' Net add/less is the add amount minus the discount, e.g. col_dis_amt1 50 and
                    ' col_Add_Amt1 20 give -30. IT_TAXABLE adds that to the amount, 1000 - 50 + 20
                    ' = 970, and IT_FINAL adds TOT_GST_A, so 970 + 174.6 = 1144.6.
                    dr_main_dt("IT_ADLS") = -Val(P_Dgv("col_dis_amt1", High_Level_sr_no).Value) + Val(P_Dgv("col_Add_Amt1", High_Level_sr_no).Value)
                    dr_main_dt("IT_TAXABLE") = Val(P_Dgv("col_amt", High_Level_sr_no).Value) - Val(P_Dgv("col_dis_amt1", High_Level_sr_no).Value) + Val(P_Dgv("col_Add_Amt1", High_Level_sr_no).Value)
                    dr_main_dt("IT_FINAL") = dr_main_dt("IT_TAXABLE") + dr_main_dt("TOT_GST_A")
                Else
                    ' Every value is looked up by grid column name, so the grid must contain each
                    ' column named in this branch for a grid save to succeed.
                    dr_main_dt("ITEM_CODE") = P_Dgv("col_item_cd", High_Level_sr_no).Value
                    dr_main_dt("IT_DISC1") = P_Dgv("col_rem1", High_Level_sr_no).Value
                    dr_main_dt("IT_DISC2") = P_Dgv("col_rem2", High_Level_sr_no).Value
                    dr_main_dt("IT_DISC3") = P_Dgv("col_rem3", High_Level_sr_no).Value
                    dr_main_dt("IT_DISC4") = P_Dgv("col_rem4", High_Level_sr_no).Value
                    dr_main_dt("IT_DISC5") = P_Dgv("col_rem5", High_Level_sr_no).Value
                    dr_main_dt("IT_DISC6") = P_Dgv("col_rem6", High_Level_sr_no).Value
                    dr_main_dt("IT_FLD") = Val(P_Dgv("col_fold", High_Level_sr_no).Value)
                    dr_main_dt("IT_CUT") = Val(P_Dgv("col_cut", High_Level_sr_no).Value)
                    dr_main_dt("IT_CHADTI") = Val(P_Dgv("col_chadti", High_Level_sr_no).Value)
                    dr_main_dt("IT_PCS") = Val(P_Dgv("col_pcs", High_Level_sr_no).Value)
                    dr_main_dt("IT_QTY") = Val(P_Dgv("col_qty", High_Level_sr_no).Value)
                    dr_main_dt("IT_QTY1") = Val(P_Dgv("col_qty1", High_Level_sr_no).Value)
                    dr_main_dt("IT_KGS") = Val(P_Dgv("col_kgs", High_Level_sr_no).Value)
                    dr_main_dt("IT_MRP") = Val(P_Dgv("col_mrp", High_Level_sr_no).Value)
                    dr_main_dt("IT_RATE") = Val(P_Dgv("col_rate", High_Level_sr_no).Value)
                    dr_main_dt("UNIT_CODE") = Val(P_Dgv("col_unit_cd", High_Level_sr_no).Value)
                    dr_main_dt("IT_AMOUNT") = Val(P_Dgv("col_amt", High_Level_sr_no).Value)
                    dr_main_dt("DISC_PER1") = Val(P_Dgv("col_adls_p1", High_Level_sr_no).Value)
                    dr_main_dt("DISC_AMT1") = Val(P_Dgv("col_adls_a1", High_Level_sr_no).Value)
                    dr_main_dt("DISC_PER2") = Val(P_Dgv("col_adls_p2", High_Level_sr_no).Value)
                    dr_main_dt("DISC_AMT2") = Val(P_Dgv("col_adls_a2", High_Level_sr_no).Value)

                    ' DISC_PER3 and DISC_AMT3 are written as 0 in both branches; no grid column
                    ' feeds them.
                    dr_main_dt("DISC_PER3") = 0.0
                    dr_main_dt("DISC_AMT3") = 0.0
                    dr_main_dt("DISC_PER5") = Val(P_Dgv("col_adls_p5", High_Level_sr_no).Value)
                    dr_main_dt("DISC_AMT5") = Val(P_Dgv("col_adls_a5", High_Level_sr_no).Value)

                    dr_main_dt("VAT_PER1") = Val(P_Dgv("col_vat_p1", High_Level_sr_no).Value)
                    dr_main_dt("VAT_AMT1") = Val(P_Dgv("col_vat_a1", High_Level_sr_no).Value)
                    dr_main_dt("VAT_PER2") = Val(P_Dgv("col_vat_p2", High_Level_sr_no).Value)
                    dr_main_dt("VAT_AMT2") = Val(P_Dgv("col_vat_a2", High_Level_sr_no).Value)

                    ' IT_NET_AMOUNT comes from the grid's own net column here, whereas the EXCEL
                    ' branch copies the plain amount.
                    dr_main_dt("IT_NET_AMOUNT") = Val(P_Dgv("col_net_amt", High_Level_sr_no).Value)
                    dr_main_dt("XX_ENT_NO") = Val(P_Dgv("col_xx_ent_no", High_Level_sr_no).Value)
                    dr_main_dt("XX_SR_NO") = Val(P_Dgv("col_xx_sr_no", High_Level_sr_no).Value)
                    dr_main_dt("STOCK_CP") = P_Dgv("col_stock_cp", High_Level_sr_no).Value.ToString
                    dr_main_dt("FOLD_PER") = Val(P_Dgv("col_fold_per", High_Level_sr_no).Value)
                    dr_main_dt("FOLD_AMT") = Val(P_Dgv("col_fold_amt", High_Level_sr_no).Value)
                    dr_main_dt("SGST_P") = Val(P_Dgv("col_sgst_p", High_Level_sr_no).Value)
                    dr_main_dt("SGST_A") = Val(P_Dgv("col_sgst_a", High_Level_sr_no).Value)
                    dr_main_dt("CGST_P") = Val(P_Dgv("col_cgst_p", High_Level_sr_no).Value)
                    dr_main_dt("CGST_A") = Val(P_Dgv("col_cgst_a", High_Level_sr_no).Value)

                    dr_main_dt("IGST_P") = Val(P_Dgv("col_igst_p", High_Level_sr_no).Value)
                    dr_main_dt("IGST_A") = Val(P_Dgv("col_igst_a", High_Level_sr_no).Value)
                    dr_main_dt("CESS_P") = Val(P_Dgv("col_cess_p", High_Level_sr_no).Value)
                    dr_main_dt("CESS_A") = Val(P_Dgv("col_cess_a", High_Level_sr_no).Value)
                    dr_main_dt("TOT_GST_P") = Val(P_Dgv("col_tot_gst_p", High_Level_sr_no).Value)
                    dr_main_dt("TOT_GST_A") = Val(P_Dgv("col_tot_gst_a", High_Level_sr_no).Value)
                    dr_main_dt("DIS_PER1") = Val(P_Dgv("col_dis_per1", High_Level_sr_no).Value)
                    dr_main_dt("DIS_AMT1") = Val(P_Dgv("col_dis_amt1", High_Level_sr_no).Value)
                    dr_main_dt("DIS_PER2") = Val(P_Dgv("col_dis_per2", High_Level_sr_no).Value)
                    dr_main_dt("DIS_AMT2") = Val(P_Dgv("col_dis_amt2", High_Level_sr_no).Value)
                    dr_main_dt("RD_RATE1") = Val(P_Dgv("col_rd_rate1", High_Level_sr_no).Value)
                    dr_main_dt("RD_AMT1") = Val(P_Dgv("col_rd_amt1", High_Level_sr_no).Value)
                    dr_main_dt("ADD_PER1") = Val(P_Dgv("col_add_per1", High_Level_sr_no).Value)
                    dr_main_dt("ADD_AMT1") = Val(P_Dgv("col_add_amt1", High_Level_sr_no).Value)
                    ' HSN_CODE is copied as the raw cell value without Val, unlike the numeric
                    ' cells around it.
                    dr_main_dt("HSN_CODE") = P_Dgv("col_hsn_code", High_Level_sr_no).Value
                    'Added On 06/04/2023 Start
                    Dim sTotAdLs, sTaxable, sTotInvValue As Decimal
                    ' Net add/less for the line is the add amount less col_rd_amt1, both discount
                    ' amounts and the first add/less amount, e.g. 20 - 10 - 50 - 5 - 15 = -60.
                    ' Taxable is the amount plus that net, 1000 - 60 = 940, and the final value
                    ' adds the line's total GST, 940 + 169.2 = 1109.2.
                    sTotAdLs = Val(P_Dgv("col_add_amt1", High_Level_sr_no).Value) - Val(P_Dgv("col_rd_amt1", High_Level_sr_no).Value) - Val(P_Dgv("col_dis_amt1", High_Level_sr_no).Value) - Val(P_Dgv("col_dis_amt2", High_Level_sr_no).Value) - Val(P_Dgv("col_adls_a1", High_Level_sr_no).Value)
                    dr_main_dt("IT_ADLS") = sTotAdLs
                    sTaxable = Val(P_Dgv("col_amt", High_Level_sr_no).Value) + sTotAdLs
                    dr_main_dt("IT_TAXABLE") = sTaxable
                    sTotInvValue = sTaxable + Val(P_Dgv("col_tot_gst_a", High_Level_sr_no).Value)
                    dr_main_dt("IT_FINAL") = sTotInvValue
                    dr_main_dt("NET_MRP") = Val(P_Dgv("col_net_mrp", High_Level_sr_no).Value)
                End If

                ' Rows are only collected here; SaveFinal_ROLL inserts them later in the shared
                ' transaction.
                dt_main_dt.Rows.Add(dr_main_dt)
            Next

        Catch ex As Exception
            ' A failure on any grid row abandons the whole save with 0, so a partial item list is
            ' never written.
            MsgBox(ex.Message)
            Return 0
        End Try
        'Detail Record Of Purchase end 

        'MultiColor/ Multisize/ Multiqty ki detail.
        Dim Obj_T_Pu_Item_Qty As New Obj_T_Pu_Dt

        'start purchase detail also
        If DirectSave = "EXCEL" Then
        Else
            ' The quantity breakdown is built only for grid saves; on the EXCEL path
            ' dt_main_DtlQty stays Nothing and SaveFinal_ROLL skips its insert, though on edit it
            ' still deletes the old breakdown.
            dt_main_DtlQty = Nothing : Dim dr_main_DtlQty As DataRow
            Try
                Dim dtt_quantity As New DataTable
                ' P_pu_detail_tbl is a table name, padded with spaces, and every row of that table
                ' is copied with no filter, so it must hold only this bill's breakdown.
                dtt_quantity = Obj_DataAccess1.GetAllRecords(" " & P_pu_detail_tbl & " ")

                ' An empty temporary table gives No_Of_Rows -1, so the loop does not run and
                ' dt_main_DtlQty stays Nothing.
                No_Of_Rows = dtt_quantity.Rows.Count - 1
                For Loop_No = 0 To No_Of_Rows

                    ' The schema table is created on the first pass only, so all breakdown rows
                    ' share one DataTable.
                    If Loop_No = 0 Then dt_main_DtlQty = Obj_DataAccess1.GetSchema(TABLE_NAME_DTL_QTY)
                    dr_main_DtlQty = dt_main_DtlQty.NewRow()

                    dr_main_DtlQty("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                    dr_main_DtlQty("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                    dr_main_DtlQty("ENT_NO") = Max_Ent_No
                    dr_main_DtlQty("TR_CODE") = objAddress.T_TR_CODE
                    ' SR_NO and NO_SR come from the temporary table and tie each breakdown row to
                    ' its item line, while ENT_NO, TR_CODE and SRAL_NO are always set to this
                    ' bill's values.
                    dr_main_DtlQty("SR_NO") = dtt_quantity.Rows(Loop_No)("sr_no").ToString()
                    dr_main_DtlQty("NO_SR") = dtt_quantity.Rows(Loop_No)("no_sr").ToString()
                    dr_main_DtlQty("SRAL_NO") = SRAL_NO
                    dr_main_DtlQty("QTY") = dtt_quantity.Rows(Loop_No)("qty").ToString()
                    dr_main_DtlQty("REMARK_1") = dtt_quantity.Rows(Loop_No)("remark_1").ToString()
                    dr_main_DtlQty("FR_AMT") = dtt_quantity.Rows(Loop_No)("fr_amt").ToString()
                    dr_main_DtlQty("PCS") = dtt_quantity.Rows(Loop_No)("pcs").ToString()
                    dr_main_DtlQty("WEIGHT") = dtt_quantity.Rows(Loop_No)("weight").ToString()
                    dr_main_DtlQty("TOTAL_QTY") = dtt_quantity.Rows(Loop_No)("total_qty").ToString()
                    dr_main_DtlQty("CP") = dtt_quantity.Rows(Loop_No)("CP").ToString()
                    dr_main_DtlQty("IT_DT_PCS") = dtt_quantity.Rows(Loop_No)("IT_DT_PCS").ToString()
                    dr_main_DtlQty("IT_DT_NETQTY") = dtt_quantity.Rows(Loop_No)("IT_DT_NETQTY").ToString()
                    dr_main_DtlQty("COLOUR_CODE") = dtt_quantity.Rows(Loop_No)("COLOUR_CODE").ToString()
                    dr_main_DtlQty("SIZE_CODE") = dtt_quantity.Rows(Loop_No)("SIZE_CODE").ToString()
                    dr_main_DtlQty("ITEM_SERIALNO") = dtt_quantity.Rows(Loop_No)("ITEM_SERIALNO").ToString()
                    dr_main_DtlQty("ITEM_COLOUR") = dtt_quantity.Rows(Loop_No)("ITEM_COLOUR").ToString()
                    ' FR_DATE comes from the Obj_T_Pu_Dt created above, not from the temporary
                    ' table; a blank value leaves the column unassigned.
                    If Obj_T_Pu_Item_Qty.T_FR_DATE = "" Then
                    Else
                        dr_main_DtlQty("FR_DATE") = Obj_T_Pu_Item_Qty.T_FR_DATE
                    End If

                    dt_main_DtlQty.Rows.Add(dr_main_DtlQty)
                Next
                dtt_quantity = Nothing
                dr_main_DtlQty = Nothing
            Catch ex As Exception
                ' A failure while copying the breakdown ends the save with 0; nothing has been
                ' written yet.
                MsgBox(ex.Message)
                Return 0
            End Try
        End If

        'End purchase detail also 

        'Pend Part Start

        Dim pend As String = "P"
        ' Remark text shared by the TDS book row and the two TDS ledger rows; it stays empty when
        ' the bill has no TDS.
        Dim Math_Tdscode As String = ""
        Dim Chk_Adjust_dt As New DataTable
        ' Sums adjustments minus discounts already recorded against this entry in t_cash_rpd (this
        ' source only, new = 'N'). When that net equals T_NET_TOT the party ledger row gets pend
        ' 'C', otherwise 'P'; e.g. adjust 5100 with discount 100 against a net total of 5000 gives
        ' 'C'. With no matching rows the SUM is NULL, Val turns it into 0, and only a zero net
        ' total then matches.
        Chk_Adjust_dt = Obj_DataAccess1.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path='" & EltaNex.EltaNex.ccc_co_path & "' and sp_type = '" & TABLE_SPTYPE & "' and xx_ent = " & Max_Ent_No & " and new='N'", Nothing)
        If Chk_Adjust_dt.Rows.Count > 0 Then
            If objAddress.T_NET_TOT = Val(Chk_Adjust_dt.Rows(0)("Adjust_Amt").ToString()) Then
                pend = "C"
            End If
        End If
        ' The table is released here, so SaveFinal_ROLL receives Nothing for its P_Tmp_Data_Table
        ' argument.
        Chk_Adjust_dt = Nothing
        'Pend Part End
        'Start TDS Part
        Dim Obj_T_Tds_Book As New Obj_T_Tds_Book

        Dim dt_maintds As DataTable = Nothing : Dim dr_maintds As DataRow

        Dim Loop_No_TDS As Integer

        ' The TDS book row is built only when the total TDS amount is non-zero; otherwise
        ' dt_maintds stays Nothing, which makes SaveFinal_ROLL delete any old TDS row on edit.
        If objAddress.T_T_TDS_AMT <> 0 Then
            dt_maintds = Nothing : iINT = 0 : Loop_No_TDS = 0
            Try
                dt_maintds = Obj_DataAccess1.GetSchema(TABLE_TDS_NAME)
                ' On edit (P_BtnClick 2) an existing TDS row linked by XX_ENT is reused and keeps
                ' its ENT_NO and SRAL_NO. When none is found, or on a new save, a fresh row gets
                ' SRAL_NO = maximum + 1 here and ENT_NO = maximum + 1 further down.
                If P_BtnClick = 2 Then
                    dt_maintds = Obj_DataAccess1.GetRecordsByQuery(TABLE_TDS_NAME, "XX_ENT = " & Max_Ent_No & " and sp_type = '1PU'")
                    If dt_maintds Is Nothing OrElse dt_maintds.Rows.Count = 0 Then
                        dt_maintds = Obj_DataAccess1.GetSchema(TABLE_TDS_NAME)
                        dr_maintds = dt_maintds.NewRow()
                        iINT = 0
                        Loop_No_TDS = Obj_DataAccess1.GetMaxID(TABLE_TDS_NAME, "SRAL_NO")
                        Loop_No_TDS = Loop_No_TDS + 1
                    Else
                        dr_maintds = dt_maintds.Rows(0)
                        iINT = CInt(dt_maintds.Rows(0)("ENT_NO"))
                    End If
                Else
                    dt_maintds = Obj_DataAccess1.GetSchema(TABLE_TDS_NAME)
                    dr_maintds = dt_maintds.NewRow()
                    iINT = 0
                    Loop_No_TDS = Obj_DataAccess1.GetMaxID(TABLE_TDS_NAME, "SRAL_NO")
                    Loop_No_TDS = Loop_No_TDS + 1
                End If
                ' e.g. T_T_TDS_PER 2 and T_ON_TDS_AMT 50000 give 'TDS @ 2% On Rs. 50000'.
                Math_Tdscode = "TDS @ " & objAddress.T_T_TDS_PER.ToString.Trim & "% On Rs. " & objAddress.T_ON_TDS_AMT.ToString.Trim

                '++++++++++++++++++++++++++++++++++++++++++++++++
                dr_maintds("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                dr_maintds("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                ' iINT is 0 for a fresh row, so ENT_NO is first set to 0 and replaced below; a
                ' reused row keeps its own number.
                dr_maintds("ENT_NO") = iINT
                If iINT = 0 Then
                    dr_maintds("SRAL_NO") = Loop_No_TDS
                End If
                dr_maintds("ENT_DATE") = objAddress.T_TDS_DATE
                dr_maintds("AC_CODE") = objAddress.T_AC_CODE ' Party Code
                ' The TDS head comes from the caller's P_T_Tds_Book_Code, which is also the
                ' account on the TDS ledger pair below.
                dr_maintds("HD_CODE") = P_T_Tds_Book_Code ' "PAYMENT OF TDS"
                dr_maintds("AMOUNT") = objAddress.T_ON_TDS_AMT ' Tds on Amount

                dr_maintds("TDS_P") = objAddress.T_TDS_PER
                dr_maintds("SUR_P") = 0.0
                dr_maintds("EDU_P") = objAddress.T_EDU_PER
                dr_maintds("TDS_A") = objAddress.T_TDS_AMT
                dr_maintds("SUR_A") = 0.0
                dr_maintds("EDU_A") = objAddress.T_EDU_AMT
                dr_maintds("TDS_PER") = objAddress.T_T_TDS_PER
                dr_maintds("TDS_AMT") = objAddress.T_T_TDS_AMT

                dr_maintds("XX_ENT") = Max_Ent_No
                dr_maintds("SP_TYPE") = TABLE_SPTYPE
                dr_maintds("NCBILL_NO") = objAddress.T_NCBILL_NO
                dr_maintds("REMARK_1") = Math_Tdscode
                dr_maintds("CHALLAN_CP") = "C"

                ' Payment fields are reset only when P_BtnClick is 1, so an edited TDS row keeps
                ' whatever challan, cheque and payment details it already held.
                If P_BtnClick = 1 Then
                    dr_maintds("CHQ_DDNO") = ""
                    dr_maintds("BSR_CODE") = ""
                    dr_maintds("TRNS_VOU") = ""
                    dr_maintds("TAX_CD") = ""
                    dr_maintds("PAY_DATE") = objAddress.T_TDS_DATE
                    dr_maintds("CRT_DT") = objAddress.T_TDS_DATE
                End If


                ' Only a fresh row is numbered and added; a reused row is already in the fetched
                ' table and is saved as an edit of that row.
                If iINT = 0 Then
                    iINT = Obj_DataAccess1.GetMaxID(TABLE_TDS_NAME, "ENT_NO")
                    dr_maintds("ENT_NO") = iINT + 1
                    dt_maintds.Rows.Add(dr_maintds)
                End If
            Catch ex As Exception
                ' A failure in the TDS block ends the save with 0 before any ledger row is built.
                MsgBox(ex.Message)
                Return 0
            End Try
        End If
        'End TDS Part

        'Start Tran Data On 03/07/2023 Start
        Dim Tr_Code_Desti As Integer
        ' Counter account for the ledger is T_OTH_TR_CODE when it is non-zero, otherwise the
        ' bill's own TR_CODE; it sits opposite the party on the main pair and opposite the tax
        ' code on every pair that is not reverse charge.
        Tr_Code_Desti = objAddress.T_OTH_TR_CODE ' LO_Purc_ac 
        If Tr_Code_Desti = 0 Then Tr_Code_Desti = objAddress.T_TR_CODE ' Party Code
        'Purchase Entry Start 
        Dim sSgst, sIgst, sCgst, sCess As Decimal
        Dim Tot_Taxes, Round_Off_Amt As Decimal
        Dim TCS_Amt As Decimal
        Tot_Taxes = 0 : Round_Off_Amt = 0
        sSgst = objAddress.T_SGST_AMT
        sCgst = objAddress.T_CGST_AMT
        sIgst = objAddress.T_IGST_AMT
        sCess = objAddress.T_CESS_AMT
        TCS_Amt = objAddress.T_TCS_AMT
        Tot_Taxes = sSgst + sCgst + sIgst


        'Defined in Module_All
        TInvDate = objAddress.T_BILL_DATE
        ' TInvDate and TRoundOffDt are shared values declared outside this class; the comparison
        ' below picks how the round off is treated.
        Dim Net_Amt_Ptbk As Decimal = 0
        ' From TRoundOffDt onward the round off is kept out of the purchase-side amount and posted
        ' on a row of its own. E.g. net 10000, round off 0.40 and TCS 10 give 9989.60 on or after
        ' that date and 9990 before it, when Round_Off_Amt stays 0 and no round-off row is
        ' written. TCS is subtracted in both cases because it gets its own row.
        If TInvDate >= TRoundOffDt Then ' Round off amount should not come in party ac from 11/02/2023
            Round_Off_Amt = Val(objAddress.T_ROUND_OFF)
            Net_Amt_Ptbk = Val(objAddress.T_NET_TOT) - Round_Off_Amt - Val(objAddress.T_TCS_AMT)
        Else
            Round_Off_Amt = 0
            Net_Amt_Ptbk = Val(objAddress.T_NET_TOT) - Val(objAddress.T_TCS_AMT)
        End If

        ' End Purchase Entry 
        Dim dtt_trndata As DataTable
        dtt_trndata = Nothing

        ' A negative net total flips debit and credit on the two main rows and posts absolute
        ' values, e.g. a net of -250 puts dr 250 on row 0 and the absolute purchase-side amount in
        ' cr on row 1.
        Dim Dr_Status As String = "N"
        If objAddress.T_NET_TOT < 0 Then
            Dr_Status = "Y"
        End If

        Try
            ' All ledger rows for the bill are collected in one table and sr_no marks each kind:
            ' 0/1 the main pair, 2/3 TDS, 11/12 IGST, 13/14 SGST, 15/16 CGST, 17/18 cess, 21 round
            ' off and 25 TCS.
            dtt_trndata = Obj_DataAccess1.GetSchema(JS_Validation.TABLE_TRANDATA)
            Dim Dr_Main_TranData As DataRow
            Dr_Main_TranData = dtt_trndata.NewRow()
            Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
            Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
            Dr_Main_TranData("ent_no") = Max_Ent_No
            Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
            Dr_Main_TranData("tr_type") = TABLE_TRTYPE
            Dr_Main_TranData("sr_no") = 0
            Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
            ' Row 0 is filed under the counter account with the party as ac_code and carries the
            ' full net total, TCS and round off included; it is the only row that carries the
            ' settlement flag worked out above.
            Dr_Main_TranData("tr_code") = Tr_Code_Desti
            Dr_Main_TranData("ac_code") = objAddress.T_AC_CODE
            If Dr_Status = "N" Then
                Dr_Main_TranData("dr_amount") = 0.0
                Dr_Main_TranData("cr_amount") = objAddress.T_NET_TOT
            Else
                Dr_Main_TranData("dr_amount") = Math.Abs(objAddress.T_NET_TOT)
                Dr_Main_TranData("cr_amount") = 0.0
            End If

            Dr_Main_TranData("remark_1") = objAddress.T_REMARK_1
            Dr_Main_TranData("remark_2") = ""
            Dr_Main_TranData("sp_type") = TABLE_SPTYPE
            Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
            Dr_Main_TranData("pend") = pend
            Try
                ' Val keeps only the leading number of the bill text, e.g. '123/A' gives 123 and
                ' 'A123' gives 0; the Catch falls back to 0 if the conversion throws.
                Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
            Catch ex As Exception
                Dr_Main_TranData("bill_no") = 0
            End Try
            Dr_Main_TranData("chq_sele") = 0
            Dr_Main_TranData("cr_amt") = 0
            Dr_Main_TranData("db_amt") = 0
            Dr_Main_TranData("chq_code") = 0
            Dr_Main_TranData("cb_ent") = 0
            Dr_Main_TranData("tik_un") = 0
            Dr_Main_TranData("sral_no") = objAddress.T_SRAL_NO
            dtt_trndata.Rows.Add(Dr_Main_TranData)

            ' Row 1 mirrors row 0 with tr_code and ac_code swapped and posts Net_Amt_Ptbk on the
            ' opposite side, so any difference from row 0 is what the TCS and round-off rows
            ' carry.
            Dr_Main_TranData = dtt_trndata.NewRow()
            Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
            Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
            Dr_Main_TranData("ent_no") = Max_Ent_No
            Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
            Dr_Main_TranData("tr_type") = TABLE_TRTYPE
            Dr_Main_TranData("sr_no") = 1
            Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
            Dr_Main_TranData("tr_code") = objAddress.T_AC_CODE
            Dr_Main_TranData("ac_code") = Tr_Code_Desti

            If Dr_Status = "N" Then
                Dr_Main_TranData("dr_amount") = Net_Amt_Ptbk
                Dr_Main_TranData("cr_amount") = 0.0
            Else
                Dr_Main_TranData("dr_amount") = 0.0
                Dr_Main_TranData("cr_amount") = Math.Abs(Net_Amt_Ptbk)
            End If
            Dr_Main_TranData("remark_1") = objAddress.T_REMARK_1
            Dr_Main_TranData("remark_2") = ""
            Dr_Main_TranData("sp_type") = TABLE_SPTYPE
            Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
            Dr_Main_TranData("pend") = ""
            Try
                Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
            Catch ex As Exception
                Dr_Main_TranData("bill_no") = 0
            End Try
            Dr_Main_TranData("chq_sele") = 0
            Dr_Main_TranData("cr_amt") = 0
            Dr_Main_TranData("db_amt") = 0
            Dr_Main_TranData("chq_code") = 0
            Dr_Main_TranData("cb_ent") = 0
            Dr_Main_TranData("tik_un") = 0
            Dr_Main_TranData("sral_no") = objAddress.T_SRAL_NO
            dtt_trndata.Rows.Add(Dr_Main_TranData)
            'Added on 22/09/2023 For IGST Start
            If sIgst <> 0 Then
                ' Each tax posts two rows of equal value, a credit and then a debit, with the
                ' codes swapped between them. When T_RVRS_CHRG_YN is exactly 'Yes' both sides use
                ' fixed codes and the counter account is left out; otherwise one fixed tax code is
                ' paired with Tr_Code_Desti.
                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 11
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    Dr_Main_TranData("tr_code") = 79
                    Dr_Main_TranData("ac_code") = 78
                Else
                    Dr_Main_TranData("tr_code") = 77
                    Dr_Main_TranData("ac_code") = Tr_Code_Desti
                End If
                Dr_Main_TranData("dr_amount") = 0.0
                Dr_Main_TranData("cr_amount") = sIgst
                ' Tax remarks join the party name and bill number, e.g. 'ABC' and '45' give 'ABC
                ' BlNo.45'.
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                ' Tax rows leave sral_no unassigned, unlike the two main rows.
                dtt_trndata.Rows.Add(Dr_Main_TranData)

                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 12
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    Dr_Main_TranData("tr_code") = 78
                    Dr_Main_TranData("ac_code") = 79
                Else
                    Dr_Main_TranData("tr_code") = Tr_Code_Desti
                    Dr_Main_TranData("ac_code") = 77
                End If
                Dr_Main_TranData("dr_amount") = sIgst
                Dr_Main_TranData("cr_amount") = 0.0
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)
            End If
            'Added on 22/09/2023 For IGST End

            'Added on 22/09/2023 For SGST Start
            If sSgst <> 0 Then
                ' The SGST pair and the CGST pair that follows sit inside the same If, so CGST
                ' rows are written only when SGST is non-zero, whatever sCgst holds.
                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 13
                'Start Rvrs Charge On 13/02/2024  
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    Dr_Main_TranData("tr_code") = 73
                    Dr_Main_TranData("ac_code") = 72
                Else
                    Dr_Main_TranData("tr_code") = 71
                    Dr_Main_TranData("ac_code") = Tr_Code_Desti
                End If
                'End Rvrs Charge On 13/02/2024
                Dr_Main_TranData("dr_amount") = 0.0
                Dr_Main_TranData("cr_amount") = sSgst
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)

                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 14
                'Start Rvrs Charge On 13/02/2024                
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    Dr_Main_TranData("tr_code") = 72
                    Dr_Main_TranData("ac_code") = 73
                Else
                    Dr_Main_TranData("tr_code") = Tr_Code_Desti
                    Dr_Main_TranData("ac_code") = 71
                End If
                'End Rvrs Charge On 13/02/2024
                Dr_Main_TranData("dr_amount") = sSgst
                Dr_Main_TranData("cr_amount") = 0.0
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)

                'Added on 28/08/2023 for CGST Start
                Dr_Main_TranData = dtt_trndata.NewRow()
                ' CGST pair, sr_no 15 and 16, with its own reverse-charge code pair.
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 15
                'Start Rvrs Charge On 13/02/2024                
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    Dr_Main_TranData("tr_code") = 76
                    Dr_Main_TranData("ac_code") = 75
                Else
                    Dr_Main_TranData("tr_code") = 74
                    Dr_Main_TranData("ac_code") = Tr_Code_Desti
                End If
                'End Rvrs Charge On 13/02/2024
                Dr_Main_TranData("dr_amount") = 0.0
                Dr_Main_TranData("cr_amount") = sCgst
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)

                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 16
                'Start Rvrs Charge On 13/02/2024    
                If objAddress.T_RVRS_CHRG_YN = "Yes" Then
                    Dr_Main_TranData("tr_code") = 75
                    Dr_Main_TranData("ac_code") = 76
                Else
                    Dr_Main_TranData("tr_code") = Tr_Code_Desti
                    Dr_Main_TranData("ac_code") = 74
                End If
                'End Rvrs Charge On 13/02/2024
                Dr_Main_TranData("dr_amount") = sCgst
                Dr_Main_TranData("cr_amount") = 0.0
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)
                'CGST End
            End If
            'Added on 22/09/2023 For SGST End

            'CESS Start 
            If sCess <> 0 Then
                ' Cess uses one fixed code against Tr_Code_Desti with no reverse-charge variant.
                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 17
                Dr_Main_TranData("tr_code") = 68
                Dr_Main_TranData("ac_code") = Tr_Code_Desti
                Dr_Main_TranData("dr_amount") = 0.0
                Dr_Main_TranData("cr_amount") = sCess
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)

                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("sr_no") = 18
                Dr_Main_TranData("tr_code") = Tr_Code_Desti
                Dr_Main_TranData("ac_code") = 68
                Dr_Main_TranData("dr_amount") = sCess
                Dr_Main_TranData("cr_amount") = 0.0
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)

            End If
            'CESS End
            If objAddress.T_T_TDS_AMT <> 0 Then

                ' The TDS pair is dated T_TDS_DATE, not the bill date, and both rows are marked
                ' pend 'C'. The first row, under the party, credits the TDS against
                ' P_T_Tds_Book_Code; the second, under that head, debits it against the party,
                ' with the same remark as the TDS book row.
                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_TDS_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("sr_no") = 2
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("tr_code") = objAddress.T_AC_CODE
                Dr_Main_TranData("ac_code") = P_T_Tds_Book_Code
                Dr_Main_TranData("dr_amount") = 0.0
                Dr_Main_TranData("cr_amount") = objAddress.T_T_TDS_AMT
                Dr_Main_TranData("remark_1") = Math_Tdscode
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = "C"
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)

                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_TDS_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("sr_no") = 3
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("tr_code") = P_T_Tds_Book_Code
                Dr_Main_TranData("ac_code") = objAddress.T_AC_CODE
                Dr_Main_TranData("dr_amount") = objAddress.T_T_TDS_AMT
                Dr_Main_TranData("cr_amount") = 0.0
                Dr_Main_TranData("remark_1") = Math_Tdscode
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = "C"
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)
            End If

            'TCS Start
            If TCS_Amt <> 0 Then
                ' TCS is a single debit row under the bill's own TR_CODE against a fixed code, not
                ' a pair, and it does not switch to Tr_Code_Desti.
                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("sr_no") = 25
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("tr_code") = objAddress.T_TR_CODE
                Dr_Main_TranData("ac_code") = 70
                Dr_Main_TranData("dr_amount") = TCS_Amt
                Dr_Main_TranData("cr_amount") = 0.0
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                Try
                    Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Catch ex As Exception
                    Dr_Main_TranData("bill_no") = 0
                End Try
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)
            End If
            'TCS End

            'Purchase Round Off Start
            If Round_Off_Amt <> 0 Then
                ' Round off is a single debit row of T_ROUND_OFF under TR_CODE, written only when
                ' Round_Off_Amt was set from TRoundOffDt onward; a negative round off is posted as
                ' a negative debit.
                Dr_Main_TranData = dtt_trndata.NewRow()
                Dr_Main_TranData("co_path") = EltaNex.EltaNex.ccc_co_path
                Dr_Main_TranData("co_code") = EltaNex.EltaNex.ccc_co_code
                Dr_Main_TranData("ent_no") = Max_Ent_No
                Dr_Main_TranData("ent_date") = objAddress.T_BILL_DATE
                Dr_Main_TranData("tr_type") = TABLE_TRTYPE
                Dr_Main_TranData("sr_no") = 21
                Dr_Main_TranData("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_Main_TranData("tr_code") = objAddress.T_TR_CODE
                Dr_Main_TranData("ac_code") = 83
                Dr_Main_TranData("dr_amount") = objAddress.T_ROUND_OFF
                Dr_Main_TranData("cr_amount") = 0.0
                Dr_Main_TranData("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_Main_TranData("remark_2") = ""
                Dr_Main_TranData("sp_type") = TABLE_SPTYPE
                Dr_Main_TranData("cbj") = JS_Validation.TABLE_PU
                Dr_Main_TranData("pend") = ""
                ' This row converts the bill number without the Try guard used on the other rows,
                ' so a conversion error here goes to the outer Catch and ends the save with 0.
                Dr_Main_TranData("bill_no") = Val(objAddress.T_NCBILL_NO)
                Dr_Main_TranData("chq_sele") = 0
                Dr_Main_TranData("cr_amt") = 0
                Dr_Main_TranData("db_amt") = 0
                Dr_Main_TranData("chq_code") = 0
                Dr_Main_TranData("cb_ent") = 0
                Dr_Main_TranData("tik_un") = 0
                dtt_trndata.Rows.Add(Dr_Main_TranData)
            End If
            'Purchase Round Off End 
            '+++++++++++++++++++++++++++
        Catch ex As Exception
            ' A failure while building ledger rows ends the save with 0; the database is still
            ' untouched.
            MsgBox(ex.Message)
            Return 0
        End Try
        'End Tran Data On 03/07/2023 End

        Dim party_billno As String
        ' Label shown with any database error so the user can tell which bill failed, e.g. 'Party:
        ' ABCBillNo : 45', with no space before BillNo.
        party_billno = "Party: " & objAddress.T_AC_NAME & "BillNo : " & objAddress.T_NCBILL_NO
        Dim HasError As New Boolean
        HasError = False
        ' All tables are complete before this call and nothing has reached the database until now;
        ' SaveFinal_ROLL reports failure only through the ByRef HasError flag.
        SaveFinal_ROLL(dt_main, dt_main_dt, dtt_trndata, P_Dgv, Chk_Adjust_dt, Max_Ent_No, P_BtnClick, HasError, dt_maintds, dt_main_DtlQty, party_billno)

        If HasError = True Then
            RetnVal = 0
        Else
            RetnVal = 1
        End If
        Return RetnVal

    End Function

    ''' <summary>
    ''' Writes the prepared tables on one connection and one transaction in a fixed order: header,
    ''' ledger, items, quantity breakdown, TDS. Each table is sent through a new SqlDataAdapter
    ''' whose SqlCommandBuilder derives insert and update commands from a 'select *' on the target,
    ''' so each DataTable's columns must match that table. With P_BtnClick 2 the old ledger, item
    ''' and quantity rows are deleted just before their replacements go in; any error rolls
    ''' everything back, sets p_HasError and shows the message.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_Dgv, ByVal P_Tmp_Data_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError, ByVal P_Dt_Tds_Table, ByVal P_Dt_Qty_Detail_Table, ByVal P_party_billno)
        Dim sSQL As String = EltaNex.EltaNex.All_sSQL_Strg
        Dim objSqlConnection As New SqlClient.SqlConnection(sSQL)
        Dim da As New SqlClient.SqlDataAdapter
        Dim cb As New SqlClient.SqlCommandBuilder
        Dim tran As SqlClient.SqlTransaction
        Dim cmd As SqlClient.SqlCommand = objSqlConnection.CreateCommand()
        objSqlConnection.Open()
        tran = objSqlConnection.BeginTransaction

        Try
            cmd.Transaction = tran
            cmd.CommandType = CommandType.Text
            ' @ent_no is attached once to the shared command and serves every delete below, while
            ' the select texts ignore it. A Nothing entry number becomes DBNull, and ent_no = NULL
            ' matches no rows.
            cmd.Parameters.AddWithValue("@ent_no", If(P_EntNo, DBNull.Value))
            'Main Table Enter Data Start
            cmd.CommandText = "select * from " & TABLE_NAME & ""
            da = New SqlClient.SqlDataAdapter(cmd)
            cb = New SqlClient.SqlCommandBuilder(da)
            ' The header goes first; on a new bill this inserts the row numbered in SaveData_ROLL,
            ' on an edit it changes the stored row.
            da.Update(P_Dt_Main_Table)
            'Main Table Enter Data End
            'Detail Record For Delete Start
            If P_BtnClick = 2 Then
                ' Edit only: the entry's previous ledger rows of this source are removed so the
                ' rebuilt set replaces them instead of sitting beside them; ccc_co_query limits
                ' the delete to the current company.
                cmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no and sp_type = '" & TABLE_SPTYPE & "'"
                cmd.ExecuteNonQuery()
            End If
            'Detail Record For Delete End

            'Tran Data Enter Data Start
            cmd.CommandType = CommandType.Text

            cmd.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
            da = New SqlClient.SqlDataAdapter(cmd)
            cb = New SqlClient.SqlCommandBuilder(da)
            ' Every ledger row was built with NewRow, so this adapter only inserts.
            da.Update(P_Dt_TranData_Table)
            'Tran Data Enter Data End

            'Detail Record For Delete Start
            If P_BtnClick = 2 Then
                ' Old item lines are removed on edit; the grid rows that follow are inserted again
                ' with SR_NO numbered from 1.
                cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
                cmd.ExecuteNonQuery()
            End If
            'Detail Record For Delete End

            'Detail Record Purchase Details Enter Data Start
            cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
            da = New SqlClient.SqlDataAdapter(cmd)
            cb = New SqlClient.SqlCommandBuilder(da)
            da.Update(P_Dt_Detail_Table)
            'Detail Record Purchase Details Enter Data End

            'Detail Record For Delete Detail Qty Details Start
            If P_BtnClick = 2 Then
                ' On edit the old breakdown is removed even when no new one was built, as on the
                ' EXCEL path.
                cmd.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
                cmd.ExecuteNonQuery()
            End If
            'Detail Record For Delete End

            If P_Dt_Qty_Detail_Table Is Nothing Then
            Else

                'Detail Record Detail Qty Start
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "select * from " & TABLE_NAME_DTL_QTY & ""
                da = New SqlClient.SqlDataAdapter(cmd)
                cb = New SqlClient.SqlCommandBuilder(da)
                da.Update(P_Dt_Qty_Detail_Table)
            End If

            ' No TDS table means the bill now has no TDS, so on edit any TDS row linked through
            ' xx_ent is deleted. A TDS table is saved as it stands: a reused row is updated and a
            ' fresh row inserted.
            If P_Dt_Tds_Table Is Nothing Then
                If P_BtnClick = 2 Then
                    cmd.CommandText = "delete from " & TABLE_TDS_NAME & " where " & EltaNex.EltaNex.ccc_co_query & " and xx_ent=@ent_no and sp_type = '1PU'"
                    cmd.ExecuteNonQuery()
                End If
            Else
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "select * from " & TABLE_TDS_NAME & ""
                da = New SqlClient.SqlDataAdapter(cmd)
                cb = New SqlClient.SqlCommandBuilder(da)
                da.Update(P_Dt_Tds_Table)
            End If

            ' The commit comes only after every table has been written, so an exception at any
            ' step leaves the database as it was before the call.
            tran.Commit()
        Catch ex As Exception
            ' The rollback undoes the header write and any deletes already run, and the user sees
            ' the bill label ahead of the error text.
            tran.Rollback()
            p_HasError = True
            MsgBox(P_party_billno + vbLf + ex.Message)
        Finally
            ' The connection is closed in Finally whether the commit or the rollback ran.
            If Not objSqlConnection Is Nothing Then
                objSqlConnection.Close()
                objSqlConnection = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes one purchase entry completely (quantity breakdown, item lines, ledger rows of this
    ''' source, header and linked TDS row) in one transaction. Returns 1 after the commit and 0
    ''' after a rollback; unlike the save path it shows no message.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Object, ByVal P_Dgv As Object) As Integer
        Dim sSQL As String = EltaNex.EltaNex.All_sSQL_Strg
        Dim objSqlConnection As New SqlClient.SqlConnection(sSQL)
        Dim da As New SqlClient.SqlDataAdapter
        Dim cb As New SqlClient.SqlCommandBuilder
        Dim tran As SqlClient.SqlTransaction
        Dim cmd As SqlClient.SqlCommand = objSqlConnection.CreateCommand()
        objSqlConnection.Open()
        tran = objSqlConnection.BeginTransaction

        Try
            cmd.Transaction = tran
            ' A Nothing entry number becomes DBNull, so each delete matches nothing and the call
            ' still commits and returns 1.
            cmd.Parameters.AddWithValue("@ent_no", If(P_EntNo, DBNull.Value))

            ' Child rows are deleted before the header and the TDS row last; all five run in the
            ' same transaction, so a failure in any one undoes those already executed.
            cmd.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            ' Only ledger rows tagged with this module's sp_type are removed, so other entries
            ' that share the same ent_no in the ledger are left alone.
            cmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no and sp_type='" & TABLE_SPTYPE & "'"
            cmd.ExecuteNonQuery()

            cmd.CommandText = "delete from " & TABLE_NAME & "     where " & EltaNex.EltaNex.ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            ' TDS rows are matched by xx_ent, the purchase ENT_NO they were stamped with, not by
            ' their own ent_no.
            cmd.CommandText = "delete from " & TABLE_TDS_NAME & " where " & EltaNex.EltaNex.ccc_co_query & " and xx_ent=@ent_no and sp_type = '1PU'"
            cmd.ExecuteNonQuery()

            tran.Commit()

            DataDelete_ROLL = 1

        Catch ex As Exception
            ' After the rollback every table is as it was before the call; the caller learns of
            ' the failure only from the 0 return.
            tran.Rollback()
            DataDelete_ROLL = 0
        Finally
            If Not objSqlConnection Is Nothing Then
                objSqlConnection.Close()
                objSqlConnection = Nothing
            End If

        End Try

    End Function

End Class
End Namespace
