' Loads, saves and deletes a sales challan that is stored as one header row in I_SL_CHALLAN plus
' item lines in I_SL_CH_IT, tied together by ENT_NO. GetDataObj copies the first row of a query
' result into an Obj_I_Sl_Challan. SaveData_ROLL turns that object into a header DataRow and the
' grid rows into line DataRows. It then passes both tables to SaveFinal_ROLL, which writes them in
' one SQL Server transaction and reports failure through a ByRef flag. DataDelete_ROLL removes the
' lines and then the header for an entry number, also in one transaction.
Imports Js_DataGridView
Imports SybeLor.LibAlveZo.Objects
Imports EltaNex
Namespace BusinessLogic

    Public Class BLogic_I_Sl_Challan

        ''' <summary>
        ''' Used only by GetDataObj. SaveData_ROLL declares a local variable of the same name that
        ''' hides this field.
        ''' </summary>
        Private Obj_DataAccess As DataAccess

        ''' <summary>
        ''' Header table name. It is concatenated into the SQL text in SaveFinal_ROLL and
        ''' DataDelete_ROLL and passed to DataAccess for lookups and schema.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME As String = "I_SL_CHALLAN"
        ''' <summary>
        ''' Line table name. It is used the same way for the item rows, which are deleted and
        ''' inserted by ENT_NO.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME_DTL As String = "I_SL_CH_IT"
        ''' <summary>
        ''' Written into the tr_type column of every line row that SaveData_ROLL builds.
        ''' </summary>
        Private Shared ReadOnly TABLE_TRTYPE As String = "SL"


        Public Sub New()
            Obj_DataAccess = New DataAccess()
        End Sub

        ''' <summary>
        ''' Runs P_Query through DataAccess and maps only row 0 of the result. It returns Nothing
        ''' when the result is empty, so callers must check before using it. Every column read here
        ''' must be present in the result, or the DataRow indexer throws. That includes the name
        ''' columns p_name, d_name, b_name, st_name, trns_name and type.
        ''' </summary>
        Public Function GetDataObj(P_Table, P_Query) As Obj_I_Sl_Challan
            Dim V_DataTable As DataTable = New DataTable()
            V_DataTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim V_Obj_I_Sl_Challan As Obj_I_Sl_Challan = New Obj_I_Sl_Challan()

            If V_DataTable.Rows.Count > 0 Then


                ' Val turns ent_no into a number. Empty or non-numeric text gives 0, which
                ' SaveData_ROLL would treat as a new challan.
                V_Obj_I_Sl_Challan.T_ENT_NO = Val(V_DataTable.Rows(0)("ent_no").ToString)
                V_Obj_I_Sl_Challan.T_CO_PATH = V_DataTable.Rows(0)("co_path").ToString
                V_Obj_I_Sl_Challan.T_TR_CODE = V_DataTable.Rows(0)("TR_CODE").ToString
                V_Obj_I_Sl_Challan.T_SRAL_NO = V_DataTable.Rows(0)("SRAL_NO").ToString
                V_Obj_I_Sl_Challan.T_NCBILL_NO = V_DataTable.Rows(0)("NCBILL_NO").ToString
                V_Obj_I_Sl_Challan.T_BILL_DATE = V_DataTable.Rows(0)("BILL_DATE").ToString
                V_Obj_I_Sl_Challan.T_NCCHLN_NO = V_DataTable.Rows(0)("NCCHLN_NO").ToString
                V_Obj_I_Sl_Challan.T_CHLN_DATE = V_DataTable.Rows(0)("CHLN_DATE").ToString
                V_Obj_I_Sl_Challan.T_ORD_NO = V_DataTable.Rows(0)("ORD_NO").ToString
                V_Obj_I_Sl_Challan.T_ORD_DATE = V_DataTable.Rows(0)("ORD_DATE").ToString
                V_Obj_I_Sl_Challan.T_LOT_NO = V_DataTable.Rows(0)("LOT_NO").ToString
                V_Obj_I_Sl_Challan.T_DL_CODE = V_DataTable.Rows(0)("DL_CODE").ToString
                V_Obj_I_Sl_Challan.T_AC_CODE = V_DataTable.Rows(0)("AC_CODE").ToString
                V_Obj_I_Sl_Challan.T_BR_CODE = V_DataTable.Rows(0)("BR_CODE").ToString
                V_Obj_I_Sl_Challan.T_TRNS_CODE = V_DataTable.Rows(0)("TRNS_CODE").ToString
                V_Obj_I_Sl_Challan.T_ST_CODE = V_DataTable.Rows(0)("ST_CODE").ToString
                V_Obj_I_Sl_Challan.T_TY_CODE = V_DataTable.Rows(0)("TY_CODE").ToString
                V_Obj_I_Sl_Challan.T_HASTE = V_DataTable.Rows(0)("HASTE").ToString
                V_Obj_I_Sl_Challan.T_TO_PCS = V_DataTable.Rows(0)("TO_PCS").ToString
                V_Obj_I_Sl_Challan.T_TO_QTY = V_DataTable.Rows(0)("TO_QTY").ToString
                V_Obj_I_Sl_Challan.T_TO_QTY1 = V_DataTable.Rows(0)("TO_QTY1").ToString
                V_Obj_I_Sl_Challan.T_TO_KGS = V_DataTable.Rows(0)("TO_KGS").ToString
                V_Obj_I_Sl_Challan.T_SUB_TOT = V_DataTable.Rows(0)("SUB_TOT").ToString
                V_Obj_I_Sl_Challan.T_NET_TOT = V_DataTable.Rows(0)("NET_TOT").ToString
                V_Obj_I_Sl_Challan.T_ROUND_OFF = V_DataTable.Rows(0)("ROUND_OFF").ToString
                V_Obj_I_Sl_Challan.T_LR_NO = V_DataTable.Rows(0)("LR_NO").ToString
                V_Obj_I_Sl_Challan.T_LR_DATE = V_DataTable.Rows(0)("LR_DATE").ToString
                V_Obj_I_Sl_Challan.T_WEIGHT = V_DataTable.Rows(0)("WEIGHT").ToString
                V_Obj_I_Sl_Challan.T_FREIGHT = V_DataTable.Rows(0)("FREIGHT").ToString
                V_Obj_I_Sl_Challan.T_DUE_DAYS = V_DataTable.Rows(0)("DUE_DAYS").ToString
                V_Obj_I_Sl_Challan.T_DUE_DATE = V_DataTable.Rows(0)("DUE_DATE").ToString
                V_Obj_I_Sl_Challan.T_STATUS = V_DataTable.Rows(0)("STATUS").ToString
                V_Obj_I_Sl_Challan.T_REMARK_1 = V_DataTable.Rows(0)("REMARK_1").ToString
                V_Obj_I_Sl_Challan.T_REMARK_2 = V_DataTable.Rows(0)("REMARK_2").ToString
                V_Obj_I_Sl_Challan.T_PER_1 = V_DataTable.Rows(0)("PER_1").ToString
                V_Obj_I_Sl_Challan.T_AMT_1 = V_DataTable.Rows(0)("AMT_1").ToString
                V_Obj_I_Sl_Challan.T_PER_2 = V_DataTable.Rows(0)("PER_2").ToString
                V_Obj_I_Sl_Challan.T_AMT_2 = V_DataTable.Rows(0)("AMT_2").ToString
                V_Obj_I_Sl_Challan.T_PER_3 = V_DataTable.Rows(0)("PER_3").ToString
                V_Obj_I_Sl_Challan.T_AMT_3 = V_DataTable.Rows(0)("AMT_3").ToString
                V_Obj_I_Sl_Challan.T_PER_4 = V_DataTable.Rows(0)("PER_4").ToString
                V_Obj_I_Sl_Challan.T_AMT_4 = V_DataTable.Rows(0)("AMT_4").ToString
                V_Obj_I_Sl_Challan.T_PER_5 = V_DataTable.Rows(0)("PER_5").ToString
                V_Obj_I_Sl_Challan.T_AMT_5 = V_DataTable.Rows(0)("AMT_5").ToString
                V_Obj_I_Sl_Challan.T_PER_6 = V_DataTable.Rows(0)("PER_6").ToString
                V_Obj_I_Sl_Challan.T_AMT_6 = V_DataTable.Rows(0)("AMT_6").ToString
                V_Obj_I_Sl_Challan.T_AL_HEAD1 = V_DataTable.Rows(0)("AL_HEAD1").ToString
                V_Obj_I_Sl_Challan.T_AL_HEAD2 = V_DataTable.Rows(0)("AL_HEAD2").ToString
                V_Obj_I_Sl_Challan.T_SGC = V_DataTable.Rows(0)("SGC").ToString
                V_Obj_I_Sl_Challan.T_SEND_ENTNO = V_DataTable.Rows(0)("SEND_ENTNO").ToString
                V_Obj_I_Sl_Challan.T_T_ADD = V_DataTable.Rows(0)("T_ADD").ToString
                V_Obj_I_Sl_Challan.T_T_LESS = V_DataTable.Rows(0)("T_LESS").ToString
                V_Obj_I_Sl_Challan.T_PM_1 = V_DataTable.Rows(0)("PM_1").ToString
                V_Obj_I_Sl_Challan.T_PM_2 = V_DataTable.Rows(0)("PM_2").ToString
                V_Obj_I_Sl_Challan.T_PM_3 = V_DataTable.Rows(0)("PM_3").ToString
                V_Obj_I_Sl_Challan.T_PM_4 = V_DataTable.Rows(0)("PM_4").ToString
                V_Obj_I_Sl_Challan.T_PM_5 = V_DataTable.Rows(0)("PM_5").ToString
                V_Obj_I_Sl_Challan.T_PM_6 = V_DataTable.Rows(0)("PM_6").ToString
                V_Obj_I_Sl_Challan.T_CHLN_NO = V_DataTable.Rows(0)("CHLN_NO").ToString
                V_Obj_I_Sl_Challan.T_CCHLN_NO = V_DataTable.Rows(0)("CCHLN_NO").ToString
                ' The name fields come from the query's own columns, not from I_SL_CHALLAN fields,
                ' and SaveData_ROLL never writes them back.
                V_Obj_I_Sl_Challan.T_AC_NAME = V_DataTable.Rows(0)("p_name").ToString
                V_Obj_I_Sl_Challan.T_DL_NAME = V_DataTable.Rows(0)("d_name").ToString
                V_Obj_I_Sl_Challan.T_BR_NAME = V_DataTable.Rows(0)("b_name").ToString
                V_Obj_I_Sl_Challan.T_ST_NAME = V_DataTable.Rows(0)("st_name").ToString
                V_Obj_I_Sl_Challan.T_TRNS_NAME = V_DataTable.Rows(0)("trns_name").ToString
                V_Obj_I_Sl_Challan.T_TYPE_NAME = V_DataTable.Rows(0)("type").ToString

            Else
                V_Obj_I_Sl_Challan = Nothing
            End If

            Return V_Obj_I_Sl_Challan

        End Function

        ''' <summary>
        ''' Returns 1 when saved, 0 after any exception or a failed write, and -1 when an edit
        ''' target cannot be found. P_BtnClick goes unchanged to SaveFinal_ROLL, where 2 makes it
        ''' replace the stored lines. DirectSave "EXCEL" selects the reduced line mapping.
        ''' </summary>
        Public Function SaveData_ROLL(objAddress As Obj_I_Sl_Challan, P_Dgv As Js1_DataGridView, P_Tmp_Data_Table As DataTable, P_BtnClick As Integer, Optional ByVal DirectSave As String = "") As Integer

            Dim V_DataTable As DataTable      'Table Structure Item
            Dim V_CurrentRow As DataRow
            Dim Obj_DataAccess As DataAccess = Nothing
            Obj_DataAccess = New DataAccess()       'Class Library..

            Dim V_Entno As Integer = 0
            Dim V_TR_TYPE As String
            Dim V_TR_CODE As Integer
            Dim V_NCCHLN_NO As String
            Dim V_CHLN_DATE As String
            Dim V_SGC As String

            Try
                ' A nonzero entry number means edit. The stored row is fetched so that assigning
                ' values marks it Modified and the adapter later issues an UPDATE. A zero means
                ' insert. The new row is built from the schema only and is added to the table
                ' below, so the adapter issues an INSERT.
                If objAddress.T_ENT_NO <> 0 Then

                    V_DataTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)

                    ' A Nothing result and an empty result both give -1 before anything is
                    ' written.
                    If V_DataTable Is Nothing Then
                        Return -1
                    End If

                    If V_DataTable.Rows.Count = 0 Then
                        Return -1
                    End If

                    V_CurrentRow = V_DataTable.Rows(0)

                Else ' insert mode
                    V_DataTable = Obj_DataAccess.GetSchema(TABLE_NAME)
                    V_CurrentRow = V_DataTable.NewRow()

                End If

                ' These header values are kept so that every line row carries the same TR_CODE,
                ' SGC, challan number and challan date as the header.
                V_TR_CODE = objAddress.T_TR_CODE
                V_NCCHLN_NO = objAddress.T_NCCHLN_NO
                V_CHLN_DATE = objAddress.T_CHLN_DATE
                V_SGC = objAddress.T_SGC

                ' CO_PATH comes from the shared ccc_co_path, not from objAddress.T_CO_PATH, so a
                ' value loaded by GetDataObj is not written back.
                V_CurrentRow("CO_PATH") = ccc_co_path
                ' For a new challan this writes 0. The block below replaces it before the row is
                ' added.
                V_CurrentRow("ENT_NO") = objAddress.T_ENT_NO
                V_CurrentRow("TR_CODE") = objAddress.T_TR_CODE
                V_CurrentRow("SRAL_NO") = objAddress.T_SRAL_NO
                V_CurrentRow("NCBILL_NO") = objAddress.T_NCBILL_NO
                V_CurrentRow("BILL_DATE") = objAddress.T_BILL_DATE
                V_CurrentRow("NCCHLN_NO") = objAddress.T_NCCHLN_NO
                V_CurrentRow("CHLN_DATE") = objAddress.T_CHLN_DATE
                V_CurrentRow("ORD_NO") = objAddress.T_ORD_NO
                V_CurrentRow("ORD_DATE") = objAddress.T_ORD_DATE
                V_CurrentRow("LOT_NO") = objAddress.T_LOT_NO
                V_CurrentRow("DL_CODE") = objAddress.T_DL_CODE
                V_CurrentRow("AC_CODE") = objAddress.T_AC_CODE
                V_CurrentRow("BR_CODE") = objAddress.T_BR_CODE
                V_CurrentRow("TRNS_CODE") = objAddress.T_TRNS_CODE
                V_CurrentRow("ST_CODE") = objAddress.T_ST_CODE
                V_CurrentRow("TY_CODE") = objAddress.T_TY_CODE
                V_CurrentRow("HASTE") = objAddress.T_HASTE
                V_CurrentRow("TO_PCS") = objAddress.T_TO_PCS
                V_CurrentRow("TO_QTY") = objAddress.T_TO_QTY
                V_CurrentRow("TO_QTY1") = objAddress.T_TO_QTY1
                V_CurrentRow("TO_KGS") = objAddress.T_TO_KGS
                V_CurrentRow("SUB_TOT") = objAddress.T_SUB_TOT
                V_CurrentRow("NET_TOT") = objAddress.T_NET_TOT
                V_CurrentRow("ROUND_OFF") = objAddress.T_ROUND_OFF
                V_CurrentRow("LR_NO") = objAddress.T_LR_NO
                V_CurrentRow("LR_DATE") = objAddress.T_LR_DATE
                V_CurrentRow("WEIGHT") = objAddress.T_WEIGHT
                V_CurrentRow("FREIGHT") = objAddress.T_FREIGHT
                V_CurrentRow("DUE_DAYS") = objAddress.T_DUE_DAYS
                V_CurrentRow("DUE_DATE") = objAddress.T_DUE_DATE
                V_CurrentRow("STATUS") = objAddress.T_STATUS
                V_CurrentRow("REMARK_1") = objAddress.T_REMARK_1
                V_CurrentRow("REMARK_2") = objAddress.T_REMARK_2
                V_CurrentRow("PER_1") = objAddress.T_PER_1
                V_CurrentRow("AMT_1") = objAddress.T_AMT_1
                V_CurrentRow("PER_2") = objAddress.T_PER_2
                V_CurrentRow("AMT_2") = objAddress.T_AMT_2
                V_CurrentRow("PER_3") = objAddress.T_PER_3
                V_CurrentRow("AMT_3") = objAddress.T_AMT_3
                V_CurrentRow("PER_4") = objAddress.T_PER_4
                V_CurrentRow("AMT_4") = objAddress.T_AMT_4
                V_CurrentRow("PER_5") = objAddress.T_PER_5
                V_CurrentRow("AMT_5") = objAddress.T_AMT_5
                V_CurrentRow("PER_6") = objAddress.T_PER_6
                V_CurrentRow("AMT_6") = objAddress.T_AMT_6
                V_CurrentRow("AL_HEAD1") = objAddress.T_AL_HEAD1
                V_CurrentRow("AL_HEAD2") = objAddress.T_AL_HEAD2
                V_CurrentRow("SGC") = objAddress.T_SGC
                V_CurrentRow("SEND_ENTNO") = objAddress.T_SEND_ENTNO
                V_CurrentRow("T_ADD") = objAddress.T_T_ADD
                V_CurrentRow("T_LESS") = objAddress.T_T_LESS
                V_CurrentRow("PM_1") = objAddress.T_PM_1
                V_CurrentRow("PM_2") = objAddress.T_PM_2
                V_CurrentRow("PM_3") = objAddress.T_PM_3
                V_CurrentRow("PM_4") = objAddress.T_PM_4
                V_CurrentRow("PM_5") = objAddress.T_PM_5
                V_CurrentRow("PM_6") = objAddress.T_PM_6
                V_CurrentRow("CHLN_NO") = objAddress.T_CHLN_NO
                V_CurrentRow("CCHLN_NO") = objAddress.T_CCHLN_NO
                ' ENT_NO 0 means a new challan. It gets the current maximum plus one, so with a
                ' maximum of 57 the header and every line get 58. objAddress.T_ENT_NO takes the
                ' number only once the save succeeds.
                If objAddress.T_ENT_NO = 0 Then
                    V_Entno = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO") + 1
                    V_CurrentRow("ENT_NO") = V_Entno
                    V_DataTable.Rows.Add(V_CurrentRow)
                Else
                    ' Editing keeps the existing number, so the replacement lines attach to the
                    ' same header row.
                    V_Entno = objAddress.T_ENT_NO
                End If

            Catch ex As Exception
                ' A failure while building the header shows the message and returns 0. Nothing has
                ' reached the database at this point.
                MsgBox(ex.Message)
                Return 0
            End Try

            Dim CltObjChallan As Obj_I_Sl_Ch_It = New Obj_I_Sl_Ch_It()
            Dim V_DataTable_Dtl As DataTable = Nothing
            Dim J As Integer
            Dim V_Row As Integer
            Dim V_CurrentRow_Dtl As DataRow

            Try


                ' The loop stops at Count - 2, so the last grid row is never saved. With 4 grid
                ' rows, J runs from 0 to 2 and produces lines with SR_NO 1, 2 and 3. The schema
                ' table is fetched only on the first pass. Every line row is newly added, so the
                ' adapter inserts all of them.
                For J = 0 To P_Dgv.Rows.Count - 2
                    If J = 0 Then
                        V_DataTable_Dtl = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                    End If
                    V_CurrentRow_Dtl = V_DataTable_Dtl.NewRow()
                    ' In EXCEL mode only the item code, pieces, quantities, rate, amount and unit
                    ' come from the grid. Remarks are blank; fold, cut, kgs, discounts, VAT and
                    ' the XX links are zero; STOCK_CP is "P".
                    If DirectSave = "EXCEL" Then
                        V_CurrentRow_Dtl("CO_PATH") = ccc_co_path
                        V_CurrentRow_Dtl("tr_type") = TABLE_TRTYPE
                        V_CurrentRow_Dtl("ENT_NO") = V_Entno
                        V_CurrentRow_Dtl("SR_NO") = J + 1
                        V_CurrentRow_Dtl("AUTO_NO") = 0
                        V_CurrentRow_Dtl("TR_CODE") = V_TR_CODE
                        V_CurrentRow_Dtl("SGC") = V_SGC.ToString
                        V_CurrentRow_Dtl("NCCHLN_NO") = V_NCCHLN_NO
                        ' Each line's BILL_DATE receives the header's challan date, not its bill
                        ' date.
                        V_CurrentRow_Dtl("BILL_DATE") = V_CHLN_DATE
                        V_CurrentRow_Dtl("ITEM_CODE") = P_Dgv.Item("col_item_cd", J).Value
                        V_CurrentRow_Dtl("IT_DISC1") = ""
                        V_CurrentRow_Dtl("IT_DISC2") = ""
                        V_CurrentRow_Dtl("IT_DISC3") = ""
                        V_CurrentRow_Dtl("IT_DISC4") = ""
                        V_CurrentRow_Dtl("IT_DISC5") = ""
                        V_CurrentRow_Dtl("IT_FLD") = 0
                        V_CurrentRow_Dtl("IT_CUT") = 0
                        ' Val reads the leading numeric part of the cell, so "12.5 m" gives 12.5
                        ' and an empty cell gives 0 instead of raising an error.
                        V_CurrentRow_Dtl("IT_PCS") = Val(P_Dgv.Item("col_pcs", J).Value)
                        V_CurrentRow_Dtl("IT_QTY") = Val(P_Dgv.Item("col_qty", J).Value)
                        V_CurrentRow_Dtl("IT_QTY1") = Val(P_Dgv.Item("col_qty1", J).Value)
                        V_CurrentRow_Dtl("IT_KGS") = 0
                        V_CurrentRow_Dtl("IT_MRP") = 0.0
                        V_CurrentRow_Dtl("IT_RATE") = Val(P_Dgv.Item("col_rate", J).Value)
                        V_CurrentRow_Dtl("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", J).Value)
                        V_CurrentRow_Dtl("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", J).Value)

                        V_CurrentRow_Dtl("DISC_PER1") = 0
                        V_CurrentRow_Dtl("DISC_AMT1") = 0
                        V_CurrentRow_Dtl("DISC_PER2") = 0
                        V_CurrentRow_Dtl("DISC_AMT2") = 0
                        V_CurrentRow_Dtl("DISC_PER3") = 0
                        V_CurrentRow_Dtl("DISC_AMT3") = 0.0
                        V_CurrentRow_Dtl("VAT_PER1") = 0
                        V_CurrentRow_Dtl("VAT_AMT1") = 0
                        V_CurrentRow_Dtl("VAT_PER2") = 0
                        V_CurrentRow_Dtl("VAT_AMT2") = 0
                        V_CurrentRow_Dtl("IT_DISC6") = ""
                        V_CurrentRow_Dtl("XX_ENTNO") = 0
                        V_CurrentRow_Dtl("XX_ENT_SRNO") = 0
                        V_CurrentRow_Dtl("STOCK_CP") = "P"
                        V_DataTable_Dtl.Rows.Add(V_CurrentRow_Dtl)
                    Else
                        V_CurrentRow_Dtl("CO_PATH") = ccc_co_path
                        V_CurrentRow_Dtl("tr_type") = TABLE_TRTYPE
                        V_CurrentRow_Dtl("ENT_NO") = V_Entno
                        V_CurrentRow_Dtl("SR_NO") = J + 1
                        V_CurrentRow_Dtl("AUTO_NO") = 0
                        V_CurrentRow_Dtl("TR_CODE") = V_TR_CODE
                        V_CurrentRow_Dtl("SGC") = V_SGC.ToString
                        V_CurrentRow_Dtl("NCCHLN_NO") = V_NCCHLN_NO
                        V_CurrentRow_Dtl("BILL_DATE") = V_CHLN_DATE
                        V_CurrentRow_Dtl("ITEM_CODE") = P_Dgv.Item("col_item_cd", J).Value
                        ' The remark cells are stored as they are, without Val or trimming.
                        V_CurrentRow_Dtl("IT_DISC1") = P_Dgv.Item("col_rem1", J).Value
                        V_CurrentRow_Dtl("IT_DISC2") = P_Dgv.Item("col_rem2", J).Value
                        V_CurrentRow_Dtl("IT_DISC3") = P_Dgv.Item("col_rem3", J).Value
                        V_CurrentRow_Dtl("IT_DISC4") = P_Dgv.Item("col_rem4", J).Value
                        V_CurrentRow_Dtl("IT_DISC5") = P_Dgv.Item("col_rem5", J).Value
                        V_CurrentRow_Dtl("IT_FLD") = Val(P_Dgv.Item("col_fold", J).Value)
                        V_CurrentRow_Dtl("IT_CUT") = Val(P_Dgv.Item("col_cut", J).Value)
                        V_CurrentRow_Dtl("IT_PCS") = Val(P_Dgv.Item("col_pcs", J).Value)
                        V_CurrentRow_Dtl("IT_QTY") = Val(P_Dgv.Item("col_qty", J).Value)
                        V_CurrentRow_Dtl("IT_QTY1") = Val(P_Dgv.Item("col_qty1", J).Value)
                        V_CurrentRow_Dtl("IT_KGS") = Val(P_Dgv.Item("col_kgs", J).Value)
                        V_CurrentRow_Dtl("IT_MRP") = 0.0
                        V_CurrentRow_Dtl("IT_RATE") = Val(P_Dgv.Item("col_rate", J).Value)
                        V_CurrentRow_Dtl("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", J).Value)
                        V_CurrentRow_Dtl("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", J).Value)

                        V_CurrentRow_Dtl("DISC_PER1") = Val(P_Dgv.Item("col_adls_p1", J).Value)
                        V_CurrentRow_Dtl("DISC_AMT1") = Val(P_Dgv.Item("col_adls_a1", J).Value)
                        V_CurrentRow_Dtl("DISC_PER2") = Val(P_Dgv.Item("col_adls_p2", J).Value)
                        V_CurrentRow_Dtl("DISC_AMT2") = Val(P_Dgv.Item("col_adls_a2", J).Value)
                        V_CurrentRow_Dtl("DISC_PER3") = 0.0
                        V_CurrentRow_Dtl("DISC_AMT3") = 0.0
                        V_CurrentRow_Dtl("VAT_PER1") = Val(P_Dgv.Item("col_vat_p1", J).Value)
                        V_CurrentRow_Dtl("VAT_AMT1") = Val(P_Dgv.Item("col_vat_a1", J).Value)
                        V_CurrentRow_Dtl("VAT_PER2") = Val(P_Dgv.Item("col_vat_p2", J).Value)
                        V_CurrentRow_Dtl("VAT_AMT2") = Val(P_Dgv.Item("col_vat_a2", J).Value)
                        V_CurrentRow_Dtl("IT_DISC6") = P_Dgv.Item("col_rem6", J).Value
                        V_CurrentRow_Dtl("XX_ENTNO") = Val(P_Dgv.Item("Col_entno", J).Value) ' FOR MILL EX ENTNO INCHALAN 
                        V_CurrentRow_Dtl("XX_ENT_SRNO") = Val(P_Dgv.Item("Col_ent_srno", J).Value)
                        ' STOCK_CP is trimmed, so a padded cell value such as "P " is stored as
                        ' "P".
                        V_CurrentRow_Dtl("STOCK_CP") = P_Dgv.Item("Col_stk_cp", J).Value.ToString.Trim
                        V_DataTable_Dtl.Rows.Add(V_CurrentRow_Dtl)
                    End If
                Next

            Catch ex As Exception
                ' A failure while building the lines also returns 0 before any write, so the
                ' header is not saved on its own.
                MsgBox(ex.Message)
                Return 0
            End Try

            Dim p_HasError As Boolean = False
            ' The header and the lines are written together. T_ENT_NO receives the new number only
            ' if p_HasError stays False, so a failed insert leaves the object in new-challan state
            ' for a retry.
            SaveFinal_ROLL(V_DataTable, V_DataTable_Dtl, P_Dgv, V_Entno, P_BtnClick, p_HasError)
            If p_HasError = False Then
                objAddress.T_ENT_NO = V_Entno
                Return 1
            End If

            Return 0

        End Function

        ''' <summary>
        ''' The parameters are declared Object and used late-bound. The steps run in a fixed order:
        ''' update the header, optionally delete the old lines, insert the new lines, then commit.
        ''' Any failure rolls back, sets p_HasError to True and shows the message. The connection is
        ''' closed in Finally.
        ''' </summary>
        Public Sub SaveFinal_ROLL(P_Dt_Main_Table As Object, P_Dt_Detail_Table As Object, P_Dgv As Object, P_EntNo As Object, P_BtnClick As Object, ByRef p_HasError As Object)

            Dim V_sSQLSTR As String = All_sSQL_Strg
            Dim V_ConnectionObject As New System.Data.SqlClient.SqlConnection(V_sSQLSTR)
            Dim LocalDataAdapter As New System.Data.SqlClient.SqlDataAdapter()
            Dim LocalCommandBuilder As New System.Data.SqlClient.SqlCommandBuilder()
            Dim objTrans As SqlClient.SqlTransaction = Nothing
            Dim LocalCommand As SqlClient.SqlCommand = V_ConnectionObject.CreateCommand()
            ' The connection is opened inside the Try. A failure to open or begin the transaction
            ' sets p_HasError like any other failure.
            Try
                V_ConnectionObject.Open()
                objTrans = V_ConnectionObject.BeginTransaction
                LocalCommand.Transaction = objTrans
                LocalCommand.CommandType = System.Data.CommandType.Text



                ' The select * gives SqlCommandBuilder the table's shape, from which it derives
                ' INSERT and UPDATE commands. An UPDATE can only be built if the select returns
                ' the table's key. The adapter is built on the command that already carries the
                ' transaction.
                LocalCommand.CommandText = "select * from " & TABLE_NAME & ""
                LocalDataAdapter = New System.Data.SqlClient.SqlDataAdapter(LocalCommand)
                LocalCommandBuilder = New System.Data.SqlClient.SqlCommandBuilder(LocalDataAdapter)
                LocalDataAdapter.Update(P_Dt_Main_Table)

                ' A value of 2 means edit. The old lines for this ent_no are deleted before the
                ' new set is inserted, so lines are replaced as a whole rather than matched row by
                ' row.
                If P_BtnClick = 2 Then
                    ' ccc_co_query is concatenated as a complete SQL condition ahead of the ent_no
                    ' test, so it must be a valid boolean expression on its own.
                    LocalCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                    LocalCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
                    LocalCommand.ExecuteNonQuery()
                    ' Clearing the parameters keeps @ent_no from staying on the command when it
                    ' becomes the select for the line adapter.
                    LocalCommand.Parameters.Clear()
                End If

                LocalCommand.CommandText = "select * from " & TABLE_NAME_DTL & ""
                LocalDataAdapter = New System.Data.SqlClient.SqlDataAdapter(LocalCommand)
                LocalCommandBuilder = New System.Data.SqlClient.SqlCommandBuilder(LocalDataAdapter)
                ' Every row in the line table is in Added state, so this call issues only INSERTs.
                LocalDataAdapter.Update(P_Dt_Detail_Table)

                ' The commit comes only after both tables are written. If the lines fail, the
                ' header change is rolled back with them.
                objTrans.Commit()

            Catch ex As Exception
                ' objTrans is still Nothing if Open or BeginTransaction failed, and then there is
                ' nothing to roll back.
                If objTrans IsNot Nothing Then
                    objTrans.Rollback()
                End If
                p_HasError = True
                MsgBox(ex.Message)
            Finally
                If V_ConnectionObject IsNot Nothing Then
                    V_ConnectionObject.Close()
                    V_ConnectionObject = Nothing
                End If
            End Try
        End Sub

        Public Function DataDelete_ROLL(P_EntNo As Object) As Integer

            Dim V_sSQLSTR As String = All_sSQL_Strg
            Dim V_ConnectionObject As New System.Data.SqlClient.SqlConnection(V_sSQLSTR)
            Dim LocalDataAdapter As New System.Data.SqlClient.SqlDataAdapter()
            Dim LocalCommandBuilder As New System.Data.SqlClient.SqlCommandBuilder()
            Dim objTrans As SqlClient.SqlTransaction
            Dim LocalCommand As SqlClient.SqlCommand = V_ConnectionObject.CreateCommand()
            V_ConnectionObject.Open()
            objTrans = V_ConnectionObject.BeginTransaction
            Try
                LocalCommand.Transaction = objTrans
                ' The parameter is added once, before either statement, and is reused when
                ' CommandText changes.
                LocalCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
                LocalCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                LocalCommand.ExecuteNonQuery()

                ' The header is removed under the same ccc_co_query condition as the lines, after
                ' them, in the same transaction.
                LocalCommand.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
                LocalCommand.ExecuteNonQuery()

                objTrans.Commit()

                Return 1

            Catch ex As Exception
                ' Any failed delete undoes both statements, so a header is never left without its
                ' lines by this method.
                objTrans.Rollback()
                Return 0
            Finally
                ' Finally also runs after Return 1, so the connection is closed on success as well
                ' as on failure.
                If V_ConnectionObject IsNot Nothing Then
                    V_ConnectionObject.Close()
                    V_ConnectionObject = Nothing
                End If
            End Try

        End Function

    End Class

End Namespace
