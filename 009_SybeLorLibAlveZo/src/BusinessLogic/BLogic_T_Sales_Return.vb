Imports System.Data.SqlClient
Imports EltaNex.EltaNex
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils
Imports Js_DataGridView

Namespace BusinessLogic
''' <summary>
''' Loads and saves sales-return vouchers across a header table, an item-line table and the shared
''' posting table. SaveData_ROLL fills DataTables in memory from the voucher object and the item
''' grid, then passes them to SaveFinal_ROLL, which writes them in one transaction. DataDelete_ROLL
''' removes the same kinds of rows in one transaction. Every write and delete is limited to the
''' current company, through ccc_co_path, ccc_co_code and ccc_co_query, and to a single ent_no.
''' </summary>
Public Class BLogic_T_Sales_Return
#Region "Variable Declaration"

    ''' <summary>
    ''' Only GetDataObj uses this field. SaveData_ROLL declares a local DataAccess with the same
    ''' name, and the two transactional methods open their own SqlConnection instead of going
    ''' through DataAccess.
    ''' </summary>
    Private Obj_DataAccess As DataAccess
    ''' <summary>
    ''' TABLE_SPTYPE is written as sp_type on every posting row. The deletes filter on it so that
    ''' only this voucher type's postings for an ent_no are removed.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_SL_RETU"
    ''' <summary>
    ''' Item-line table. SaveData_ROLL adds one row for each filled grid row, using the voucher's
    ''' ent_no. Modify and delete remove all of the current company's rows for that ent_no before
    ''' anything new is written.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_SLR_ITEM"
    ''' <summary>
    ''' Only DataDelete_ROLL refers to this table. It clears the entry's rows here first, before the
    ''' item lines, postings and header.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL_QTY As String = "T_SLR_DT"

    Private Shared ReadOnly TABLE_SPTYPE As String = "1SL_RT"
    ''' <summary>
    ''' Written as tr_type on every posting row that SaveData_ROLL builds. Item lines carry the
    ''' separate literal "RTSL", so changing this value does not change what the item table holds.
    ''' </summary>
    Private Shared ReadOnly TABLE_TRTYPE As String = "SL_RT"
#End Region

    ''' <summary>
    ''' Each instance holds only its own DataAccess for GetDataObj. The other methods create their
    ''' data objects on every call, so an instance keeps no voucher state between calls.
    ''' </summary>
    Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Reads only the first row the query returns and gives Nothing when there is none. The query
    ''' must supply every column named below, including the joined names such as book and p_name, or
    ''' Item throws.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As SybeLor.LibAlveZo.Objects.Obj_T_Sales_Return

        'This Functions will return the Data After Reading from Table based on Query Passed
        'and returns to Concern Function
        Dim tmp_Data_Table As New DataTable
        ' The New DataTable above is replaced here. The rows read come from whatever
        ' GetRecordsByQuery returns for the table and query passed through unchanged.
        tmp_Data_Table = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        ' The object is created before the row check and is swapped for Nothing when no row comes
        ' back. Callers must test the result for Nothing before reading any field.
        Dim objAddress As New SybeLor.LibAlveZo.Objects.Obj_T_Sales_Return
        If (tmp_Data_Table.Rows.Count > 0) Then

            ' A DBNull column turns into an empty string, and Val turns that into 0, so missing
            ' numbers load as zero.
            objAddress.T_ENT_NO = Val(tmp_Data_Table.Rows(0).Item("ent_no").ToString)
            ' Text columns keep the raw string, so DBNull becomes an empty string rather than
            ' Nothing. Trailing spaces from fixed-width columns are kept as well.
            objAddress.T_CO_PATH = tmp_Data_Table.Rows(0).Item("co_path").ToString
            ' Val reads only the leading numeric part of the text. "12A" loads as 12, and text
            ' that does not start with a number loads as 0, so bad numbers never raise an
            ' exception here.
            objAddress.T_TR_CODE = Val(tmp_Data_Table.Rows(0).Item("tr_code").ToString)
            objAddress.T_SRAL_NO = Val(tmp_Data_Table.Rows(0).Item("sral_no").ToString)
            objAddress.T_NCBILL_NO = tmp_Data_Table.Rows(0).Item("ncbill_no").ToString
            ' Date columns pass through ToString, so a DateTime value is formatted under the
            ' current culture before it reaches the property. SaveData_ROLL later writes these
            ' strings back into date columns.
            objAddress.T_BILL_DATE = tmp_Data_Table.Rows(0).Item("bill_date").ToString
            objAddress.T_NCCHLN_NO = tmp_Data_Table.Rows(0).Item("ncchln_no").ToString
            objAddress.T_CHLN_DATE = tmp_Data_Table.Rows(0).Item("chln_date").ToString
            objAddress.T_ORD_NO = tmp_Data_Table.Rows(0).Item("ord_no").ToString
            objAddress.T_ORD_DATE = tmp_Data_Table.Rows(0).Item("ord_date").ToString
            objAddress.T_LOT_NO = tmp_Data_Table.Rows(0).Item("lot_no").ToString
            objAddress.T_DL_CODE = Val(tmp_Data_Table.Rows(0).Item("dl_code").ToString)
            objAddress.T_AC_CODE = Val(tmp_Data_Table.Rows(0).Item("ac_code").ToString)
            objAddress.T_BR_CODE = Val(tmp_Data_Table.Rows(0).Item("br_code").ToString)
            objAddress.T_TRNS_CODE = Val(tmp_Data_Table.Rows(0).Item("trns_code").ToString)
            objAddress.T_ST_CODE = Val(tmp_Data_Table.Rows(0).Item("st_code").ToString)
            objAddress.T_TY_CODE = Val(tmp_Data_Table.Rows(0).Item("ty_code").ToString)
            objAddress.T_HASTE = tmp_Data_Table.Rows(0).Item("haste").ToString
            ' Val accepts only a period as the decimal point. If the current culture formats
            ' decimals with a comma, a stored 12,5 would load as 12.
            objAddress.T_TO_PCS = Val(tmp_Data_Table.Rows(0).Item("to_pcs").ToString)
            objAddress.T_TO_QTY = Val(tmp_Data_Table.Rows(0).Item("to_qty").ToString)
            objAddress.T_TO_QTY1 = Val(tmp_Data_Table.Rows(0).Item("to_qty1").ToString)
            objAddress.T_TO_KGS = Val(tmp_Data_Table.Rows(0).Item("to_kgs").ToString)
            objAddress.T_SUB_TOT = Val(tmp_Data_Table.Rows(0).Item("sub_tot").ToString)
            objAddress.T_NET_TOT = Val(tmp_Data_Table.Rows(0).Item("net_tot").ToString)
            objAddress.T_ROUND_OFF = Val(tmp_Data_Table.Rows(0).Item("round_off").ToString)
            objAddress.T_LR_NO = tmp_Data_Table.Rows(0).Item("lr_no").ToString
            objAddress.T_LR_DATE = tmp_Data_Table.Rows(0).Item("lr_date").ToString
            objAddress.T_WEIGHT = Val(tmp_Data_Table.Rows(0).Item("weight").ToString)
            objAddress.T_FREIGHT = Val(tmp_Data_Table.Rows(0).Item("freight").ToString)
            objAddress.T_DUE_DAYS = Val(tmp_Data_Table.Rows(0).Item("due_days").ToString)
            objAddress.T_DUE_DATE = tmp_Data_Table.Rows(0).Item("due_date").ToString
            objAddress.T_STATUS = tmp_Data_Table.Rows(0).Item("status").ToString
            objAddress.T_REMARK_1 = tmp_Data_Table.Rows(0).Item("remark_1").ToString
            objAddress.T_REMARK_2 = tmp_Data_Table.Rows(0).Item("remark_2").ToString
            objAddress.T_PER_1 = Val(tmp_Data_Table.Rows(0).Item("per_1").ToString)
            objAddress.T_AMT_1 = Val(tmp_Data_Table.Rows(0).Item("amt_1").ToString)
            objAddress.T_PER_2 = Val(tmp_Data_Table.Rows(0).Item("per_2").ToString)
            objAddress.T_AMT_2 = Val(tmp_Data_Table.Rows(0).Item("amt_2").ToString)
            objAddress.T_PER_3 = Val(tmp_Data_Table.Rows(0).Item("per_3").ToString)
            objAddress.T_AMT_3 = Val(tmp_Data_Table.Rows(0).Item("amt_3").ToString)
            objAddress.T_PER_4 = Val(tmp_Data_Table.Rows(0).Item("per_4").ToString)
            objAddress.T_AMT_4 = Val(tmp_Data_Table.Rows(0).Item("amt_4").ToString)
            objAddress.T_PER_5 = Val(tmp_Data_Table.Rows(0).Item("per_5").ToString)
            objAddress.T_AMT_5 = Val(tmp_Data_Table.Rows(0).Item("amt_5").ToString)
            objAddress.T_PER_6 = Val(tmp_Data_Table.Rows(0).Item("per_6").ToString)
            objAddress.T_AMT_6 = Val(tmp_Data_Table.Rows(0).Item("amt_6").ToString)
            objAddress.T_AL_HEAD1 = tmp_Data_Table.Rows(0).Item("al_head1").ToString
            objAddress.T_AL_HEAD2 = tmp_Data_Table.Rows(0).Item("al_head2").ToString
            ' SaveData_ROLL copies SGC onto every item line, together with the bill number and
            ' bill date.
            objAddress.T_SGC = tmp_Data_Table.Rows(0).Item("sgc").ToString
            objAddress.T_SEND_ENTNO = Val(tmp_Data_Table.Rows(0).Item("send_entno").ToString)
            objAddress.T_T_ADD = Val(tmp_Data_Table.Rows(0).Item("t_add").ToString)
            objAddress.T_T_LESS = Val(tmp_Data_Table.Rows(0).Item("t_less").ToString)
            objAddress.T_PM_1 = tmp_Data_Table.Rows(0).Item("pm_1").ToString
            objAddress.T_PM_2 = tmp_Data_Table.Rows(0).Item("pm_2").ToString
            objAddress.T_PM_3 = tmp_Data_Table.Rows(0).Item("pm_3").ToString
            objAddress.T_PM_4 = tmp_Data_Table.Rows(0).Item("pm_4").ToString
            objAddress.T_PM_5 = tmp_Data_Table.Rows(0).Item("pm_5").ToString
            objAddress.T_PM_6 = tmp_Data_Table.Rows(0).Item("pm_6").ToString
            objAddress.T_PM_7 = tmp_Data_Table.Rows(0).Item("pm_7").ToString
            objAddress.T_PER_7 = Val(tmp_Data_Table.Rows(0).Item("per_7").ToString)
            objAddress.T_AMT_7 = Val(tmp_Data_Table.Rows(0).Item("amt_7").ToString)
            ' The stored value is loaded as is. SaveData_ROLL replaces it with "C" whenever the
            ' dealer name is one of the two cash names, whatever this field held.
            objAddress.T_OPEN_CLOSE = tmp_Data_Table.Rows(0).Item("open_close").ToString
            ' The CREATED_* and MODIFY_* values round-trip as text. On save, the button code picks
            ' which pair is written, and on modify the other pair keeps its database value.
            objAddress.T_CREATED_BY = tmp_Data_Table.Rows(0).Item("created_by").ToString
            objAddress.T_CREATED_TIME = tmp_Data_Table.Rows(0).Item("created_time").ToString
            objAddress.T_MODIFY_BY = tmp_Data_Table.Rows(0).Item("modify_by").ToString
            objAddress.T_MODIFY_TIME = tmp_Data_Table.Rows(0).Item("modify_time").ToString
            objAddress.T_SL_STATE_CODE = tmp_Data_Table.Rows(0).Item("SL_STATE_CODE").ToString()
            ' The columns from here through type do not exist in the header table that
            ' SaveData_ROLL writes, so the query must join them in. d_name fills T_DL_NAME, which
            ' the save uses to detect a cash voucher. p_name fills T_AC_NAME, which goes into the
            ' posting remarks.
            objAddress.T_BOOK_NAME = tmp_Data_Table.Rows(0).Item("book").ToString
            objAddress.T_AC_NAME = tmp_Data_Table.Rows(0).Item("p_name").ToString
            objAddress.T_DL_NAME = tmp_Data_Table.Rows(0).Item("d_name").ToString
            objAddress.T_BR_NAME = tmp_Data_Table.Rows(0).Item("b_name").ToString
            objAddress.T_ST_NAME = tmp_Data_Table.Rows(0).Item("st_name").ToString
            objAddress.T_TRNS_NAME = tmp_Data_Table.Rows(0).Item("trns_name").ToString
            objAddress.T_TYPE_NAME = tmp_Data_Table.Rows(0).Item("type").ToString
            ' These header tax rates and amounts drive the tax postings in SaveData_ROLL. The
            ' grid's per-line tax values do not, so the postings follow these figures even if the
            ' lines add up differently.
            objAddress.T_SGST_PER = Val(tmp_Data_Table.Rows(0).Item("SGST_PER").ToString)
            objAddress.T_CGST_PER = Val(tmp_Data_Table.Rows(0).Item("CGST_PER").ToString)
            objAddress.T_IGST_PER = Val(tmp_Data_Table.Rows(0).Item("IGST_PER").ToString)
            objAddress.T_CESS_PER = Val(tmp_Data_Table.Rows(0).Item("CESS_PER").ToString)
            objAddress.T_SGST_AMT = Val(tmp_Data_Table.Rows(0).Item("SGST_AMT").ToString)
            objAddress.T_CGST_AMT = Val(tmp_Data_Table.Rows(0).Item("CGST_AMT").ToString)
            objAddress.T_IGST_AMT = Val(tmp_Data_Table.Rows(0).Item("IGST_AMT").ToString)
            objAddress.T_CESS_AMT = Val(tmp_Data_Table.Rows(0).Item("CESS_AMT").ToString)
            objAddress.T_TAXABLE_AMT = Val(tmp_Data_Table.Rows(0).Item("TAXABLE_AMT").ToString)
            objAddress.T_TCS_PER = Val(tmp_Data_Table.Rows(0).Item("TCS_PER").ToString)
            objAddress.T_TCS_AMT = Val(tmp_Data_Table.Rows(0).Item("TCS_AMT").ToString)
            ' SaveData_ROLL loads this column here but never assigns it. A modify leaves the
            ' stored column as it was, and a new row never sets it.
            objAddress.T_BRK_NCBILL_NO = tmp_Data_Table.Rows(0).Item("BRK_NCBILL_NO").ToString

        Else
            objAddress = Nothing

        End If
        ' T_XX_ENT is not filled here. An object loaded by this method carries its unset T_XX_ENT
        ' into the XX_ENT column when it is saved.
        Return objAddress
    End Function

    ''' <summary>
    ''' Saves a return voucher and returns 1 on success. It returns 0 after showing a message if
    ''' building or saving fails, and -1 if the entry being modified is gone. P_BtnClick 2 is the
    ''' modify path: it stamps MODIFY_* and replaces the old item lines and postings.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Sales_Return, ByVal P_Dgv As Js1_DataGridView, _
                              ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, _
                              ByVal P_sl_detail_tbl As String, ByVal P_Dgv2 As Js1_DataGridView, _
                              Optional ByVal DirectSave As String = "") As Integer
        Dim Table_Sl_detail_qty As DataTable = Nothing
        Dim l_i_amt As Decimal
        ' Every item line and posting row uses this entry number. It is set only after the header
        ' row is complete, once the maximum lookup for a new voucher has run.
        Dim New_EntNo As Integer
        Dim Table_Detail As DataTable = Nothing
        Dim tmp_Data_Row As DataRow
        ' This local DataAccess hides the class field for the whole method. Every lookup below,
        ' including GetMaxID, goes through this new instance.
        Dim Obj_DataAccess As New DataAccess
        Dim table As DataTable = Nothing
        Dim P_NCBILL_NO As String
        Dim P_BILL_DATE As String
        Dim P_SGC As String

        Try
            ' A non-zero T_ENT_NO means modify. If that entry no longer exists the method returns
            ' -1 without saving anything. Zero means a new voucher built on an empty schema row.
            If Not (objAddress.T_ENT_NO = 0) Then
                ' The lookup uses ENT_NO alone. The loaded row's CO_PATH and CO_CODE are then
                ' overwritten with the current company's values.
                table = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                If table Is Nothing OrElse table.Rows.Count = 0 Then
                    Return -1
                End If
                tmp_Data_Row = table.Rows(0)
            Else
                ' GetSchema supplies an empty table with the header columns. NewRow gives a
                ' detached row with those columns, and the row joins the table only at Rows.Add
                ' further down, so a failure before then leaves the table empty.
                table = Obj_DataAccess.GetSchema(TABLE_NAME)
                tmp_Data_Row = table.NewRow
            End If
            Dim P_tr_code As Integer = objAddress.T_TR_CODE
            ' The bill number, date and SGC are copied here so that each item line can repeat
            ' them. The detail loop calls ToString on them, so a Nothing value throws there and
            ' the save returns 0.
            P_NCBILL_NO = objAddress.T_NCBILL_NO
            P_BILL_DATE = objAddress.T_BILL_DATE
            P_SGC = objAddress.T_SGC

            For W_ROW As Integer = 0 To P_Dgv2.Rows.Count - 1
            Next

            ' Every saved row carries the current company's path and code. The deletes on modify
            ' and delete filter by ccc_co_query, so only rows of the current company are replaced.
            tmp_Data_Row.Item("CO_PATH") = EltaNex.EltaNex.ccc_co_path
            tmp_Data_Row.Item("CO_CODE") = EltaNex.EltaNex.ccc_co_code
            ' For a new voucher this is zero for now. ENT_NO is replaced with the new number after
            ' all other columns are set, once the maximum has been read.
            tmp_Data_Row.Item("ENT_NO") = objAddress.T_ENT_NO
            tmp_Data_Row.Item("TR_CODE") = objAddress.T_TR_CODE
            tmp_Data_Row.Item("SRAL_NO") = objAddress.T_SRAL_NO
            ' These columns are reset to zero on every save, including a modify.
            tmp_Data_Row.Item("SRAL_NOSR") = 0
            tmp_Data_Row.Item("BILL_AMT") = 0
            tmp_Data_Row.Item("REC_AMT") = 0
            tmp_Data_Row.Item("NET_TOT_BILL") = 0
            tmp_Data_Row.Item("DIFF_GST") = 0

            tmp_Data_Row.Item("NCBILL_NO") = objAddress.T_NCBILL_NO
            ' Dates are assigned as strings, and the DataRow converts them to the column's type.
            ' Text the column cannot take throws, and the Catch below turns that into a message
            ' and a 0 result before anything is written.
            tmp_Data_Row.Item("BILL_DATE") = objAddress.T_BILL_DATE
            tmp_Data_Row.Item("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            tmp_Data_Row.Item("CHLN_DATE") = objAddress.T_CHLN_DATE
            tmp_Data_Row.Item("ORD_NO") = objAddress.T_ORD_NO
            ' A leading space marks a blank order date. In that case ORD_DATE is not touched, so a
            ' new row keeps DBNull and an existing row keeps its stored date. T_ORD_DATE must hold
            ' at least one character. An empty string throws here, and the save returns 0.
            If objAddress.T_ORD_DATE.Substring(0, 1) <> " " Then tmp_Data_Row.Item("ORD_DATE") = objAddress.T_ORD_DATE
            ' Both DL_CODE and AC_CODE are kept on the header. For the postings, the cash-name
            ' check decides which of them becomes the party account.
            tmp_Data_Row.Item("DL_CODE") = objAddress.T_DL_CODE
            tmp_Data_Row.Item("AC_CODE") = objAddress.T_AC_CODE
            tmp_Data_Row.Item("BR_CODE") = objAddress.T_BR_CODE
            tmp_Data_Row.Item("TRNS_CODE") = objAddress.T_TRNS_CODE
            tmp_Data_Row.Item("ST_CODE") = objAddress.T_ST_CODE
            tmp_Data_Row.Item("TY_CODE") = objAddress.T_TY_CODE
            tmp_Data_Row.Item("HASTE") = objAddress.T_HASTE
            tmp_Data_Row.Item("TO_PCS") = objAddress.T_TO_PCS
            tmp_Data_Row.Item("TO_QTY") = objAddress.T_TO_QTY
            tmp_Data_Row.Item("TO_QTY1") = objAddress.T_TO_QTY1
            tmp_Data_Row.Item("TO_KGS") = objAddress.T_TO_KGS
            tmp_Data_Row.Item("SUB_TOT") = objAddress.T_SUB_TOT
            tmp_Data_Row.Item("NET_TOT") = objAddress.T_NET_TOT
            tmp_Data_Row.Item("ROUND_OFF") = objAddress.T_ROUND_OFF
            tmp_Data_Row.Item("LR_NO") = objAddress.T_LR_NO
            ' LR_DATE and DUE_DATE are written with none of the leading-space check used for
            ' ORD_DATE. A blank value here reaches the column as given.
            tmp_Data_Row.Item("LR_DATE") = objAddress.T_LR_DATE
            tmp_Data_Row.Item("WEIGHT") = objAddress.T_WEIGHT
            tmp_Data_Row.Item("FREIGHT") = objAddress.T_FREIGHT
            tmp_Data_Row.Item("DUE_DAYS") = objAddress.T_DUE_DAYS
            tmp_Data_Row.Item("DUE_DATE") = objAddress.T_DUE_DATE
            tmp_Data_Row.Item("STATUS") = objAddress.T_STATUS
            tmp_Data_Row.Item("REMARK_1") = objAddress.T_REMARK_1
            tmp_Data_Row.Item("REMARK_2") = objAddress.T_REMARK_2
            tmp_Data_Row.Item("PER_1") = objAddress.T_PER_1
            tmp_Data_Row.Item("AMT_1") = objAddress.T_AMT_1
            tmp_Data_Row.Item("PER_2") = objAddress.T_PER_2
            tmp_Data_Row.Item("AMT_2") = objAddress.T_AMT_2
            tmp_Data_Row.Item("PER_3") = objAddress.T_PER_3
            tmp_Data_Row.Item("AMT_3") = objAddress.T_AMT_3
            tmp_Data_Row.Item("PER_4") = objAddress.T_PER_4
            tmp_Data_Row.Item("AMT_4") = objAddress.T_AMT_4
            tmp_Data_Row.Item("PER_5") = objAddress.T_PER_5
            tmp_Data_Row.Item("AMT_5") = objAddress.T_AMT_5
            tmp_Data_Row.Item("PER_6") = objAddress.T_PER_6
            tmp_Data_Row.Item("AMT_6") = objAddress.T_AMT_6
            tmp_Data_Row.Item("AL_HEAD1") = objAddress.T_AL_HEAD1
            tmp_Data_Row.Item("AL_HEAD2") = objAddress.T_AL_HEAD2
            tmp_Data_Row.Item("SGC") = objAddress.T_SGC
            tmp_Data_Row.Item("SEND_ENTNO") = objAddress.T_SEND_ENTNO
            tmp_Data_Row.Item("T_ADD") = objAddress.T_T_ADD
            tmp_Data_Row.Item("T_LESS") = objAddress.T_T_LESS
            tmp_Data_Row.Item("PM_1") = objAddress.T_PM_1
            tmp_Data_Row.Item("PM_2") = objAddress.T_PM_2
            tmp_Data_Row.Item("PM_3") = objAddress.T_PM_3
            tmp_Data_Row.Item("PM_4") = objAddress.T_PM_4
            tmp_Data_Row.Item("PM_5") = objAddress.T_PM_5
            tmp_Data_Row.Item("PM_6") = objAddress.T_PM_6
            tmp_Data_Row.Item("PM_7") = objAddress.T_PM_7
            tmp_Data_Row.Item("PER_7") = objAddress.T_PER_7
            tmp_Data_Row.Item("AMT_7") = objAddress.T_AMT_7

            ' The dealer name must match one of these two texts exactly, including case, for the
            ' voucher to be treated as a cash entry.
            If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                ' "C" is forced whatever T_OPEN_CLOSE holds. For any other dealer the caller's
                ' value is saved unchanged.
                tmp_Data_Row.Item("OPEN_CLOSE") = "C"
            Else
                tmp_Data_Row.Item("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            End If

            tmp_Data_Row.Item("SGST_PER") = objAddress.T_SGST_PER
            tmp_Data_Row.Item("CGST_PER") = objAddress.T_CGST_PER
            tmp_Data_Row.Item("IGST_PER") = objAddress.T_IGST_PER
            tmp_Data_Row.Item("CESS_PER") = objAddress.T_CESS_PER
            tmp_Data_Row.Item("SGST_AMT") = objAddress.T_SGST_AMT
            tmp_Data_Row.Item("CGST_AMT") = objAddress.T_CGST_AMT
            tmp_Data_Row.Item("IGST_AMT") = objAddress.T_IGST_AMT
            tmp_Data_Row.Item("CESS_AMT") = objAddress.T_CESS_AMT
            ' The state code is stored as text, unlike the numeric codes above, so it reaches the
            ' column with no Val conversion.
            tmp_Data_Row.Item("SL_STATE_CODE") = objAddress.T_SL_STATE_CODE
            tmp_Data_Row.Item("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
            tmp_Data_Row.Item("TCS_PER") = objAddress.T_TCS_PER
            tmp_Data_Row.Item("TCS_AMT") = objAddress.T_TCS_AMT


            ' XX_ENT comes only from the caller's object. GetDataObj does not load it.
            tmp_Data_Row.Item("XX_ENT") = objAddress.T_XX_ENT
            ' OLD_NEW is set to "N" on every save, insert or modify, so a modified row loses any
            ' other value it held.
            tmp_Data_Row.Item("OLD_NEW") = "N"

            ' On modify the CREATED_* columns keep their loaded values. A new row gets only the
            ' CREATED_* stamps.
            If P_BtnClick = 2 Then
                ' Code 2 is the only value that takes the modify path, both here and in
                ' SaveFinal_ROLL. With any other code, CREATED_* is stamped and SaveFinal_ROLL
                ' deletes no old lines or postings, so the button code must agree with T_ENT_NO.
                tmp_Data_Row.Item("MODIFY_BY") = objAddress.T_MODIFY_BY
                tmp_Data_Row.Item("MODIFY_TIME") = objAddress.T_MODIFY_TIME
            Else
                tmp_Data_Row.Item("CREATED_BY") = objAddress.T_CREATED_BY
                tmp_Data_Row.Item("CREATED_TIME") = objAddress.T_CREATED_TIME
            End If
            ' A new voucher takes the highest ENT_NO plus one. If the maximum is 41, the row is
            ' saved as 42. From here on objAddress.T_ENT_NO holds the old maximum, so New_EntNo is
            ' the number every detail and posting row must use.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                tmp_Data_Row.Item("ENT_NO") = objAddress.T_ENT_NO + 1
                New_EntNo = objAddress.T_ENT_NO + 1
                ' Only a new row is added to the table. An existing row was loaded from the table,
                ' and its edits above are already tracked as a modification.
                table.Rows.Add(tmp_Data_Row)
            Else
                ' On modify the caller's number is kept. The item lines and postings are then
                ' written under the same ent_no whose old rows SaveFinal_ROLL deletes.
                New_EntNo = objAddress.T_ENT_NO
            End If
        Catch ex As Exception
            ' Nothing has been sent to the database yet, so a 0 result from this point leaves the
            ' stored voucher unchanged.
            MsgBox(ex.Message)
            Return (0)
        End Try

        Dim tmp_Data_Row_Dtl As DataRow
        Try
            ' The last grid row is left out because it is the grid's blank entry row. Table_Detail
            ' is created only on the first pass, so it stays Nothing when the grid holds no item
            ' lines.
            For Row As Integer = 0 To P_Dgv.Rows.Count - 2
                If Row = 0 Then Table_Detail = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                'for TrnDetail Table
                tmp_Data_Row_Dtl = Table_Detail.NewRow
                ' Each line carries the current company and the voucher's final ent_no. These are
                ' the values the modify and delete paths match when they clear old lines.
                tmp_Data_Row_Dtl.Item("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Row_Dtl.Item("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Row_Dtl.Item("ENT_NO") = New_EntNo

                ' Line numbers start at 1 and follow the grid order. They are renumbered on every
                ' save because modify deletes and re-inserts all lines.
                tmp_Data_Row_Dtl.Item("SR_NO") = Row + 1

                ' Item lines use the literal RTSL as their type, not TABLE_TRTYPE, so the two type
                ' values are set independently.
                tmp_Data_Row_Dtl.Item("TR_TYPE") = "RTSL"
                tmp_Data_Row_Dtl.Item("TR_CODE") = objAddress.T_TR_CODE
                tmp_Data_Row_Dtl.Item("NCBILL_NO") = P_NCBILL_NO.ToString
                tmp_Data_Row_Dtl.Item("BILL_DATE") = P_BILL_DATE.ToString
                tmp_Data_Row_Dtl.Item("SGC") = P_SGC.ToString

                ' For an EXCEL save only the key and bill fields are written. The item columns
                ' keep their schema defaults.
                If DirectSave = "EXCEL" Then
                Else
                    ' Item code and the six remark cells take the raw cell Value without Val, so
                    ' they reach the row as whatever objects the grid holds. A value the column
                    ' type cannot take throws, and the save returns 0.
                    tmp_Data_Row_Dtl.Item("ITEM_CODE") = P_Dgv.Item("col_item_cd", Row).Value
                    tmp_Data_Row_Dtl.Item("IT_DISC1") = P_Dgv.Item("col_rem1", Row).Value
                    tmp_Data_Row_Dtl.Item("IT_DISC2") = P_Dgv.Item("col_rem2", Row).Value
                    tmp_Data_Row_Dtl.Item("IT_DISC3") = P_Dgv.Item("col_rem3", Row).Value
                    tmp_Data_Row_Dtl.Item("IT_DISC4") = P_Dgv.Item("col_rem4", Row).Value
                    tmp_Data_Row_Dtl.Item("IT_DISC5") = P_Dgv.Item("col_rem5", Row).Value
                    tmp_Data_Row_Dtl.Item("IT_DISC6") = P_Dgv.Item("col_rem6", Row).Value
                    ' Numeric cells go through Val. A blank cell stores 0, and text such as "10
                    ' pcs" stores 10.
                    tmp_Data_Row_Dtl.Item("IT_FLD") = Val(P_Dgv.Item("col_fold", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_CUT") = Val(P_Dgv.Item("col_cut", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_PCS") = Val(P_Dgv.Item("col_pcs", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_QTY") = Val(P_Dgv.Item("col_qty", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_QTY1") = Val(P_Dgv.Item("col_qty1", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_KGS") = Val(P_Dgv.Item("col_kgs", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_MRP") = Val(P_Dgv.Item("col_mrp", Row).Value)

                    ' Rate and amount are copied from the grid as shown. IT_AMOUNT is not
                    ' recomputed here from quantity and rate, so the grid must already hold the
                    ' final line amount.
                    tmp_Data_Row_Dtl.Item("IT_RATE") = Val(P_Dgv.Item("col_rate", Row).Value)
                    tmp_Data_Row_Dtl.Item("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", Row).Value)
                    tmp_Data_Row_Dtl.Item("DISC_PER1") = Val(P_Dgv.Item("col_adls_p1", Row).Value)
                    tmp_Data_Row_Dtl.Item("DISC_AMT1") = Val(P_Dgv.Item("col_adls_a1", Row).Value)
                    tmp_Data_Row_Dtl.Item("DISC_PER2") = Val(P_Dgv.Item("col_adls_p2", Row).Value)
                    tmp_Data_Row_Dtl.Item("DISC_AMT2") = Val(P_Dgv.Item("col_adls_a2", Row).Value)
                    ' The third discount slot is always written as zero, because no grid column is
                    ' read for it.
                    tmp_Data_Row_Dtl.Item("DISC_PER3") = 0.0
                    tmp_Data_Row_Dtl.Item("DISC_AMT3") = 0.0
                    tmp_Data_Row_Dtl.Item("VAT_PER1") = Val(P_Dgv.Item("col_vat_p1", Row).Value)
                    tmp_Data_Row_Dtl.Item("VAT_AMT1") = Val(P_Dgv.Item("col_vat_a1", Row).Value)

                    ' Line GST rates and amounts are stored per line only. The postings further
                    ' down use the header's totals instead.
                    tmp_Data_Row_Dtl.Item("SGST_P") = Val(P_Dgv.Item("col_sgst_p", Row).Value)
                    tmp_Data_Row_Dtl.Item("SGST_A") = Val(P_Dgv.Item("col_sgst_a", Row).Value)
                    tmp_Data_Row_Dtl.Item("CGST_P") = Val(P_Dgv.Item("col_cgst_p", Row).Value)
                    tmp_Data_Row_Dtl.Item("CGST_A") = Val(P_Dgv.Item("col_cgst_a", Row).Value)
                    tmp_Data_Row_Dtl.Item("IGST_P") = Val(P_Dgv.Item("col_igst_p", Row).Value)
                    tmp_Data_Row_Dtl.Item("IGST_A") = Val(P_Dgv.Item("col_igst_a", Row).Value)
                    tmp_Data_Row_Dtl.Item("TOT_GST_P") = Val(P_Dgv.Item("col_tot_gst_p", Row).Value)
                    tmp_Data_Row_Dtl.Item("TOT_GST_A") = Val(P_Dgv.Item("col_tot_gst_a", Row).Value)
                    tmp_Data_Row_Dtl.Item("DIS_PER1") = Val(P_Dgv.Item("col_dis_per1", Row).Value)
                    tmp_Data_Row_Dtl.Item("DIS_AMT1") = Val(P_Dgv.Item("col_dis_amt1", Row).Value)
                    tmp_Data_Row_Dtl.Item("DIS_PER2") = Val(P_Dgv.Item("col_dis_per2", Row).Value)
                    tmp_Data_Row_Dtl.Item("DIS_AMT2") = Val(P_Dgv.Item("col_dis_amt2", Row).Value)
                    tmp_Data_Row_Dtl.Item("RD_RATE1") = Val(P_Dgv.Item("col_rd_rate1", Row).Value)
                    tmp_Data_Row_Dtl.Item("RD_AMT1") = Val(P_Dgv.Item("col_rd_amt1", Row).Value)
                    tmp_Data_Row_Dtl.Item("ADD_AMT1") = Val(P_Dgv.Item("col_add_amt1", Row).Value)

                    tmp_Data_Row_Dtl.Item("CESS_P") = Val(P_Dgv.Item("col_cess_p", Row).Value)
                    tmp_Data_Row_Dtl.Item("CESS_A") = Val(P_Dgv.Item("col_cess_a", Row).Value)
                    ' The subtraction below runs in Double, because Val returns Double. The result
                    ' is converted to Decimal on assignment, and the later sums are carried in
                    ' Decimal.
                    Dim ioadls, Tax, Final As Decimal
                    ' IT_ADLS is add amount minus RD amount, both discounts and the first add-less
                    ' amount. For example, 100 - 10 - 20 - 5 - 15 = 50. IT_TAXABLE is then the
                    ' line amount plus this, 1000 + 50 = 1050. IT_FINAL adds the line's total GST,
                    ' 1050 + 189 = 1239.
                    ioadls = Val(P_Dgv.Item("col_add_amt1", Row).Value) - Val(P_Dgv.Item("col_rd_amt1", Row).Value) - Val(P_Dgv.Item("col_dis_amt1", Row).Value) - Val(P_Dgv.Item("col_dis_amt2", Row).Value) - Val(P_Dgv.Item("col_adls_a1", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_ADLS") = ioadls
                    Tax = Val(P_Dgv.Item("col_amt", Row).Value) + ioadls
                    tmp_Data_Row_Dtl.Item("IT_TAXABLE") = Tax
                    Final = Tax + Val(P_Dgv.Item("col_tot_gst_a", Row).Value)
                    tmp_Data_Row_Dtl.Item("IT_FINAL") = Final

                End If
                ' Both the EXCEL path and the grid path add the row. For EXCEL the row holds only
                ' the key and bill fields.
                Table_Detail.Rows.Add(tmp_Data_Row_Dtl)
            Next

        Catch ex As Exception
            ' The header table is already built but is dropped here. Nothing has been written, so
            ' a 0 result means the database still holds its earlier state.
            MsgBox(ex.Message)
            Return (0)
        End Try


        Dim tmp_Data_Qty_Row As DataRow
        Dim sgst_a, igst_a, cgst_a, cess_a As Decimal
        Dim gst_a As Decimal = 0
        Dim s_round_off1 As Decimal = 0
        Dim s_net1 As Decimal = 0
        ' Posting amounts are copied from the header object, not summed from the grid lines. A
        ' mismatch between the two is saved as it stands.
        sgst_a = objAddress.T_SGST_AMT
        cgst_a = objAddress.T_CGST_AMT
        igst_a = objAddress.T_IGST_AMT
        cess_a = objAddress.T_CESS_AMT
        ' TCS is credited on its own row and subtracted out of s_net1. Both read T_TCS_AMT, which
        ' is why the posting set still balances.
        Dim l_tcs_a As Decimal = objAddress.T_TCS_AMT
        gst_a = sgst_a + cgst_a + igst_a

        ' The posting rows below always balance: debits are NET_TOT plus each tax pair, and
        ' credits are s_net1 plus the same tax pairs plus TCS and round-off. For example, with
        ' NET_TOT 1240.00, round-off 0.60 and TCS 1.24 on or after TRoundOffDt, s_net1 is 1240.00
        ' - 0.60 - 1.24 = 1238.16, and the credits add back to 1240.00.
        TInvDate = objAddress.T_BILL_DATE
        ' Before the TRoundOffDt cutoff no round-off row is posted, so the round-off stays inside
        ' s_net1. With the same figures, s_net1 is 1240.00 - 1.24 = 1238.76. A change to either
        ' branch must keep it equal to NET_TOT minus every separately posted credit.
        If TInvDate >= TRoundOffDt Then
            ' The round-off is signed. A positive value lowers the return-account credit and is
            ' credited separately. A negative value raises it: with NET_TOT 1240.00, round-off
            ' -0.40 and no TCS, s_net1 is 1240.40 and the credits still total 1240.00.
            s_round_off1 = Val(objAddress.T_ROUND_OFF)
            s_net1 = Val(objAddress.T_NET_TOT) - s_round_off1 - Val(objAddress.T_TCS_AMT)
        Else
            s_round_off1 = 0
            s_net1 = Val(objAddress.T_NET_TOT) - Val(objAddress.T_TCS_AMT)
        End If


        Dim Table_All As DataTable = Nothing
        Try

            ' Table_All starts empty from the schema and only receives new rows, so the update in
            ' SaveFinal_ROLL inserts every posting. On modify, the old postings are removed by the
            ' delete that runs just before that insert.
            Table_All = Obj_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)
            tmp_Data_Qty_Row = Table_All.NewRow

            tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
            tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
            tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
            tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
            tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
            tmp_Data_Qty_Row.Item("sr_no") = 0
            ' Rows 0 and 1 put T_SRAL_NO into ncbill_no. Every other posting row uses the bill
            ' number T_NCBILL_NO instead.
            tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_SRAL_NO
            tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_TR_CODE

            ' For a cash entry the party debit goes to the dealer account instead of the customer
            ' account.
            If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_DL_CODE
            Else
                tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_AC_CODE
            End If

            ' Row 0 debits the party with the full net total, including tax, TCS and round-off.
            ' Its tr_code names the contra account.
            tmp_Data_Qty_Row.Item("dr_amount") = objAddress.T_NET_TOT
            tmp_Data_Qty_Row.Item("cr_amount") = 0.0
            tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_REMARK_1
            tmp_Data_Qty_Row.Item("remark_2") = ""
            tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
            tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
            tmp_Data_Qty_Row.Item("pend") = ""
            ' From here on, every posting row gets the same fixed zero or empty values. Only
            ' sr_no, the two accounts, the amounts, ncbill_no and remark_1 differ between rows.
            tmp_Data_Qty_Row.Item("bill_no") = 0
            tmp_Data_Qty_Row.Item("chq_sele") = 0
            tmp_Data_Qty_Row.Item("cr_amt") = 0
            tmp_Data_Qty_Row.Item("db_amt") = 0
            tmp_Data_Qty_Row.Item("chq_code") = 0
            tmp_Data_Qty_Row.Item("cb_ent") = 0
            tmp_Data_Qty_Row.Item("tik_un") = 0
            ' Row 0 is always added, even when NET_TOT is zero, and row 1 always follows it.
            Table_All.Rows.Add(tmp_Data_Qty_Row)

            '************for Debtors AC_code 
            tmp_Data_Qty_Row = Table_All.NewRow
            tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
            tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
            tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
            tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
            tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
            tmp_Data_Qty_Row.Item("sr_no") = 1
            tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_SRAL_NO
            If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_DL_CODE
            Else
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_AC_CODE
            End If
            ' Row 1 swaps row 0's accounts. The return account is posted to, and the party is the
            ' counterpart, chosen as the cash dealer or the customer by the same name check.
            tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_TR_CODE
            tmp_Data_Qty_Row.Item("dr_amount") = 0.0
            ' Row 1 credits the return account with the net total less whatever is posted
            ' separately as TCS and round-off. The party is its contra in tr_code.
            tmp_Data_Qty_Row.Item("cr_amount") = s_net1
            tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_REMARK_1
            tmp_Data_Qty_Row.Item("remark_2") = ""
            tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
            tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
            tmp_Data_Qty_Row.Item("pend") = ""
            tmp_Data_Qty_Row.Item("bill_no") = 0
            tmp_Data_Qty_Row.Item("chq_sele") = 0
            tmp_Data_Qty_Row.Item("cr_amt") = 0
            tmp_Data_Qty_Row.Item("db_amt") = 0
            tmp_Data_Qty_Row.Item("chq_code") = 0
            tmp_Data_Qty_Row.Item("cb_ent") = 0
            tmp_Data_Qty_Row.Item("tik_un") = 0
            Table_All.Rows.Add(tmp_Data_Qty_Row)

            '*************end debtors

            If (igst_a) <> 0 Then

                '********for SGST 62 Igst 

                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 2
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_SRAL_NO
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_TR_CODE
                ' The IGST pair credits the fixed account 77 and debits the return account by the
                ' same amount. The pair nets to zero in total and moves the tax out of the return
                ' account's credit: with s_net1 1238.16 and IGST 189.00, the return account keeps
                ' a net credit of 1049.16.
                tmp_Data_Qty_Row.Item("ac_code") = 77
                tmp_Data_Qty_Row.Item("dr_amount") = 0.0
                tmp_Data_Qty_Row.Item("cr_amount") = igst_a
                ' The remark has the form "<party name> BlNo.<bill no>", with both parts trimmed.
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)

                '************for Debtors 
                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 3
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = 77
                tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_TR_CODE
                ' This debit equals the credit on sr_no 2, with the accounts swapped. Zero IGST
                ' posts neither row.
                tmp_Data_Qty_Row.Item("dr_amount") = igst_a
                tmp_Data_Qty_Row.Item("cr_amount") = 0.0
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)
                '*************end 

            End If

            '************for SGST CGST CST_AC_Code SGST
            If (sgst_a) <> 0 Then
                ' Both the SGST and the CGST pairs sit inside this test, so CGST is posted only
                ' when SGST is non-zero. Each pair balances itself, so leaving one out keeps
                ' debits equal to credits but leaves that tax inside the return account's credit.
                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                ' The sr_no values are fixed per posting kind (0, 1, 2/3, 13 to 18, 21, 25), not
                ' consecutive. This means a row's number identifies its kind whichever optional
                ' rows are present.
                tmp_Data_Qty_Row.Item("sr_no") = 13
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_TR_CODE
                ' The SGST pair uses the fixed account 71, with sr_no 13 for the credit and 14 for
                ' the matching debit.
                tmp_Data_Qty_Row.Item("ac_code") = 71
                tmp_Data_Qty_Row.Item("dr_amount") = 0.0
                tmp_Data_Qty_Row.Item("cr_amount") = sgst_a
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)

                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 14
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = 71
                tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_TR_CODE
                tmp_Data_Qty_Row.Item("dr_amount") = sgst_a
                tmp_Data_Qty_Row.Item("cr_amount") = 0.0
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)


                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 15
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_TR_CODE
                ' The CGST pair uses the fixed account 74, with sr_no 15 for the credit and 16 for
                ' the matching debit of the same cgst_a.
                tmp_Data_Qty_Row.Item("ac_code") = 74
                tmp_Data_Qty_Row.Item("dr_amount") = 0.0
                tmp_Data_Qty_Row.Item("cr_amount") = cgst_a
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)

                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 16
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = 74
                tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_TR_CODE
                tmp_Data_Qty_Row.Item("dr_amount") = cgst_a
                tmp_Data_Qty_Row.Item("cr_amount") = 0.0
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)

            End If
            '**********for Cess_Ac_code
            If (cess_a) <> 0 Then
                ' Cess is tested on its own, separate from the GST amounts. It uses the fixed
                ' account 68, with sr_no 17 for the credit and 18 for the debit.
                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 17
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_TR_CODE
                tmp_Data_Qty_Row.Item("ac_code") = 68
                tmp_Data_Qty_Row.Item("dr_amount") = 0.0
                tmp_Data_Qty_Row.Item("cr_amount") = cess_a
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)

                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 18
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = 68
                tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_TR_CODE
                tmp_Data_Qty_Row.Item("dr_amount") = cess_a
                tmp_Data_Qty_Row.Item("cr_amount") = 0.0
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)
            End If

            '*********************for tcs ac

            If (l_tcs_a) <> 0 Then

                ' TCS gets a single credit row, to the fixed account 69, with no matching debit.
                ' It balances because the same amount was subtracted from s_net1, so row 0's debit
                ' of NET_TOT still covers it.
                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 25
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_TR_CODE
                tmp_Data_Qty_Row.Item("ac_code") = 69
                tmp_Data_Qty_Row.Item("dr_amount") = 0.0
                tmp_Data_Qty_Row.Item("cr_amount") = l_tcs_a
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)


            End If
            '******************************
            '*********for insurance ac_code for Dl_Code 
            If (l_i_amt) <> 0 Then

                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 27
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_AC_CODE
                tmp_Data_Qty_Row.Item("ac_code") = 67
                tmp_Data_Qty_Row.Item("dr_amount") = l_i_amt
                tmp_Data_Qty_Row.Item("cr_amount") = 0.0
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)

                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 28
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = 67
                tmp_Data_Qty_Row.Item("ac_code") = objAddress.T_AC_CODE
                tmp_Data_Qty_Row.Item("dr_amount") = 0.0
                tmp_Data_Qty_Row.Item("cr_amount") = l_i_amt
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)

            End If

            ' The round-off row is written only on or after the cutoff and when non-zero. A
            ' negative round-off is posted as a negative credit, not moved to the debit side.
            If (s_round_off1) <> 0 Then
                tmp_Data_Qty_Row = Table_All.NewRow
                tmp_Data_Qty_Row.Item("co_path") = EltaNex.EltaNex.ccc_co_path
                tmp_Data_Qty_Row.Item("co_code") = EltaNex.EltaNex.ccc_co_code
                tmp_Data_Qty_Row.Item("ent_no") = New_EntNo
                tmp_Data_Qty_Row.Item("ent_date") = objAddress.T_BILL_DATE
                tmp_Data_Qty_Row.Item("tr_type") = TABLE_TRTYPE
                tmp_Data_Qty_Row.Item("sr_no") = 21
                tmp_Data_Qty_Row.Item("ncbill_no") = objAddress.T_NCBILL_NO
                tmp_Data_Qty_Row.Item("tr_code") = objAddress.T_TR_CODE
                ' The round-off credits the fixed account 83, with the return account as
                ' counterpart. The amount is read again from T_ROUND_OFF, which equals
                ' s_round_off1 whenever this row is written.
                tmp_Data_Qty_Row.Item("ac_code") = 83
                tmp_Data_Qty_Row.Item("dr_amount") = 0.0
                tmp_Data_Qty_Row.Item("cr_amount") = objAddress.T_ROUND_OFF
                tmp_Data_Qty_Row.Item("remark_1") = objAddress.T_AC_NAME.ToString.Trim + " BlNo." + objAddress.T_NCBILL_NO.ToString.Trim
                tmp_Data_Qty_Row.Item("remark_2") = ""
                tmp_Data_Qty_Row.Item("sp_type") = TABLE_SPTYPE
                tmp_Data_Qty_Row.Item("cbj") = JS_Validation.TABLE_SL
                tmp_Data_Qty_Row.Item("pend") = ""
                tmp_Data_Qty_Row.Item("bill_no") = 0
                tmp_Data_Qty_Row.Item("chq_sele") = 0
                tmp_Data_Qty_Row.Item("cr_amt") = 0
                tmp_Data_Qty_Row.Item("db_amt") = 0
                tmp_Data_Qty_Row.Item("chq_code") = 0
                tmp_Data_Qty_Row.Item("cb_ent") = 0
                tmp_Data_Qty_Row.Item("tik_un") = 0
                Table_All.Rows.Add(tmp_Data_Qty_Row)
            End If

        Catch ex As Exception
            ' The header, item and posting tables built so far are all dropped here. Nothing has
            ' reached the database.
            MsgBox(ex.Message)
            Return (0)
        End Try

        ' p_fmsg is a Boolean passed to a ByRef Object parameter. Visual Basic copies the
        ' parameter's final value back into p_fmsg after the call, and that is how the True set in
        ' SaveFinal_ROLL's Catch arrives here.
        Dim p_fmsg As Boolean = False

        ' Header, postings and item lines reach the database only here, in one transaction. If any
        ' step fails, none of them are saved and p_fmsg comes back True.
        SaveFinal_ROLL(table, Table_Detail, Table_All, P_Dgv, New_EntNo, P_BtnClick, p_fmsg, Table_Sl_detail_qty)

        ' p_fmsg stays False unless SaveFinal_ROLL reached its Catch.
        If p_fmsg = False Then
            Return (1)
        Else
            Return (0)
        End If
    End Function
    ''' <summary>
    ''' Writes the prepared tables in one transaction on a new connection. The connection is closed
    ''' in Finally whether the work commits or rolls back.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, ByVal P_Dt_Detail_Table As Object, _
                          ByVal P_Dt_TranData_Table As Object, ByVal P_Dgv As Object, _
                          ByVal P_EntNo As Object, ByVal P_BtnClick As Object, _
                          ByRef p_HasError As Object, ByVal P_Dt_Qty_Detail_Table As Object)

        Dim SqlConn As SqlClient.SqlConnection
        Dim SqlComm As SqlClient.SqlCommand
        Dim SqlAdpt As SqlClient.SqlDataAdapter
        Dim SqlBuld As SqlClient.SqlCommandBuilder
        Dim SqlTrans As SqlClient.SqlTransaction
        Dim Str As String

        ' The connection string is read from All_sSQL_Strg on each call. Each save opens a fresh
        ' connection to whatever database that value names at the time.
        Str = All_sSQL_Strg


        SqlConn = New SqlClient.SqlConnection(Str)
        SqlAdpt = New SqlClient.SqlDataAdapter
        SqlBuld = New SqlClient.SqlCommandBuilder

        SqlComm = SqlConn.CreateCommand
        ' The transaction starts before any command runs. Every delete and every adapter below
        ' works through SqlComm, which carries it.
        SqlConn.Open()
        SqlTrans = SqlConn.BeginTransaction

        Try
            SqlComm.Transaction = SqlTrans
            SqlComm.CommandType = CommandType.Text
            ' The select text only lets the command builder derive insert and update commands. No
            ' rows are read from it.
            SqlComm.CommandText = "select * from " & TABLE_NAME & ""
            ' SqlCommandBuilder takes the connection and transaction for its generated INSERT and
            ' UPDATE commands from the adapter's select command, SqlComm. That is how the header
            ' update joins SqlTrans.
            SqlAdpt = New SqlClient.SqlDataAdapter(SqlComm)
            SqlBuld = New SqlClient.SqlCommandBuilder(SqlAdpt)

            ' The header goes first. A new row is inserted and an existing row is updated through
            ' commands generated by the SqlCommandBuilder, which need a primary key on the table
            ' for the update.
            SqlAdpt.Update(P_Dt_Main_Table)

            ' On modify, the old postings of this voucher type are removed before the new set is
            ' inserted. Otherwise the ledger would hold both sets for the same ent_no. Postings
            ' with a different sp_type under the same ent_no are left alone.
            If P_BtnClick = 2 Then
                ' This runs on SqlComm itself, inside SqlTrans. By now the header update has
                ' already been sent in the same transaction.
                SqlComm.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & _
                                      " where " & _
                                        ccc_co_query & " and ent_no=@ENT_NO" & _
                                        " and sp_type = '" & TABLE_SPTYPE & "'"
                SqlComm.Parameters.AddWithValue("@ENT_NO", P_EntNo)
                SqlComm.ExecuteNonQuery()
                ' Cleared so that SqlComm carries no leftover parameter when it is reused as the
                ' next adapter's select command.
                SqlComm.Parameters.Clear()
            End If

            SqlComm.CommandType = CommandType.Text
            ' SqlComm is reused as the new adapter's select command, now with no parameters. The
            ' new builder generates the insert command for the posting table from this text.
            SqlComm.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
            SqlAdpt = New SqlClient.SqlDataAdapter(SqlComm)
            SqlBuld = New SqlClient.SqlCommandBuilder(SqlAdpt)

            ' Every row in Table_All is in the Added state, so this issues one INSERT for each
            ' posting.
            SqlAdpt.Update(P_Dt_TranData_Table)

            ' The old item lines are removed after the postings are saved and before the new lines
            ' are inserted. All of this happens inside the same transaction, so a failure here
            ' also undoes the header and posting changes.
            If P_BtnClick = 2 Then
                SqlComm.CommandText = "delete from " & TABLE_NAME_DTL & _
                                      " where " & _
                                        ccc_co_query & " and ent_no=@ENT_NO" & _
                                        ""
                SqlComm.Parameters.AddWithValue("@ENT_NO", P_EntNo)
                SqlComm.ExecuteNonQuery()
                SqlComm.Parameters.Clear()
            End If

            ' A new adapter and builder are made for the item table, because the generated
            ' commands follow the select text they were built from.
            SqlComm.CommandText = "select * from " & TABLE_NAME_DTL & ""
            SqlAdpt = New SqlClient.SqlDataAdapter(SqlComm)
            SqlBuld = New SqlClient.SqlCommandBuilder(SqlAdpt)
            ' Every item row is new, so this inserts them all. On modify, the old lines were
            ' deleted just before.
            SqlAdpt.Update(P_Dt_Detail_Table)

            ' Commit is reached only after the header update, every delete and both inserts have
            ' succeeded, and only then are the changes made permanent.
            SqlTrans.Commit()
        Catch ex As Exception
            ' Rollback undoes the header update, the deletes and the inserts together. The message
            ' is shown here, and SaveData_ROLL shows none of its own for this failure before
            ' returning 0.
            SqlTrans.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            If SqlConn IsNot Nothing Then
                SqlConn.Close()
                SqlConn = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Deletes one return: its quantity lines, item lines, this voucher type's postings, and then
    ''' the header, all in one transaction. It returns 1 on commit and 0 on rollback, without
    ''' showing a message.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Object, ByVal P_Dgv As Object) As Integer

        Dim SqlConn As SqlClient.SqlConnection
        Dim SqlComm As SqlClient.SqlCommand
        Dim SqlAdpt As SqlClient.SqlDataAdapter
        Dim SqlBuld As SqlClient.SqlCommandBuilder
        Dim SqlTrans As SqlClient.SqlTransaction
        Dim Str As String

        Str = All_sSQL_Strg

        SqlConn = New SqlClient.SqlConnection(Str)
        SqlAdpt = New SqlClient.SqlDataAdapter
        SqlBuld = New SqlClient.SqlCommandBuilder

        SqlComm = SqlConn.CreateCommand
        SqlConn.Open()
        SqlTrans = SqlConn.BeginTransaction

        Try
            SqlComm.Transaction = SqlTrans
            ' The single @ENT_NO parameter is added once and used by all four delete commands
            ' below.
            SqlComm.Parameters.AddWithValue("@ENT_NO", P_EntNo)

            ' Child rows are removed before the header, so the header row goes last within the
            ' transaction.
            SqlComm.CommandText = "delete from " & TABLE_NAME_DTL_QTY & _
                                  " where " & _
                                    ccc_co_query & " and ent_no=@ENT_NO" & _
                                    ""
            ' Quantity lines are removed first. A delete that matches no rows is not an error, so
            ' an entry with no lines still reaches the later deletes.
            SqlComm.ExecuteNonQuery()

            SqlComm.CommandText = "delete from " & TABLE_NAME_DTL & _
                                  " where " & _
                                    ccc_co_query & " and ent_no=@ENT_NO" & _
                                    ""
            ' Item lines for the entry are removed next, matched by company and ent_no only,
            ' whatever their SR_NO.
            SqlComm.ExecuteNonQuery()

            ' Only postings with this voucher's sp_type are removed. Other postings that share the
            ' ent_no stay.
            SqlComm.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & _
                                  " where " & _
                                    ccc_co_query & " and ent_no=@ENT_NO" & _
                                    " and sp_type='" & TABLE_SPTYPE & "'"
            SqlComm.ExecuteNonQuery()

            SqlComm.CommandText = "delete from " & TABLE_NAME & _
                                  "     where " & _
                                    ccc_co_query & " and ent_no=@ENT_NO" & _
                                    ""
            ' Deleting a header that does not exist affects no rows and still commits. A result of
            ' 1 means the transaction committed, not that a row was found.
            SqlComm.ExecuteNonQuery()

            SqlTrans.Commit()
            ' Assigning to the function name sets the return value. The Finally block still runs
            ' before the value is returned.
            DataDelete_ROLL = 1
        Catch ex As Exception
            SqlTrans.Rollback()
            ' Any failing delete undoes the ones before it, so the entry is left whole when 0
            ' comes back.
            DataDelete_ROLL = 0
        Finally
            If SqlConn IsNot Nothing Then
                SqlConn.Close()
                SqlConn = Nothing
            End If
        End Try

    End Function

End Class
End Namespace
