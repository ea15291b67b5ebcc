' Loads, saves and deletes a sales challan made of a header row, item lines and per-piece quantity
' rows, spread over three tables that share an entry number. GetDataObj maps the first row of a
' query result onto an Obj_I_Sl_Challan. SaveData_ROLL builds three in-memory DataTables from the
' header object, the item grid and a work table, then passes them to SaveFinal_ROLL.
' SaveFinal_ROLL writes all three inside one SQL transaction, so a failure leaves none of them
' changed. DataDelete_ROLL removes one entry from all three tables in a single transaction,
' deleting the child rows before the header.
Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.Objects
Imports EltaNex


Namespace BusinessLogic
    Public Class BLogic_I_Sl_Challan_Text

        ''' <summary>
        ''' Shared by GetDataObj. SaveData_ROLL declares a local variable with the same name, so
        ''' that method uses its own DataAccess instance and not this field.
        ''' </summary>
        Dim Obj_DataAccess As DataAccess

        ''' <summary>
        ''' Header table. Its ENT_NO is the key that links the two detail tables to a header row.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME As String = "I_SL_CHALLAN"
        ''' <summary>
        ''' Item-line table. It receives one row per grid line and is keyed by ENT_NO and SR_NO.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME_DTL As String = "I_SL_CH_IT"
        ''' <summary>
        ''' Per-piece quantity table. SaveData_ROLL fills it from the work table named by
        ''' P_sl_detail_tbl.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME_DTL_QTY As String = "I_SLCH_DT"

        ''' <summary>
        ''' Written into the tr_type column of every item-line row that this class saves.
        ''' </summary>
        Private Shared ReadOnly TABLE_TRTYPE As String = "SL"
        Public Sub New()

            Obj_DataAccess = New DataAccess
        End Sub

#Region "GetDataBy TableAndQuery"

        ''' <summary>
        ''' Only row 0 of the result is read, so extra rows are ignored. The method returns Nothing
        ''' when the query yields no rows, and callers must check for that before reading
        ''' properties.
        ''' </summary>
        Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Query As Object) As Obj_I_Sl_Challan
            Dim Tmp_DtMainRecord As New DataTable
            ''object of records,who are going to store database's records into 
            ''objects properties.
            Tmp_DtMainRecord = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim Obj_I_sl_Ch As New Obj_I_Sl_Challan
            If Tmp_DtMainRecord.Rows.Count > 0 Then

                ' Val turns an empty or non-numeric ent_no into 0, so a blank key reads back as a
                ' new, unsaved entry.
                Obj_I_sl_Ch.T_ENT_NO = Val(Tmp_DtMainRecord.Rows(0).Item("ent_no").ToString())
                Obj_I_sl_Ch.T_CO_PATH = Tmp_DtMainRecord.Rows(0).Item("co_path").ToString()


                Obj_I_sl_Ch.T_TR_CODE = Tmp_DtMainRecord.Rows(0).Item("TR_CODE").ToString()
                Obj_I_sl_Ch.T_SRAL_NO = Tmp_DtMainRecord.Rows(0).Item("SRAL_NO").ToString()
                Obj_I_sl_Ch.T_NCBILL_NO = Tmp_DtMainRecord.Rows(0).Item("NCBILL_NO").ToString()
                Obj_I_sl_Ch.T_BILL_DATE = Tmp_DtMainRecord.Rows(0).Item("BILL_DATE").ToString()
                Obj_I_sl_Ch.T_NCCHLN_NO = Tmp_DtMainRecord.Rows(0).Item("NCCHLN_NO").ToString()
                Obj_I_sl_Ch.T_CHLN_DATE = Tmp_DtMainRecord.Rows(0).Item("CHLN_DATE").ToString()
                Obj_I_sl_Ch.T_ORD_NO = Tmp_DtMainRecord.Rows(0).Item("ORD_NO").ToString()
                Obj_I_sl_Ch.T_ORD_DATE = Tmp_DtMainRecord.Rows(0).Item("ORD_DATE").ToString()
                Obj_I_sl_Ch.T_LOT_NO = Tmp_DtMainRecord.Rows(0).Item("LOT_NO").ToString()
                Obj_I_sl_Ch.T_DL_CODE = Tmp_DtMainRecord.Rows(0).Item("DL_CODE").ToString()
                Obj_I_sl_Ch.T_AC_CODE = Tmp_DtMainRecord.Rows(0).Item("AC_CODE").ToString()
                Obj_I_sl_Ch.T_BR_CODE = Tmp_DtMainRecord.Rows(0).Item("BR_CODE").ToString()
                Obj_I_sl_Ch.T_TRNS_CODE = Tmp_DtMainRecord.Rows(0).Item("TRNS_CODE").ToString()
                Obj_I_sl_Ch.T_ST_CODE = Tmp_DtMainRecord.Rows(0).Item("ST_CODE").ToString()
                Obj_I_sl_Ch.T_TY_CODE = Tmp_DtMainRecord.Rows(0).Item("TY_CODE").ToString()
                Obj_I_sl_Ch.T_HASTE = Tmp_DtMainRecord.Rows(0).Item("HASTE").ToString()
                Obj_I_sl_Ch.T_TO_PCS = Tmp_DtMainRecord.Rows(0).Item("TO_PCS").ToString()
                Obj_I_sl_Ch.T_TO_QTY = Tmp_DtMainRecord.Rows(0).Item("TO_QTY").ToString()
                Obj_I_sl_Ch.T_TO_QTY1 = Tmp_DtMainRecord.Rows(0).Item("TO_QTY1").ToString()
                Obj_I_sl_Ch.T_TO_KGS = Tmp_DtMainRecord.Rows(0).Item("TO_KGS").ToString()
                Obj_I_sl_Ch.T_SUB_TOT = Tmp_DtMainRecord.Rows(0).Item("SUB_TOT").ToString()
                Obj_I_sl_Ch.T_NET_TOT = Tmp_DtMainRecord.Rows(0).Item("NET_TOT").ToString()
                Obj_I_sl_Ch.T_ROUND_OFF = Tmp_DtMainRecord.Rows(0).Item("ROUND_OFF").ToString()
                Obj_I_sl_Ch.T_LR_NO = Tmp_DtMainRecord.Rows(0).Item("LR_NO").ToString()
                Obj_I_sl_Ch.T_LR_DATE = Tmp_DtMainRecord.Rows(0).Item("LR_DATE").ToString()
                Obj_I_sl_Ch.T_WEIGHT = Tmp_DtMainRecord.Rows(0).Item("WEIGHT").ToString()
                Obj_I_sl_Ch.T_FREIGHT = Tmp_DtMainRecord.Rows(0).Item("FREIGHT").ToString()
                Obj_I_sl_Ch.T_DUE_DAYS = Tmp_DtMainRecord.Rows(0).Item("DUE_DAYS").ToString()
                Obj_I_sl_Ch.T_DUE_DATE = Tmp_DtMainRecord.Rows(0).Item("DUE_DATE").ToString()
                Obj_I_sl_Ch.T_STATUS = Tmp_DtMainRecord.Rows(0).Item("STATUS").ToString()
                Obj_I_sl_Ch.T_REMARK_1 = Tmp_DtMainRecord.Rows(0).Item("REMARK_1").ToString()
                Obj_I_sl_Ch.T_REMARK_2 = Tmp_DtMainRecord.Rows(0).Item("REMARK_2").ToString()
                Obj_I_sl_Ch.T_PER_1 = Tmp_DtMainRecord.Rows(0).Item("PER_1").ToString()
                Obj_I_sl_Ch.T_AMT_1 = Tmp_DtMainRecord.Rows(0).Item("AMT_1").ToString()
                Obj_I_sl_Ch.T_PER_2 = Tmp_DtMainRecord.Rows(0).Item("PER_2").ToString()
                Obj_I_sl_Ch.T_AMT_2 = Tmp_DtMainRecord.Rows(0).Item("AMT_2").ToString()
                Obj_I_sl_Ch.T_PER_3 = Tmp_DtMainRecord.Rows(0).Item("PER_3").ToString()
                Obj_I_sl_Ch.T_AMT_3 = Tmp_DtMainRecord.Rows(0).Item("AMT_3").ToString()
                Obj_I_sl_Ch.T_PER_4 = Tmp_DtMainRecord.Rows(0).Item("PER_4").ToString()
                Obj_I_sl_Ch.T_AMT_4 = Tmp_DtMainRecord.Rows(0).Item("AMT_4").ToString()
                Obj_I_sl_Ch.T_PER_5 = Tmp_DtMainRecord.Rows(0).Item("PER_5").ToString()
                Obj_I_sl_Ch.T_AMT_5 = Tmp_DtMainRecord.Rows(0).Item("AMT_5").ToString()
                Obj_I_sl_Ch.T_PER_6 = Tmp_DtMainRecord.Rows(0).Item("PER_6").ToString()
                Obj_I_sl_Ch.T_AMT_6 = Tmp_DtMainRecord.Rows(0).Item("AMT_6").ToString()
                Obj_I_sl_Ch.T_AL_HEAD1 = Tmp_DtMainRecord.Rows(0).Item("AL_HEAD1").ToString()
                Obj_I_sl_Ch.T_AL_HEAD2 = Tmp_DtMainRecord.Rows(0).Item("AL_HEAD2").ToString()
                Obj_I_sl_Ch.T_SGC = Tmp_DtMainRecord.Rows(0).Item("SGC").ToString()
                Obj_I_sl_Ch.T_SEND_ENTNO = Tmp_DtMainRecord.Rows(0).Item("SEND_ENTNO").ToString()
                Obj_I_sl_Ch.T_T_ADD = Tmp_DtMainRecord.Rows(0).Item("T_ADD").ToString()
                Obj_I_sl_Ch.T_T_LESS = Tmp_DtMainRecord.Rows(0).Item("T_LESS").ToString()
                Obj_I_sl_Ch.T_PM_1 = Tmp_DtMainRecord.Rows(0).Item("PM_1").ToString()
                Obj_I_sl_Ch.T_PM_2 = Tmp_DtMainRecord.Rows(0).Item("PM_2").ToString()
                Obj_I_sl_Ch.T_PM_3 = Tmp_DtMainRecord.Rows(0).Item("PM_3").ToString()
                Obj_I_sl_Ch.T_PM_4 = Tmp_DtMainRecord.Rows(0).Item("PM_4").ToString()
                Obj_I_sl_Ch.T_PM_5 = Tmp_DtMainRecord.Rows(0).Item("PM_5").ToString()
                Obj_I_sl_Ch.T_PM_6 = Tmp_DtMainRecord.Rows(0).Item("PM_6").ToString()
                Obj_I_sl_Ch.T_CHLN_NO = Tmp_DtMainRecord.Rows(0).Item("CHLN_NO").ToString()
                Obj_I_sl_Ch.T_CCHLN_NO = Tmp_DtMainRecord.Rows(0).Item("CCHLN_NO").ToString()

                ' The name columns p_name, d_name, b_name, st_name, trns_name and type are not
                ' written by SaveData_ROLL. P_Query must return them, or Item throws and the call
                ' fails.
                Obj_I_sl_Ch.T_AC_NAME = Tmp_DtMainRecord.Rows(0).Item("p_name").ToString()
                Obj_I_sl_Ch.T_DL_NAME = Tmp_DtMainRecord.Rows(0).Item("d_name").ToString()
                Obj_I_sl_Ch.T_BR_NAME = Tmp_DtMainRecord.Rows(0).Item("b_name").ToString()
                Obj_I_sl_Ch.T_ST_NAME = Tmp_DtMainRecord.Rows(0).Item("st_name").ToString()
                Obj_I_sl_Ch.T_TRNS_NAME = Tmp_DtMainRecord.Rows(0).Item("trns_name").ToString()
                Obj_I_sl_Ch.T_TYPE_NAME = Tmp_DtMainRecord.Rows(0).Item("type").ToString()
            Else
                ' Nothing rather than an empty object tells the caller that no record matched.
                Obj_I_sl_Ch = Nothing
            End If
            Return Obj_I_sl_Ch
        End Function

#End Region

#Region "ROLL WISE SAVE OPTION"

        ''' <summary>
        ''' Returns -1 when an existing ENT_NO has no header row, 0 when any stage throws or the
        ''' transaction is rolled back, and 1 on success. No database write happens until
        ''' SaveFinal_ROLL runs. P_BtnClick is passed through unchanged, and the value 2 makes the
        ''' final save delete the old detail rows first.
        ''' </summary>
        Public Function SaveData_ROLL(ByVal objAddress As Obj_I_Sl_Challan, _
                                      ByVal P_Dgv As Js_DataGridView.Js1_DataGridView, _
                                      ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_sl_detail_tbl As String) As Integer
            ' The entry number stamped on every item-line and quantity row, so the children stay
            ' linked to the header.
            Dim Tmp_DtEntNo As Integer
            Dim Tmp_DtTrans_code As Integer

            Dim Tmp_NcChln_No_in As String
            Dim Tmp_chln_date_in As String

            Dim Tmp_Sgc As String

            Dim Tmp_DtMainTable As DataTable = Nothing
            ''defined a datatable object name "Tmp_DtMainTable" for main_table 
            Dim Tmp_DtMainRow As DataRow
            ''defined a datarow object name "Tmp_DtMainRow" for main_Row
            Dim Obj_DataAccess As New DataAccess

            Try
                ' A nonzero ENT_NO means edit. The fetched row is changed in place, so the adapter
                ' later sends an UPDATE rather than an INSERT.
                If objAddress.T_ENT_NO <> 0 Then
                    Tmp_DtMainTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                    If Tmp_DtMainTable Is Nothing OrElse Tmp_DtMainTable.Rows.Count = 0 Then
                        Return -1
                    Else
                        Tmp_DtMainRow = Tmp_DtMainTable.Rows(0)
                        ''if table is found then the present column set(by updates)
                        ''as a current setting
                    End If
                Else
                    ' For a new entry the row is built from the table schema. It is added to the
                    ' table only after its ENT_NO has been worked out below.
                    Tmp_DtMainTable = Obj_DataAccess.GetSchema(TABLE_NAME)
                    ''else  Get schema according to given table name for new row in table.  
                    Tmp_DtMainRow = Tmp_DtMainTable.NewRow()
                    ''and create a newrow to add new row.
                End If

                ' Captured once here so that every detail row in the loops below gets the same
                ' transaction code, SGC, challan number and date.
                Tmp_DtTrans_code = objAddress.T_TR_CODE
                Tmp_NcChln_No_in = objAddress.T_NCCHLN_NO
                Tmp_chln_date_in = objAddress.T_CHLN_DATE
                Tmp_Sgc = objAddress.T_SGC


                ''here, we select/set each element/either column value of table from
                ''theirs setting and corresponding to it's property value to be saved 
                ''according to where condition or either new row value.

                Tmp_DtMainRow("CO_PATH") = CCC_CO_PATH
                ' For a new entry this writes 0 at first. The block at the end of this Try
                ' replaces it with the next number.
                Tmp_DtMainRow("ENT_NO") = objAddress.T_ENT_NO
                Tmp_DtMainRow("TR_CODE") = objAddress.T_TR_CODE
                Tmp_DtMainRow("SRAL_NO") = objAddress.T_SRAL_NO
                Tmp_DtMainRow("NCBILL_NO") = objAddress.T_NCBILL_NO
                Tmp_DtMainRow("BILL_DATE") = objAddress.T_BILL_DATE
                Tmp_DtMainRow("NCCHLN_NO") = objAddress.T_NCCHLN_NO
                Tmp_DtMainRow("CHLN_DATE") = objAddress.T_CHLN_DATE
                Tmp_DtMainRow("ORD_NO") = objAddress.T_ORD_NO
                Tmp_DtMainRow("ORD_DATE") = objAddress.T_ORD_DATE
                Tmp_DtMainRow("LOT_NO") = objAddress.T_LOT_NO
                Tmp_DtMainRow("DL_CODE") = objAddress.T_DL_CODE
                Tmp_DtMainRow("AC_CODE") = objAddress.T_AC_CODE
                Tmp_DtMainRow("BR_CODE") = objAddress.T_BR_CODE
                Tmp_DtMainRow("TRNS_CODE") = objAddress.T_TRNS_CODE
                Tmp_DtMainRow("ST_CODE") = objAddress.T_ST_CODE
                Tmp_DtMainRow("TY_CODE") = objAddress.T_TY_CODE
                Tmp_DtMainRow("HASTE") = objAddress.T_HASTE
                Tmp_DtMainRow("TO_PCS") = objAddress.T_TO_PCS

                Tmp_DtMainRow("TO_QTY") = objAddress.T_TO_QTY
                Tmp_DtMainRow("TO_QTY1") = objAddress.T_TO_QTY1
                Tmp_DtMainRow("TO_KGS") = objAddress.T_TO_KGS
                Tmp_DtMainRow("SUB_TOT") = objAddress.T_SUB_TOT
                Tmp_DtMainRow("NET_TOT") = objAddress.T_NET_TOT
                Tmp_DtMainRow("ROUND_OFF") = objAddress.T_ROUND_OFF
                Tmp_DtMainRow("LR_NO") = objAddress.T_LR_NO
                Tmp_DtMainRow("LR_DATE") = objAddress.T_LR_DATE
                Tmp_DtMainRow("WEIGHT") = objAddress.T_WEIGHT
                Tmp_DtMainRow("FREIGHT") = objAddress.T_FREIGHT
                Tmp_DtMainRow("DUE_DAYS") = objAddress.T_DUE_DAYS
                Tmp_DtMainRow("DUE_DATE") = objAddress.T_DUE_DATE
                Tmp_DtMainRow("STATUS") = objAddress.T_STATUS
                Tmp_DtMainRow("REMARK_1") = objAddress.T_REMARK_1
                Tmp_DtMainRow("REMARK_2") = objAddress.T_REMARK_2
                Tmp_DtMainRow("PER_1") = objAddress.T_PER_1
                Tmp_DtMainRow("AMT_1") = objAddress.T_AMT_1
                Tmp_DtMainRow("PER_2") = objAddress.T_PER_2
                Tmp_DtMainRow("AMT_2") = objAddress.T_AMT_2
                Tmp_DtMainRow("PER_3") = objAddress.T_PER_3
                Tmp_DtMainRow("AMT_3") = objAddress.T_AMT_3
                Tmp_DtMainRow("PER_4") = objAddress.T_PER_4
                Tmp_DtMainRow("AMT_4") = objAddress.T_AMT_4
                Tmp_DtMainRow("PER_5") = objAddress.T_PER_5
                Tmp_DtMainRow("AMT_5") = objAddress.T_AMT_5
                Tmp_DtMainRow("PER_6") = objAddress.T_PER_6
                Tmp_DtMainRow("AMT_6") = objAddress.T_AMT_6
                Tmp_DtMainRow("AL_HEAD1") = objAddress.T_AL_HEAD1
                Tmp_DtMainRow("AL_HEAD2") = objAddress.T_AL_HEAD2
                Tmp_DtMainRow("SGC") = objAddress.T_SGC
                Tmp_DtMainRow("SEND_ENTNO") = objAddress.T_SEND_ENTNO
                Tmp_DtMainRow("T_ADD") = objAddress.T_T_ADD
                Tmp_DtMainRow("T_LESS") = objAddress.T_T_LESS
                Tmp_DtMainRow("PM_1") = objAddress.T_PM_1
                Tmp_DtMainRow("PM_2") = objAddress.T_PM_2
                Tmp_DtMainRow("PM_3") = objAddress.T_PM_3
                Tmp_DtMainRow("PM_4") = objAddress.T_PM_4
                Tmp_DtMainRow("PM_5") = objAddress.T_PM_5
                Tmp_DtMainRow("PM_6") = objAddress.T_PM_6
                Tmp_DtMainRow("CHLN_NO") = objAddress.T_CHLN_NO
                Tmp_DtMainRow("CCHLN_NO") = objAddress.T_CCHLN_NO

                ' Example: when the highest stored ENT_NO is 41, objAddress.T_ENT_NO becomes 41,
                ' while the row and Tmp_DtEntNo get 42. After the call, the caller's object holds
                ' 41, not the number that was saved.
                If objAddress.T_ENT_NO = 0 Then
                    objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                    Tmp_DtMainRow("ENT_NO") = objAddress.T_ENT_NO + 1
                    ''if entry number is zero then get maxid from table's max entry no. and 
                    ''set new entry number one more than it
                    Tmp_DtEntNo = objAddress.T_ENT_NO + 1
                    ' Only a new row needs adding. An edited row already belongs to
                    ' Tmp_DtMainTable.
                    Tmp_DtMainTable.Rows.Add(Tmp_DtMainRow)
                    ''and insert new rows into table main_table
                Else
                    Tmp_DtEntNo = objAddress.T_ENT_NO
                    ''else assign that entry number to it which is already set.

                End If

            Catch ex As Exception
                ' Any failure while building the header is shown in a message box and returns 0.
                ' Nothing has been written yet at this point.
                MsgBox(ex.Message())
                Return 0
            End Try

            Dim Tmp_DtDtl_Table As DataTable = Nothing
            '' defined a datatable object name "Tmp_DtDtl_Table" for detail_table
            Dim Tmp_DtDtl_Row As DataRow
            '' defined a datarow object name "Tmp_DtDtl_Row" for detail_Row

            Dim Obj_I_sl_Ch_Dtl As New Obj_I_Sl_Ch_It
            '' define an object of detail table

            Try
                ' Runs up to Count - 2, so the grid's last row is never saved. With 4 grid rows, i
                ' runs from 0 to 2 and three lines are stored. With one row or none the loop does
                ' not run, Tmp_DtDtl_Table stays Nothing, and SaveFinal_ROLL skips the item
                ' insert.
                For i As Integer = 0 To P_Dgv.Rows.Count - 2
                    ' The schema is fetched once, on the first pass, and every later row is
                    ' created from that same table.
                    If i = 0 Then
                        ''If i=0 then GetSchema for detail table name or detail table's table_name
                        Tmp_DtDtl_Table = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                    End If
                    Tmp_DtDtl_Row = Tmp_DtDtl_Table.NewRow
                    ''after set one row , same create new row and set it's property value 
                    ''corresponding to property.

                    Tmp_DtDtl_Row("CO_PATH") = CCC_CO_PATH
                    Tmp_DtDtl_Row("tr_type") = TABLE_TRTYPE
                    Tmp_DtDtl_Row("ENT_NO") = Tmp_DtEntNo
                    ' SR_NO is the 1-based grid position, so rows are renumbered from 1 on each
                    ' save.
                    Tmp_DtDtl_Row("SR_NO") = i + 1
                    Tmp_DtDtl_Row("AUTO_NO") = 0
                    Tmp_DtDtl_Row("TR_CODE") = Tmp_DtTrans_code

                    Tmp_DtDtl_Row("SGC") = Tmp_Sgc.ToString()

                    Tmp_DtDtl_Row("NCCHLN_NO") = Tmp_NcChln_No_in
                    ' The line's BILL_DATE column takes the header's challan date, not the
                    ' header's bill date.
                    Tmp_DtDtl_Row("BILL_DATE") = Tmp_chln_date_in


                    ' The text columns are copied as raw cell values, without Val, so empty cells
                    ' are passed to the row as they are.
                    Tmp_DtDtl_Row("ITEM_CODE") = P_Dgv.Item("col_item_cd", i).Value
                    Tmp_DtDtl_Row("IT_DISC1") = P_Dgv.Item("col_rem1", i).Value
                    Tmp_DtDtl_Row("IT_DISC2") = P_Dgv.Item("col_rem2", i).Value
                    Tmp_DtDtl_Row("IT_DISC3") = P_Dgv.Item("col_rem3", i).Value
                    Tmp_DtDtl_Row("IT_DISC4") = P_Dgv.Item("col_rem4", i).Value
                    Tmp_DtDtl_Row("IT_DISC5") = P_Dgv.Item("col_rem5", i).Value

                    ' Val reads only the leading numeric part of a cell. For example, "12.5m"
                    ' becomes 12.5, and text that does not start with a number becomes 0.
                    Tmp_DtDtl_Row("IT_FLD") = Val(P_Dgv.Item("col_fold", i).Value)
                    Tmp_DtDtl_Row("IT_CUT") = Val(P_Dgv.Item("col_cut", i).Value)
                    Tmp_DtDtl_Row("IT_PCS") = Val(P_Dgv.Item("col_pcs", i).Value)
                    Tmp_DtDtl_Row("IT_QTY") = Val(P_Dgv.Item("col_qty", i).Value)
                    Tmp_DtDtl_Row("IT_QTY1") = Val(P_Dgv.Item("col_qty1", i).Value)
                    Tmp_DtDtl_Row("IT_KGS") = Val(P_Dgv.Item("col_kgs", i).Value)
                    ' MRP and the third discount pair are not taken from the grid and are stored
                    ' as 0.
                    Tmp_DtDtl_Row("IT_MRP") = Val(0)

                    Tmp_DtDtl_Row("IT_RATE") = Val(P_Dgv.Item("col_rate", i).Value)
                    Tmp_DtDtl_Row("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", i).Value)

                    Tmp_DtDtl_Row("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", i).Value)

                    Tmp_DtDtl_Row("DISC_PER1") = Val(P_Dgv.Item("col_adls_p1", i).Value)
                    Tmp_DtDtl_Row("DISC_AMT1") = Val(P_Dgv.Item("col_adls_a1", i).Value)
                    Tmp_DtDtl_Row("DISC_PER2") = Val(P_Dgv.Item("col_adls_p2", i).Value)
                    Tmp_DtDtl_Row("DISC_AMT2") = Val(P_Dgv.Item("col_adls_a2", i).Value)
                    Tmp_DtDtl_Row("DISC_PER3") = Val(0)
                    Tmp_DtDtl_Row("DISC_AMT3") = Val(0)

                    Tmp_DtDtl_Row("VAT_PER1") = Val(P_Dgv.Item("col_vat_p1", i).Value)
                    Tmp_DtDtl_Row("VAT_AMT1") = Val(P_Dgv.Item("col_vat_a1", i).Value)
                    Tmp_DtDtl_Row("VAT_PER2") = Val(P_Dgv.Item("col_vat_p2", i).Value)
                    Tmp_DtDtl_Row("VAT_AMT2") = Val(P_Dgv.Item("col_vat_a2", i).Value)
                    Tmp_DtDtl_Row("IT_DISC6") = P_Dgv.Item("col_rem6", i).Value

                    ' Cross-reference entry and line numbers read from the grid. Non-numeric
                    ' values become 0 through Val.
                    Tmp_DtDtl_Row("XX_ENTNO") = Val(P_Dgv.Item("Col_entno", i).Value)
                    Tmp_DtDtl_Row("XX_ENT_SRNO") = Val(P_Dgv.Item("Col_ent_srno", i).Value)

                    Tmp_DtDtl_Row("STOCK_CP") = P_Dgv.Item("Col_stk_cp", i).Value

                    Tmp_DtDtl_Table.Rows.Add(Tmp_DtDtl_Row)
                Next i
            Catch ex As Exception
                MsgBox(ex.Message())
                Return 0
            End Try

            Dim Tmp_DtQty_Dtl_Table As DataTable = Nothing
            '' defined a datatable object name "Tmp_DtQty_Dtl_Table" for detail_table
            Dim Tmp_DtQty_Dtl_Row As DataRow
            '' defined a datarow object name "Tmp_DtQty_Dtl_Row" for detail_Row

            Dim Obj_I_sl_Ch_Dtl_Qty As New Obj_I_Slch_Dt
            '' define an object of detail table


            Try
                Dim Tmp_Dt As New DataTable

                ' P_sl_detail_tbl is a table name placed straight into the query text, and every
                ' row of that table is read. If it is empty, Tmp_DtQty_Dtl_Table stays Nothing and
                ' no quantity rows are saved.
                Tmp_Dt = Obj_DataAccess.GetAllRecords(" " & P_sl_detail_tbl & " ")
                For i As Integer = 0 To Tmp_Dt.Rows.Count - 1

                    ' Like the item loop, the schema is fetched only on the first row.
                    If i = 0 Then
                        Tmp_DtQty_Dtl_Table = Obj_DataAccess.GetSchema(TABLE_NAME_DTL_QTY)
                    End If

                    Tmp_DtQty_Dtl_Row = Tmp_DtQty_Dtl_Table.NewRow
                    Tmp_DtQty_Dtl_Row("CO_PATH") = CCC_CO_PATH
                    ' Each work-table row is reassigned to this entry whatever entry it came from,
                    ' so the work table should hold only the current challan's rows.
                    Tmp_DtQty_Dtl_Row("ENT_NO") = Tmp_DtEntNo
                    Tmp_DtQty_Dtl_Row("TR_CODE") = objAddress.T_TR_CODE

                    ' SR_NO and NO_SR are copied as text, while the code and measure columns go
                    ' through Val, so blanks in those become 0.
                    Tmp_DtQty_Dtl_Row("SR_NO") = Tmp_Dt.Rows(i).Item("sr_no").ToString()
                    Tmp_DtQty_Dtl_Row("NO_SR") = Tmp_Dt.Rows(i).Item("no_sr").ToString()
                    Tmp_DtQty_Dtl_Row("REMARK_1") = Tmp_Dt.Rows(i).Item("remark_1").ToString()
                    Tmp_DtQty_Dtl_Row("ITEM_CODE") = Val(Tmp_Dt.Rows(i).Item("item_code").ToString())
                    Tmp_DtQty_Dtl_Row("IT_CUT") = Val(Tmp_Dt.Rows(i).Item("it_cut").ToString())
                    Tmp_DtQty_Dtl_Row("IT_DT_NETQTY") = Val(Tmp_Dt.Rows(i).Item("IT_DT_NETQTY").ToString())
                    Tmp_DtQty_Dtl_Row("IT_DT_PCS") = Val(Tmp_Dt.Rows(i).Item("IT_DT_PCS").ToString())
                    Tmp_DtQty_Dtl_Row("QTY") = Val(Tmp_Dt.Rows(i).Item("qty").ToString())
                    Tmp_DtQty_Dtl_Row("CTN_NO") = Tmp_Dt.Rows(i).Item("CTN_NO").ToString()
                    Tmp_DtQty_Dtl_Row("DESIGN_NO") = Tmp_Dt.Rows(i).Item("DESIGN_NO").ToString()
                    Tmp_DtQty_Dtl_Row("QUALITY") = Tmp_Dt.Rows(i).Item("QUALITY").ToString()
                    Tmp_DtQty_Dtl_Row("YARD") = Val(Tmp_Dt.Rows(i).Item("YARD").ToString())
                    Tmp_DtQty_Dtl_Row("NET_WGT") = Val(Tmp_Dt.Rows(i).Item("NET_WGT").ToString())
                    Tmp_DtQty_Dtl_Row("GRS_WGT") = Val(Tmp_Dt.Rows(i).Item("GRS_WGT").ToString())
                    Tmp_DtQty_Dtl_Table.Rows.Add(Tmp_DtQty_Dtl_Row)

                Next i
                ' Only the local references are dropped here. The work table itself is not cleared
                ' by this method.
                Tmp_Dt = Nothing
                Tmp_DtQty_Dtl_Row = Nothing

            Catch ex As Exception
                MsgBox(ex.Message())
                Return 0
            End Try

            ' Passed ByRef, so SaveFinal_ROLL can set it to True when its transaction fails and is
            ' rolled back.
            Dim TmpHasError = False

            Call SaveFinal_ROLL(Tmp_DtMainTable, Tmp_DtDtl_Table, P_Dgv, Tmp_DtEntNo, P_BtnClick, TmpHasError, Tmp_DtQty_Dtl_Table)

            ' A rolled-back save returns 0, the same value the build stages return on failure.
            If TmpHasError = True Then
                Return 0

            Else
                Return 1
            End If
        End Function

        ''' <summary>
        ''' Writes all three tables on one connection and one transaction, in this order: header,
        ''' then (on edit) delete and reinsert the item lines, then (on edit) delete and reinsert
        ''' the quantity rows. Nothing is committed unless every step succeeds.
        ''' </summary>
        Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, _
                                  ByVal P_Dt_Detail_Table As Object, _
                                  ByVal P_Dgv As Object, _
                                  ByVal P_EntNo As Object, _
                                  ByVal P_BtnClick As Object, _
                                  ByRef p_HasError As Object, _
                                  ByVal P_Dt_Qty_Detail_Table As Object)
            Dim Tmp_Constr As String = All_sSQL_Strg
            Dim Cnt As SqlConnection = New SqlConnection(Tmp_Constr)
            Dim cmd As SqlCommand
            Dim trn As SqlTransaction
            Dim oDadotr As New SqlDataAdapter
            Dim OCmdBuildr As New SqlCommandBuilder

            cmd = Cnt.CreateCommand
            ' Open and BeginTransaction sit outside the Try. A connection failure here is not
            ' caught by this method or by SaveData_ROLL, so it reaches their caller.
            Cnt.Open()
            trn = Cnt.BeginTransaction()
            Try
                cmd.Transaction = trn
                cmd.CommandType = CommandType.Text
                ' SqlCommandBuilder generates the INSERT and UPDATE statements from this SELECT.
                ' That needs the table's key columns, and the adapter runs on cmd, which carries
                ' trn.
                cmd.CommandText = "select * from " & TABLE_NAME & ""
                oDadotr = New SqlDataAdapter(cmd)
                OCmdBuildr = New SqlCommandBuilder(oDadotr)
                ' Sends an INSERT for a newly added header row and an UPDATE for an edited one.
                oDadotr.Update(P_Dt_Main_Table)

                ' When editing (P_BtnClick = 2), the old lines of this entry are deleted first so
                ' that the rebuilt grid lines replace them instead of duplicating them.
                If P_BtnClick = 2 Then
                    cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                    cmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                    cmd.ExecuteNonQuery()
                    ' The parameter list is cleared so the later delete can add @ent_no again on
                    ' the same command.
                    cmd.Parameters.Clear()
                End If


                ' When the grid had no lines this is skipped. On an edit the old lines were
                ' already deleted above, so the entry is left with no item lines.
                If Not P_Dt_Detail_Table Is Nothing Then
                    cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
                    oDadotr = New SqlDataAdapter(cmd)
                    OCmdBuildr = New SqlCommandBuilder(oDadotr)
                    oDadotr.Update(P_Dt_Detail_Table)
                End If

                ' The same replace-on-edit step for the quantity table. It runs after the item
                ' lines are written but inside the same transaction.
                If P_BtnClick = 2 Then
                    cmd.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & ccc_co_query & " and ent_no=@ent_no"
                    cmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                    cmd.ExecuteNonQuery()
                    cmd.Parameters.Clear()
                End If


                ' Skipped when the work table had no rows. On an edit this leaves the entry with
                ' no quantity rows.
                If Not P_Dt_Qty_Detail_Table Is Nothing Then
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = "select * from " & TABLE_NAME_DTL_QTY & ""
                    oDadotr = New SqlDataAdapter(cmd)
                    OCmdBuildr = New SqlCommandBuilder(oDadotr)
                    oDadotr.Update(P_Dt_Qty_Detail_Table)
                End If


                ' The only commit point. Until here, none of the header, line or quantity changes
                ' are visible.
                trn.Commit()
            Catch ex As Exception
                ' Rollback undoes the header change as well, so header and details cannot drift
                ' apart. The flag tells SaveData_ROLL to return 0.
                trn.Rollback()
                p_HasError = True
                MsgBox(ex.Message())
            Finally
                ' Runs on both success and failure, so the connection is closed whichever way the
                ' Try ends.
                If (Cnt Is Nothing) = False Then
                    Cnt.Close()
                    Cnt = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Deletes one entry from the quantity, item and header tables, in that order, inside one
        ''' transaction. It returns 1 after commit and 0 after rollback, and shows no message on
        ''' failure.
        ''' </summary>
        Public Function DataDelete_ROLL(ByVal P_EntNo As Object) As Integer
            Dim Tmp_Constr As String = All_sSQL_Strg
            Dim Cnt As SqlConnection = New SqlConnection(Tmp_Constr)
            Dim cmd As SqlCommand
            Dim trn As SqlTransaction
            Dim oDadotr As New SqlDataAdapter
            Dim OCmdBuildr As New SqlCommandBuilder
            cmd = Cnt.CreateCommand
            Cnt.Open()
            ' As in SaveFinal_ROLL, Open and BeginTransaction are outside the Try, so a connection
            ' failure is thrown to the caller instead of returning 0.
            trn = Cnt.BeginTransaction()
            Try
                cmd.Transaction = trn
                ' Added once and reused by all three deletes, because only CommandText changes
                ' between them.
                cmd.Parameters.AddWithValue("@ent_no", P_EntNo)

                ''for qty_detail table

                cmd.CommandText = "delete from " & TABLE_NAME_DTL_QTY & " where " & ccc_co_query & " and ent_no=@ent_no"

                ' Child rows are removed before the header so that no detail row is left pointing
                ' at a missing header.
                cmd.ExecuteNonQuery()


                '''for detail table
                cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"

                cmd.ExecuteNonQuery()


                ''for main table
                cmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"

                ' Deleting zero rows is not an error. An unknown entry number still commits and
                ' returns 1.
                cmd.ExecuteNonQuery()

                trn.Commit()

                ' Returning from inside the Try still runs the Finally block, so the connection is
                ' closed.
                Return 1

            Catch ex As Exception
                trn.Rollback()
                ' Any failed delete rolls back all three, so the entry stays whole.
                Return 0
            Finally
                If (Cnt Is Nothing) = False Then
                    Cnt.Close()
                    Cnt = Nothing
                End If
            End Try
        End Function

#End Region

    End Class

End Namespace
