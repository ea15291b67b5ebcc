' Loads and saves agency bills held in three tables: a header table, an item detail table and the
' shared transaction ledger. GetDataObj copies the first row of a query result into an
' Obj_T_Agency. SaveData_ROLL fills DataTables in memory: a new or existing header row, one detail
' row for each grid row, and a matched debit and credit ledger pair. It then passes all three to
' SaveFinal_ROLL, which writes them inside one SQL transaction. In edit mode (P_BtnClick = 2) old
' ledger and detail rows are deleted first, and DataDelete_ROLL removes all three parts of an
' entry in one transaction.
Imports System.Data.SqlClient
Imports System.Data
Imports SybeLor.LibAlveZo.Objects
Imports Js_DataGridView
Imports SybeLor.LibAlveZo.Utils
Imports EltaNex

Namespace BusinessLogic
''' <summary>
''' Business logic for agency bills. The entry number (ENT_NO) together with the company path ties
''' the header row, its detail rows and its two ledger rows together.
''' </summary>
Public Class BLogic_T_Agency
    ''' <summary>
    ''' Created in the constructor and used by GetDataObj. SaveData_ROLL declares its own local
    ''' DataAccess and does not use this field.
    ''' </summary>
    Private Obj_DataAccess As DataAccess
    ''' <summary>
    ''' TABLE_NAME is the bill header table. TABLE_NAME_DTL holds one row per bill line and is keyed
    ''' by ENT_NO plus SR_NO.
    ''' </summary>
    Const TABLE_NAME As String = "T_AGENCY"
    Const TABLE_NAME_DTL As String = "T_AGENCY_ITEM"

    ''' <summary>
    ''' The SL codes mark the sales-side ledger row and the PU codes mark the purchase-side row, so
    ''' each bill posts once on each side. TABLE_SL_SPTYPE also selects the matching adjustment rows
    ''' when the paid status is worked out.
    ''' </summary>
    Const TABLE_SL_SPTYPE As String = "1SL"
    Const TABLE_SL_TRTYPE As String = "SL"
    Const TABLE_SL_CBJ As String = "SL"
    Const TABLE_PU_SPTYPE As String = "1PU"
    Const TABLE_PU_TRTYPE As String = "PU"
    Const TABLE_PU_CBJ As String = "PU"

    Public Sub New()
        Obj_DataAccess = New DataAccess()
    End Sub

    ''' <summary>
    ''' Runs P_Query through DataAccess and maps only the first returned row. Numeric fields go
    ''' through Val, so an empty or NULL column becomes 0 instead of raising an error. The query
    ''' must return the header columns and also the name columns BOOK, BUYER, SUPPLIER, b_name,
    ''' st_name and trns_name. If any of them is missing, Item throws.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Agency
        Dim Tmp_DataTable As New DataTable
        Tmp_DataTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim objAddress As New Obj_T_Agency
        ' Extra rows after the first are ignored.
        If (Tmp_DataTable.Rows.Count > 0) Then

            ' DBNull.ToString gives an empty string, and Val of that is 0. A text value such as
            ' "12A" gives 12.
            objAddress.T_ENT_NO = Val(Tmp_DataTable.Rows(0).Item("ent_no").ToString())
            objAddress.T_CO_PATH = Tmp_DataTable.Rows(0).Item("co_path").ToString()
            objAddress.T_TR_CODE = Val(Tmp_DataTable.Rows(0).Item("tr_code").ToString())
            objAddress.T_SRAL_NO = Val(Tmp_DataTable.Rows(0).Item("sral_no").ToString())
            objAddress.T_NCBILL_NO = Tmp_DataTable.Rows(0).Item("ncbill_no").ToString()
            objAddress.T_BILL_DATE = Tmp_DataTable.Rows(0).Item("bill_date").ToString()
            objAddress.T_NCCHLN_NO = Tmp_DataTable.Rows(0).Item("ncchln_no").ToString()
            objAddress.T_CHLN_DATE = Tmp_DataTable.Rows(0).Item("chln_date").ToString()
            objAddress.T_ORD_NO = Tmp_DataTable.Rows(0).Item("ord_no").ToString()
            objAddress.T_ORD_DATE = Tmp_DataTable.Rows(0).Item("ord_date").ToString()
            objAddress.T_LOT_NO = Tmp_DataTable.Rows(0).Item("lot_no").ToString()
            objAddress.T_DL_CODE = Val(Tmp_DataTable.Rows(0).Item("dl_code").ToString())
            objAddress.T_AC_CODE = Val(Tmp_DataTable.Rows(0).Item("ac_code").ToString())
            objAddress.T_BR_CODE = Val(Tmp_DataTable.Rows(0).Item("br_code").ToString())
            objAddress.T_TRNS_CODE = Val(Tmp_DataTable.Rows(0).Item("trns_code").ToString())
            objAddress.T_ST_CODE = Val(Tmp_DataTable.Rows(0).Item("st_code").ToString())
            objAddress.T_HASTE = Tmp_DataTable.Rows(0).Item("haste").ToString()
            objAddress.T_TO_PCS = Val(Tmp_DataTable.Rows(0).Item("to_pcs").ToString())
            objAddress.T_TO_QTY = Val(Tmp_DataTable.Rows(0).Item("to_qty").ToString())
            objAddress.T_TO_QTY1 = Val(Tmp_DataTable.Rows(0).Item("to_qty1").ToString())
            objAddress.T_TO_KGS = Val(Tmp_DataTable.Rows(0).Item("to_kgs").ToString())
            objAddress.T_SUB_TOT = Val(Tmp_DataTable.Rows(0).Item("sub_tot").ToString())
            objAddress.T_NET_TOT = Val(Tmp_DataTable.Rows(0).Item("net_tot").ToString())
            objAddress.T_ROUND_OFF = Val(Tmp_DataTable.Rows(0).Item("round_off").ToString())
            objAddress.T_LR_NO = Tmp_DataTable.Rows(0).Item("lr_no").ToString()
            objAddress.T_LR_DATE = Tmp_DataTable.Rows(0).Item("lr_date").ToString()
            objAddress.T_WEIGHT = Val(Tmp_DataTable.Rows(0).Item("weight").ToString())
            objAddress.T_FREIGHT = Val(Tmp_DataTable.Rows(0).Item("freight").ToString())
            objAddress.T_DUE_DAYS = Val(Tmp_DataTable.Rows(0).Item("due_days").ToString())
            objAddress.T_DUE_DATE = Tmp_DataTable.Rows(0).Item("due_date").ToString()
            objAddress.T_STATUS = Tmp_DataTable.Rows(0).Item("status").ToString()
            objAddress.T_REMARK_1 = Tmp_DataTable.Rows(0).Item("remark_1").ToString()
            objAddress.T_REMARK_2 = Tmp_DataTable.Rows(0).Item("remark_2").ToString()
            objAddress.T_AL_HEAD1 = Tmp_DataTable.Rows(0).Item("al_head1").ToString()
            objAddress.T_AL_HEAD2 = Tmp_DataTable.Rows(0).Item("al_head2").ToString()
            objAddress.T_PM_1 = Tmp_DataTable.Rows(0).Item("pm_1").ToString()
            objAddress.T_PM_2 = Tmp_DataTable.Rows(0).Item("pm_2").ToString()
            objAddress.T_PER_1 = Val(Tmp_DataTable.Rows(0).Item("per_1").ToString())
            objAddress.T_AMT_1 = Val(Tmp_DataTable.Rows(0).Item("amt_1").ToString())
            objAddress.T_PER_2 = Val(Tmp_DataTable.Rows(0).Item("per_2").ToString())
            objAddress.T_AMT_2 = Val(Tmp_DataTable.Rows(0).Item("amt_2").ToString())
            objAddress.T_OPEN_CLOSE = Tmp_DataTable.Rows(0).Item("open_close").ToString()
            objAddress.T_GST_PER = Val(Tmp_DataTable.Rows(0).Item("GST_PER").ToString())
            objAddress.T_GST_AMT = Val(Tmp_DataTable.Rows(0).Item("GST_AMT").ToString())
            objAddress.T_OTH_PER = Val(Tmp_DataTable.Rows(0).Item("OTH_PER").ToString())
            objAddress.T_OTH_AMT = Val(Tmp_DataTable.Rows(0).Item("OTH_AMT").ToString())
            objAddress.T_COMMI_PER = Val(Tmp_DataTable.Rows(0).Item("COMMI_PER").ToString())
            objAddress.T_COMMI_AMT = Val(Tmp_DataTable.Rows(0).Item("COMMI_AMT").ToString())
            objAddress.T_TAXABLE_AMT = Val(Tmp_DataTable.Rows(0).Item("TAXABLE_AMT").ToString())
            objAddress.T_TCS_PER = Val(Tmp_DataTable.Rows(0).Item("TCS_PER").ToString())
            objAddress.T_TCS_AMT = Val(Tmp_DataTable.Rows(0).Item("TCS_AMT").ToString())
            objAddress.T_RD_RATE = Val(Tmp_DataTable.Rows(0).Item("RD_RATE").ToString())
            objAddress.T_RD_AMT = Val(Tmp_DataTable.Rows(0).Item("RD_AMT").ToString())

            ' These names come from columns joined in by the caller's query. The save path never
            ' writes them back.
            objAddress.T_BOOK_NAME = Tmp_DataTable.Rows(0).Item("BOOK").ToString()
            objAddress.T_AC_NAME = Tmp_DataTable.Rows(0).Item("BUYER").ToString()
            objAddress.T_DL_NAME = Tmp_DataTable.Rows(0).Item("SUPPLIER").ToString()
            objAddress.T_BR_NAME = Tmp_DataTable.Rows(0).Item("b_name").ToString()
            objAddress.T_ST_NAME = Tmp_DataTable.Rows(0).Item("st_name").ToString()
            objAddress.T_TRNS_NAME = Tmp_DataTable.Rows(0).Item("trns_name").ToString()

        Else
            ' When there are no rows the result is Nothing, so callers must check for Nothing
            ' before reading fields.
            objAddress = Nothing
        End If
        Return objAddress
    End Function
    ''' <summary>
    ''' Saves one bill built from the header object and the item grid. P_BtnClick = 1 means add and
    ''' 2 means edit. P_SerialAuto = "A" renumbers the serial, and DirectSave = "EXCEL" reads a
    ''' reduced set of grid columns. Returns -1 when the entry to edit no longer exists, 0 when
    ''' building the rows or the database write fails (after a message box), and 1 on success.
    ''' Nothing reaches the database until SaveFinal_ROLL runs.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Agency,
                               ByVal P_Dgv As Js1_DataGridView,
                               ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_SerialAuto As String, Optional ByVal DirectSave As String = "") As Integer
        Dim r As Integer
        Dim m_Ent_No As Integer

        Dim l_Tax_ln_amt As String
        Dim l_Tax_percent As String

        Dim l_Book_Ent_no As Integer

        Dim Tmp_row As DataRow
        Dim Obj_Data_Table As DataTable = Nothing
        Dim Obj_DataAccess As New DataAccess()
        Dim Tmp_Data_Table As DataTable = Nothing
        Dim Tmp_Data_Row As DataRow
        Dim row_item_dtl As Obj_T_Ag_Item
        Dim Obj_Temp_Dtl_Table As DataTable

        Dim l_col_trans_status As String
        Dim Obj_Account_Data_Table As DataTable

        ' The serial is only recalculated when adding. An edit keeps the stored SRAL_NO.
        If P_BtnClick = 1 Then

            'Serial No.
            Dim Dt1 As New DataTable
            ' MAX over this company's rows always returns one row. With no rows its value is NULL,
            ' which Val turns into 0, so the first serial becomes 1.
            Dt1 = Obj_DataAccess.GetDataByReader("SELECT MAX(SRAL_NO) MAX_SRAL_NO FROM T_AGENCY WHERE CO_PATH='" & EltaNex.EltaNex.ccc_co_path & "'", Nothing)
            If Dt1.Rows.Count > 0 Then
                r = Val(Dt1.Rows(0).Item("MAX_SRAL_NO").ToString())
            End If
            Dt1 = Nothing
            ' Auto mode only raises a serial that would collide or go backwards. For example, with
            ' a maximum of 41, an entered 40 becomes 42, while an entered 45 stays 45. In any
            ' other mode the entered value is kept as typed.
            If P_SerialAuto = "A" Then
                If objAddress.T_SRAL_NO <= r Then
                    objAddress.T_SRAL_NO = r + 1
                End If
            End If

        End If


        Try

            ' A non-zero ENT_NO means an existing bill. Its row is loaded so the adapter later
            ' issues an UPDATE for it. A zero ENT_NO takes the new-row branch.
            If Not objAddress.T_ENT_NO = 0 Then

                Obj_Data_Table = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)

                ' The entry was deleted or never existed. The call ends before any detail or
                ' ledger rows are built.
                If Obj_Data_Table Is Nothing OrElse Obj_Data_Table.Rows.Count = 0 Then
                    SaveData_ROLL = -1
                    Exit Function
                End If

                Tmp_row = Obj_Data_Table.Rows(0)
            Else

                ' Gets an empty table with the header columns, so the new row can be added and
                ' later inserted by the adapter.
                Obj_Data_Table = Obj_DataAccess.GetSchema(TABLE_NAME)

                Tmp_row = Obj_Data_Table.NewRow
            End If

            ' l_Tax_ln_amt and l_Tax_percent hold the bill number and bill date. Every detail row
            ' below gets these two values. l_Book_Ent_no is assigned but not read again.
            l_Book_Ent_no = objAddress.T_TR_CODE
            l_Tax_ln_amt = objAddress.T_NCBILL_NO
            l_Tax_percent = objAddress.T_BILL_DATE

            ' The company path comes from the global EltaNex setting, not from the object.
            Tmp_row.Item("CO_PATH") = EltaNex.EltaNex.ccc_co_path
            Tmp_row.Item("ENT_NO") = objAddress.T_ENT_NO
            Tmp_row.Item("TR_CODE") = objAddress.T_TR_CODE
            Tmp_row.Item("SRAL_NO") = objAddress.T_SRAL_NO
            Tmp_row.Item("NCBILL_NO") = objAddress.T_NCBILL_NO
            Tmp_row.Item("BILL_DATE") = objAddress.T_BILL_DATE
            Tmp_row.Item("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            Tmp_row.Item("CHLN_DATE") = objAddress.T_CHLN_DATE
            Tmp_row.Item("ORD_NO") = objAddress.T_ORD_NO
            Tmp_row.Item("ORD_DATE") = objAddress.T_ORD_DATE
            Tmp_row.Item("LOT_NO") = objAddress.T_LOT_NO
            Tmp_row.Item("DL_CODE") = objAddress.T_DL_CODE
            Tmp_row.Item("AC_CODE") = objAddress.T_AC_CODE
            Tmp_row.Item("BR_CODE") = objAddress.T_BR_CODE
            Tmp_row.Item("TRNS_CODE") = objAddress.T_TRNS_CODE
            Tmp_row.Item("ST_CODE") = objAddress.T_ST_CODE
            Tmp_row.Item("HASTE") = objAddress.T_HASTE
            Tmp_row.Item("TO_PCS") = objAddress.T_TO_PCS
            Tmp_row.Item("TO_QTY") = objAddress.T_TO_QTY
            Tmp_row.Item("TO_QTY1") = objAddress.T_TO_QTY1
            Tmp_row.Item("TO_KGS") = objAddress.T_TO_KGS
            Tmp_row.Item("SUB_TOT") = objAddress.T_SUB_TOT
            Tmp_row.Item("NET_TOT") = objAddress.T_NET_TOT
            Tmp_row.Item("ROUND_OFF") = objAddress.T_ROUND_OFF
            Tmp_row.Item("LR_NO") = objAddress.T_LR_NO
            Tmp_row.Item("LR_DATE") = objAddress.T_LR_DATE
            Tmp_row.Item("WEIGHT") = objAddress.T_WEIGHT
            Tmp_row.Item("FREIGHT") = objAddress.T_FREIGHT
            Tmp_row.Item("DUE_DAYS") = objAddress.T_DUE_DAYS
            Tmp_row.Item("DUE_DATE") = objAddress.T_DUE_DATE
            Tmp_row.Item("STATUS") = objAddress.T_STATUS
            Tmp_row.Item("REMARK_1") = objAddress.T_REMARK_1
            Tmp_row.Item("REMARK_2") = objAddress.T_REMARK_2
            Tmp_row.Item("AL_HEAD1") = objAddress.T_AL_HEAD1
            Tmp_row.Item("AL_HEAD2") = objAddress.T_AL_HEAD2
            Tmp_row.Item("PM_1") = objAddress.T_PM_1
            Tmp_row.Item("PM_2") = objAddress.T_PM_2
            Tmp_row.Item("PER_1") = objAddress.T_PER_1
            Tmp_row.Item("AMT_1") = objAddress.T_AMT_1
            Tmp_row.Item("PER_2") = objAddress.T_PER_2
            Tmp_row.Item("AMT_2") = objAddress.T_AMT_2
            Tmp_row.Item("GST_PER") = objAddress.T_GST_PER
            Tmp_row.Item("GST_AMT") = objAddress.T_GST_AMT
            Tmp_row.Item("OTH_PER") = objAddress.T_OTH_PER
            Tmp_row.Item("OTH_AMT") = objAddress.T_OTH_AMT
            Tmp_row.Item("COMMI_PER") = objAddress.T_COMMI_PER
            Tmp_row.Item("COMMI_AMT") = objAddress.T_COMMI_AMT
            Tmp_row.Item("TCS_PER") = objAddress.T_TCS_PER
            Tmp_row.Item("TCS_AMT") = objAddress.T_TCS_AMT
            Tmp_row.Item("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
            Tmp_row.Item("T_ADD") = objAddress.T_T_ADD
            Tmp_row.Item("T_LESS") = objAddress.T_T_LESS
            Tmp_row.Item("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            ' BOOK_NO and STATUS_SUPPLIER are reset to 0 and "P" on every save, edits included.
            Tmp_row.Item("BOOK_NO") = 0
            Tmp_row.Item("STATUS_SUPPLIER") = "P"
            Tmp_row.Item("RD_RATE") = objAddress.T_RD_RATE
            Tmp_row.Item("RD_AMT") = objAddress.T_RD_AMT

            ' An edit stamps only the modify fields and leaves the stored creation fields alone.
            ' An add stamps only the creation fields.
            If P_BtnClick = 2 Then
                Tmp_row.Item("MODIFY_BY") = objAddress.T_MODIFY_BY
                Tmp_row.Item("MODIFY_TIME") = objAddress.T_MODIFY_TIME
            Else
                Tmp_row.Item("CREATED_BY") = objAddress.T_CREATED_BY
                Tmp_row.Item("CREATED_TIME") = objAddress.T_CREATED_TIME
            End If

            ' A new bill takes one more than the value GetMaxID returns. m_Ent_No carries that
            ' number to the detail and ledger rows. objAddress.T_ENT_NO keeps the GetMaxID value,
            ' not the +1.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                Tmp_row.Item("ENT_NO") = objAddress.T_ENT_NO + 1
                m_Ent_No = objAddress.T_ENT_NO + 1
                Obj_Data_Table.Rows.Add(Tmp_row)
            Else
                m_Ent_No = objAddress.T_ENT_NO
            End If

        Catch ex As Exception
            ' Any failure while filling the header row shows the message and returns 0. No
            ' database change has been made at this point.
            MsgBox(ex.Message)
            SaveData_ROLL = 0
            Exit Function

        End Try

        '--Sales Item Detail
        row_item_dtl = New Obj_T_Ag_Item

        Obj_Temp_Dtl_Table = Nothing
        Try
            Dim I As Integer
            ' The last grid row is not saved. A grid with four rows gives I = 0 to 2 and three
            ' detail rows. With one row or none the loop does not run, and Obj_Temp_Dtl_Table
            ' stays Nothing when passed on.
            For I = 0 To P_Dgv.Rows.Count - 2
                ' The detail schema is fetched once, on the first pass, and reused for every row.
                If I = 0 Then
                    Obj_Temp_Dtl_Table = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                End If

                Dim Tmp_row_dtl As DataRow = Obj_Temp_Dtl_Table.NewRow

                Tmp_row_dtl.Item("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                Tmp_row_dtl.Item("ENT_NO") = m_Ent_No
                ' Line numbers are renumbered from 1 in grid order on every save. Stored detail
                ' rows are deleted and re-inserted on edit, so the old numbering is not kept.
                Tmp_row_dtl.Item("SR_NO") = I + 1
                Tmp_row_dtl.Item("TR_TYPE") = TABLE_SL_TRTYPE
                Tmp_row_dtl.Item("TR_CODE") = objAddress.T_TR_CODE
                Tmp_row_dtl.Item("NCBILL_NO") = l_Tax_ln_amt.ToString
                Tmp_row_dtl.Item("BILL_DATE") = l_Tax_percent.ToString

                ' An Excel import only fills item, pieces, quantities, rate, unit and amount from
                ' the grid. Remarks, fold, cut, discounts, packing and linked-entry fields get
                ' zero or empty values, and STOCK_CP is fixed at "C".
                If DirectSave = "EXCEL" Then
                    Tmp_row_dtl.Item("ITEM_CODE") = P_Dgv.Item("col_item_cd", I).Value

                    Tmp_row_dtl.Item("IT_DISC1") = ""
                    Tmp_row_dtl.Item("IT_DISC2") = ""
                    Tmp_row_dtl.Item("IT_FLD") = 0
                    Tmp_row_dtl.Item("IT_CUT") = 0
                    Tmp_row_dtl.Item("IT_PCS") = Val(P_Dgv.Item("col_pcs", I).Value)
                    Tmp_row_dtl.Item("IT_QTY") = Val(P_Dgv.Item("col_qty", I).Value)
                    Tmp_row_dtl.Item("IT_QTY1") = Val(P_Dgv.Item("col_qty1", I).Value)
                    Tmp_row_dtl.Item("IT_KGS") = 0
                    Tmp_row_dtl.Item("IT_RATE") = Val(P_Dgv.Item("col_rate", I).Value)
                    Tmp_row_dtl.Item("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", I).Value)
                    Tmp_row_dtl.Item("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", I).Value)
                    Tmp_row_dtl.Item("XX_ENT_NO") = 0
                    Tmp_row_dtl.Item("XX_SR_NO") = 0
                    Tmp_row_dtl.Item("IT_NET_AMOUNT") = 0
                    Tmp_row_dtl.Item("FOLD_PER") = 0
                    Tmp_row_dtl.Item("FOLD_AMT") = 0
                    Tmp_row_dtl.Item("STOCK_CP") = "C"
                    Tmp_row_dtl.Item("RD_RATE1") = 0
                    Tmp_row_dtl.Item("RD_AMT1") = 0
                    Tmp_row_dtl.Item("DIS_PER1") = 0
                    Tmp_row_dtl.Item("DIS_AMT1") = 0
                    Tmp_row_dtl.Item("DIS_PER2") = 0
                    Tmp_row_dtl.Item("DIS_AMT2") = 0
                    Tmp_row_dtl.Item("ADD_PER1") = 0
                    Tmp_row_dtl.Item("ADD_AMT1") = 0
                    Tmp_row_dtl.Item("IT_CASES") = 0
                    Tmp_row_dtl.Item("IT_PACK_PCS") = 0
                    Tmp_row_dtl.Item("IT_PACKING") = ""
                Else
                    ' In the normal path every column is read from the grid by name. Each named
                    ' column must exist in P_Dgv, or Item throws and the save returns 0.
                    Tmp_row_dtl.Item("ITEM_CODE") = P_Dgv.Item("col_item_cd", I).Value
                    Tmp_row_dtl.Item("IT_DISC1") = P_Dgv.Item("col_rem1", I).Value
                    Tmp_row_dtl.Item("IT_DISC2") = P_Dgv.Item("col_rem2", I).Value
                    Tmp_row_dtl.Item("IT_FLD") = Val(P_Dgv.Item("col_fold", I).Value)
                    Tmp_row_dtl.Item("IT_CUT") = Val(P_Dgv.Item("col_cut", I).Value)
                    Tmp_row_dtl.Item("IT_PCS") = Val(P_Dgv.Item("col_pcs", I).Value)
                    Tmp_row_dtl.Item("IT_QTY") = Val(P_Dgv.Item("col_qty", I).Value)
                    Tmp_row_dtl.Item("IT_QTY1") = Val(P_Dgv.Item("col_qty1", I).Value)
                    Tmp_row_dtl.Item("IT_KGS") = 0
                    Tmp_row_dtl.Item("IT_RATE") = Val(P_Dgv.Item("col_rate", I).Value)
                    Tmp_row_dtl.Item("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", I).Value)
                    Tmp_row_dtl.Item("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", I).Value)
                    Tmp_row_dtl.Item("XX_ENT_NO") = Val(P_Dgv.Item("col_xx_ent_no", I).Value)
                    Tmp_row_dtl.Item("XX_SR_NO") = Val(P_Dgv.Item("col_xx_sr_no", I).Value)

                    Tmp_row_dtl.Item("IT_NET_AMOUNT") = Val(P_Dgv.Item("col_net_amt", I).Value)
                    Tmp_row_dtl.Item("FOLD_PER") = 0
                    Tmp_row_dtl.Item("FOLD_AMT") = 0
                    Tmp_row_dtl.Item("STOCK_CP") = P_Dgv.Item("col_stock_cp", I).Value
                    Tmp_row_dtl.Item("RD_RATE1") = Val(P_Dgv.Item("col_rd_rate1", I).Value)
                    Tmp_row_dtl.Item("RD_AMT1") = Val(P_Dgv.Item("col_rd_amt1", I).Value)
                    Tmp_row_dtl.Item("DIS_PER1") = Val(P_Dgv.Item("col_dis_per1", I).Value)
                    Tmp_row_dtl.Item("DIS_AMT1") = Val(P_Dgv.Item("col_dis_amt1", I).Value)
                    Tmp_row_dtl.Item("DIS_PER2") = Val(P_Dgv.Item("col_dis_per2", I).Value)
                    Tmp_row_dtl.Item("DIS_AMT2") = Val(P_Dgv.Item("col_dis_amt2", I).Value)
                    Tmp_row_dtl.Item("ADD_PER1") = Val(P_Dgv.Item("col_add_per1", I).Value)
                    Tmp_row_dtl.Item("ADD_AMT1") = Val(P_Dgv.Item("col_add_amt1", I).Value)
                    Tmp_row_dtl.Item("IT_CASES") = Val(P_Dgv.Item("COL_IT_CASES", I).Value)
                    Tmp_row_dtl.Item("IT_PACK_PCS") = Val(P_Dgv.Item("COL_it_PackPcs", I).Value)
                    ' A cell with no value is stored as an empty string rather than left as NULL.
                    If P_Dgv.Item("COL_it_Packing", I).Value = Nothing Then
                        Tmp_row_dtl.Item("IT_PACKING") = ""
                    Else
                        Tmp_row_dtl.Item("IT_PACKING") = P_Dgv.Item("COL_it_Packing", I).Value
                    End If
                End If

                ' Rows are only added to the in-memory table here. They are inserted later by
                ' SaveFinal_ROLL inside its transaction.
                Obj_Temp_Dtl_Table.Rows.Add(Tmp_row_dtl)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            SaveData_ROLL = 0
            Exit Function
        End Try


        '--Acount Detail

        l_col_trans_status = "P"
        Obj_Account_Data_Table = New DataTable
        ' Sums the adjustments minus the discounts already recorded against this entry on the
        ' sales side. The aggregate always returns one row. When nothing matches, the sum is NULL
        ' and Val turns it into 0.
        Obj_Account_Data_Table = Obj_DataAccess.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from T_AGENCY_CASH_RPD where co_path='" & EltaNex.EltaNex.ccc_co_path & "' and sp_type = '" & TABLE_SL_SPTYPE & "' and xx_ent = " & m_Ent_No & " and new='N'", Nothing)
        If Obj_Account_Data_Table.Rows.Count > 0 Then
            ' The bill is marked cleared ("C") only when the net total equals that adjusted sum
            ' exactly. For example, a net total of 1000 against adjustments of 1050 and discounts
            ' of 50 gives "C", and any other value leaves "P". A bill with a zero total and no
            ' adjustments also becomes "C".
            If objAddress.T_NET_TOT = Val(Obj_Account_Data_Table.Rows(0).Item("Adjust_Amt").ToString()) Then
                l_col_trans_status = "C"
            End If
        End If
        Obj_Account_Data_Table = Nothing

        Tmp_Data_Table = Nothing
        Try
            ' The ledger table name comes from JS_Validation. Both ledger rows below are built
            ' from this one schema.
            Tmp_Data_Table = Obj_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)


            ' This is the sales-side posting. The supplier code goes in tr_code, the buyer code in
            ' ac_code, and the net total is the debit.
            Tmp_Data_Row = Tmp_Data_Table.NewRow
            Tmp_Data_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
            Tmp_Data_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
            Tmp_Data_Row.Item("ent_no") = m_Ent_No
            Tmp_Data_Row.Item("ent_date") = objAddress.T_BILL_DATE
            Tmp_Data_Row.Item("tr_type") = TABLE_SL_TRTYPE
            Tmp_Data_Row.Item("sr_no") = 0
            Tmp_Data_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
            Tmp_Data_Row.Item("tr_code") = objAddress.T_DL_CODE
            Tmp_Data_Row.Item("ac_code") = objAddress.T_AC_CODE
            Tmp_Data_Row.Item("dr_amount") = objAddress.T_NET_TOT
            Tmp_Data_Row.Item("cr_amount") = 0.0
            Tmp_Data_Row.Item("remark_1") = objAddress.T_REMARK_1
            Tmp_Data_Row.Item("remark_2") = ""
            Tmp_Data_Row.Item("sp_type") = TABLE_SL_SPTYPE
            Tmp_Data_Row.Item("cbj") = TABLE_SL_CBJ
            Tmp_Data_Row.Item("pend") = l_col_trans_status
            Tmp_Data_Row.Item("bill_no") = 0
            Tmp_Data_Row.Item("chq_sele") = 0
            Tmp_Data_Row.Item("cr_amt") = 0
            Tmp_Data_Row.Item("db_amt") = 0
            Tmp_Data_Row.Item("chq_code") = 0
            Tmp_Data_Row.Item("cb_ent") = 0
            Tmp_Data_Row.Item("tik_un") = 0
            Tmp_Data_Table.Rows.Add(Tmp_Data_Row)

            ' This is the purchase-side mirror. The two codes are swapped and the same net total
            ' is a credit, so the pair balances. Both rows carry the same paid status.
            Tmp_Data_Row = Tmp_Data_Table.NewRow
            Tmp_Data_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
            Tmp_Data_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
            Tmp_Data_Row.Item("ent_no") = m_Ent_No
            Tmp_Data_Row.Item("ent_date") = objAddress.T_BILL_DATE
            Tmp_Data_Row.Item("tr_type") = TABLE_PU_TRTYPE
            Tmp_Data_Row.Item("sr_no") = 0
            Tmp_Data_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
            Tmp_Data_Row.Item("tr_code") = objAddress.T_AC_CODE
            Tmp_Data_Row.Item("ac_code") = objAddress.T_DL_CODE
            Tmp_Data_Row.Item("dr_amount") = 0.0
            Tmp_Data_Row.Item("cr_amount") = objAddress.T_NET_TOT
            Tmp_Data_Row.Item("remark_1") = objAddress.T_REMARK_1
            Tmp_Data_Row.Item("remark_2") = ""
            Tmp_Data_Row.Item("sp_type") = TABLE_PU_SPTYPE
            Tmp_Data_Row.Item("cbj") = TABLE_PU_CBJ
            Tmp_Data_Row.Item("pend") = l_col_trans_status
            Tmp_Data_Row.Item("bill_no") = 0
            Tmp_Data_Row.Item("chq_sele") = 0
            Tmp_Data_Row.Item("cr_amt") = 0
            Tmp_Data_Row.Item("db_amt") = 0
            Tmp_Data_Row.Item("chq_code") = 0
            Tmp_Data_Row.Item("cb_ent") = 0
            Tmp_Data_Row.Item("tik_un") = 0
            Tmp_Data_Table.Rows.Add(Tmp_Data_Row)

        Catch ex As Exception
            MsgBox(ex.Message)
            SaveData_ROLL = 0
            Exit Function
        End Try

        ' SaveFinal_ROLL only ever sets the flag to True. It has to start as False here for
        ' success to be recognised.
        Dim l_HasError As Boolean = False
        SaveFinal_ROLL(Obj_Data_Table, Obj_Temp_Dtl_Table, Tmp_Data_Table, m_Ent_No, P_BtnClick, l_HasError)

        ' Only a failed write turns into 0. A committed transaction returns 1.
        If l_HasError = False Then
            SaveData_ROLL = 1
        Else
            SaveData_ROLL = 0
        End If

    End Function

    ''' <summary>
    ''' Writes the header, ledger and detail tables in one SQL transaction, so a failure at any step
    ''' undoes them all. Errors set p_HasError to True and show a message instead of being rethrown.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)
        Dim Sql_Connection_String As String = EltaNex.EltaNex.All_sSQL_Strg
        Dim objConnection As New SqlConnection(Sql_Connection_String)
        Dim objDataAdapter As New SqlDataAdapter
        Dim objCommandBuilder As New SqlCommandBuilder

        Dim SqlTran As SqlTransaction
        Dim MyCommand As SqlCommand = objConnection.CreateCommand()

        ' The connection is opened before the Try. A failure to open is not caught here, and the
        ' Finally that closes the connection does not run in that case.
        objConnection.Open()
        SqlTran = objConnection.BeginTransaction

        Try
            MyCommand.Transaction = SqlTran

            MyCommand.CommandType = CommandType.Text

            ' Each adapter is built from MyCommand, so the commands generated by SqlCommandBuilder
            ' use the same connection and transaction. SqlCommandBuilder needs the table's primary
            ' key to generate the UPDATE used for an edited header row.
            MyCommand.CommandText = "select * from " & TABLE_NAME & ""
            objDataAdapter = New SqlDataAdapter(MyCommand)
            objCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            objDataAdapter.Update(P_Dt_Main_Table)

            ' On edit, the entry's old sales and purchase ledger rows are removed before the new
            ' pair is inserted, so the ledger never holds two pairs for one bill.
            If P_BtnClick = 2 Then
                MyCommand.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type IN ('" & TABLE_PU_SPTYPE & "','" & TABLE_SL_SPTYPE & "')"
                MyCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
                MyCommand.ExecuteNonQuery()
                ' The parameters are cleared so the reused command carries no leftover @ent_no
                ' into the next adapter select.
                MyCommand.Parameters.Clear()
            End If


            MyCommand.CommandType = CommandType.Text
            ' The ledger DataTable holds only new rows, so this Update issues INSERTs.
            MyCommand.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
            objDataAdapter = New SqlDataAdapter(MyCommand)
            objCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            objDataAdapter.Update(P_Dt_TranData_Table)


            If P_BtnClick = 2 Then
                ' The detail rows are replaced wholesale on edit. Delete all, then re-insert the
                ' grid lines with fresh SR_NO values.
                MyCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                MyCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
                MyCommand.ExecuteNonQuery()
                MyCommand.Parameters.Clear()
            End If

            ' This inserts the freshly built detail rows. The order is header, ledger, then
            ' detail, and all of it commits together.
            MyCommand.CommandText = "select * from " & TABLE_NAME_DTL & ""
            objDataAdapter = New SqlDataAdapter(MyCommand)
            objCommandBuilder = New SqlCommandBuilder(objDataAdapter)
            objDataAdapter.Update(P_Dt_Detail_Table)

            ' Commit happens only after all three updates succeed.
            SqlTran.Commit()
        Catch ex As Exception
            ' Rolling back undoes every step, including the header update and the deletes done in
            ' edit mode.
            SqlTran.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' The connection is closed whether the save succeeded or failed.
            If Not objConnection Is Nothing Then
                objConnection.Close()
                objConnection = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Deletes one bill in a single transaction: detail rows, then its sales and purchase ledger
    ''' rows, then the header. Returns 1 after commit. On any error it rolls back and returns 0
    ''' without a message. P_Dgv is not read.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer
        Dim Sql_Connection_String As String = EltaNex.EltaNex.All_sSQL_Strg
        Dim objConnection As New SqlConnection(Sql_Connection_String)
        Dim objDataAdapter As New SqlDataAdapter
        Dim objCommandBuilder As New SqlCommandBuilder

        Dim SqlTran As SqlTransaction
        Dim MyCommand As SqlCommand = objConnection.CreateCommand()

        objConnection.Open()
        SqlTran = objConnection.BeginTransaction

        Try
            MyCommand.Transaction = SqlTran
            ' The @ent_no parameter is added once and shared by all three delete statements, which
            ' run on the same command.
            MyCommand.Parameters.AddWithValue("@ent_no", P_EntNo)

            ' Dependent rows go first and the header goes last. A failure part way through rolls
            ' back, so it leaves no header without its details.
            MyCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
            MyCommand.ExecuteNonQuery()

            MyCommand.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type IN ('" & TABLE_PU_SPTYPE & "','" & TABLE_SL_SPTYPE & "')"
            MyCommand.ExecuteNonQuery()

            MyCommand.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
            MyCommand.ExecuteNonQuery()

            ' The return value is set only after the commit succeeds.
            SqlTran.Commit()

            DataDelete_ROLL = 1
        Catch ex As Exception
            ' Any failed delete undoes the earlier ones, leaving the bill untouched.
            SqlTran.Rollback()
            DataDelete_ROLL = 0
        Finally
            If Not objConnection Is Nothing Then
                objConnection.Close()
                objConnection = Nothing
            End If
        End Try

    End Function

End Class
End Namespace
