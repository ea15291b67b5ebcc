' Loads and saves item master records, moving them between the MST_IT_MAST table and
' Objects.Obj_Mst_It_Mast through DataAccess. GetDataObj runs a query chosen by the caller and
' copies the first returned row into a new object, sending numeric columns through Val and text
' columns through ToString, or returns Nothing when no row comes back. SaveDataObj treats a zero
' T_ITEM_CODE as a new item and any other value as an update of the row with that code. It fills
' the row from the object and writes it back with one DataTableUpdate call. The saved company path
' and code come from ccc_co_path and ccc_co_code rather than from the object.
Imports EltaNex.EltaNex

Namespace BusinessLogic
    Public Class BLogic_Mst_It_Mast
        ''' <summary>
        ''' Created by the constructor and used only by GetDataObj; SaveDataObj declares a local
        ''' variable with the same name, which hides this field inside that method.
        ''' </summary>
        Private Obj_DataAccess As DataAccess
        ''' <summary>
        ''' SaveDataObj uses this name for the schema, the key lookup, the highest code and the
        ''' select text, while GetDataObj ignores it and reads whatever table its caller names.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME As String = "MST_IT_MAST"

        Public Sub New()
            Obj_DataAccess = New DataAccess()
        End Sub

        ''' <summary>
        ''' P_Table and P_Query have no declared type and are passed unchanged to GetRecordsByQuery.
        ''' Only the first row is read, so extra rows are ignored. The result must contain every
        ''' column named below, including grit_name and unit_name, because reading a column the
        ''' table lacks throws.
        ''' </summary>
        Public Function GetDataObj(P_Table, P_Query) As Objects.Obj_Mst_It_Mast
            ' The empty table made here is replaced at once by the query result.
            Dim dt As New DataTable
            dt = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim m_Obj_Mst_It_Mast As New Objects.Obj_Mst_It_Mast

            ' An empty result yields Nothing rather than an object holding defaults, so callers
            ' must test the result before using it.
            If dt.Rows.Count > 0 Then
                ' A database NULL becomes empty text through ToString, so text fields never come
                ' back as Nothing.
                m_Obj_Mst_It_Mast.T_CO_PATH = dt.Rows(0).Item("co_path").ToString
                ' Val reads the leading number in the text, stops at the first character it cannot
                ' use and gives 0 when there is no number. For example, "12.5kg" becomes 12.5, and
                ' a NULL column, which arrives as empty text, becomes 0. The Double result is then
                ' converted to the field's type.
                m_Obj_Mst_It_Mast.T_GRIT_CODE = Val(dt.Rows(0).Item("grit_code").ToString)
                m_Obj_Mst_It_Mast.T_CHR_CODE = dt.Rows(0).Item("chr_code").ToString
                m_Obj_Mst_It_Mast.T_ITEM_CODE = Val(dt.Rows(0).Item("item_code").ToString)
                m_Obj_Mst_It_Mast.T_ITEM_NAME = dt.Rows(0).Item("item_name").ToString
                m_Obj_Mst_It_Mast.T_UNIT_CODE = Val(dt.Rows(0).Item("unit_code").ToString)
                m_Obj_Mst_It_Mast.T_CUT = Val(dt.Rows(0).Item("cut").ToString)
                m_Obj_Mst_It_Mast.T_FOLD = Val(dt.Rows(0).Item("fold").ToString)
                m_Obj_Mst_It_Mast.T_MIN_LEVEL = Val(dt.Rows(0).Item("min_level").ToString)
                m_Obj_Mst_It_Mast.T_MAX_LEVEL = Val(dt.Rows(0).Item("max_level").ToString)
                m_Obj_Mst_It_Mast.T_OP_PCS = Val(dt.Rows(0).Item("op_pcs").ToString)
                m_Obj_Mst_It_Mast.T_OP_QTY = Val(dt.Rows(0).Item("op_qty").ToString)
                m_Obj_Mst_It_Mast.T_OP_RATE = Val(dt.Rows(0).Item("op_rate").ToString)
                m_Obj_Mst_It_Mast.T_OP_VAL = Val(dt.Rows(0).Item("op_val").ToString)
                m_Obj_Mst_It_Mast.T_CL_PCS = Val(dt.Rows(0).Item("cl_pcs").ToString)
                m_Obj_Mst_It_Mast.T_CL_QTY = Val(dt.Rows(0).Item("cl_qty").ToString)
                m_Obj_Mst_It_Mast.T_CL_VAL = Val(dt.Rows(0).Item("cl_val").ToString)
                m_Obj_Mst_It_Mast.T_SL_RATE = Val(dt.Rows(0).Item("sl_rate").ToString)
                m_Obj_Mst_It_Mast.T_MRP = Val(dt.Rows(0).Item("MRP").ToString)
                m_Obj_Mst_It_Mast.T_PU_RATE = Val(dt.Rows(0).Item("pu_rate").ToString)
                m_Obj_Mst_It_Mast.T_G_OP_PCS = Val(dt.Rows(0).Item("g_op_pcs").ToString)
                m_Obj_Mst_It_Mast.T_G_OP_QTY = Val(dt.Rows(0).Item("g_op_qty").ToString)
                m_Obj_Mst_It_Mast.T_G_OP_RATE = Val(dt.Rows(0).Item("g_op_rate").ToString)
                m_Obj_Mst_It_Mast.T_G_OP_VAL = Val(dt.Rows(0).Item("g_op_val").ToString)
                m_Obj_Mst_It_Mast.T_G_CL_PCS = Val(dt.Rows(0).Item("g_cl_pcs").ToString)
                m_Obj_Mst_It_Mast.T_G_CL_QTY = Val(dt.Rows(0).Item("g_cl_qty").ToString)
                m_Obj_Mst_It_Mast.T_G_CL_VAL = Val(dt.Rows(0).Item("g_cl_val").ToString)
                m_Obj_Mst_It_Mast.T_M_OP_PCS = Val(dt.Rows(0).Item("m_op_pcs").ToString)
                m_Obj_Mst_It_Mast.T_M_OP_QTY = Val(dt.Rows(0).Item("m_op_qty").ToString)
                m_Obj_Mst_It_Mast.T_M_OP_RATE = Val(dt.Rows(0).Item("m_op_rate").ToString)
                m_Obj_Mst_It_Mast.T_M_OP_VAL = Val(dt.Rows(0).Item("m_op_val").ToString)
                m_Obj_Mst_It_Mast.T_M_CL_PCS = Val(dt.Rows(0).Item("m_cl_pcs").ToString)
                m_Obj_Mst_It_Mast.T_M_CL_QTY = Val(dt.Rows(0).Item("m_cl_qty").ToString)
                m_Obj_Mst_It_Mast.T_M_CL_VAL = Val(dt.Rows(0).Item("m_cl_val").ToString)
                ' negative and hsn_code are copied as text, so they are neither converted nor set
                ' to 0.
                m_Obj_Mst_It_Mast.T_NEGATIVE = dt.Rows(0).Item("negative").ToString
                m_Obj_Mst_It_Mast.T_HSN_CODE = dt.Rows(0).Item("hsn_code").ToString
                m_Obj_Mst_It_Mast.T_TAX_RATE = Val(dt.Rows(0).Item("tax_rate").ToString)
                m_Obj_Mst_It_Mast.T_TAX_RATE1 = Val(dt.Rows(0).Item("tax_rate1").ToString)
                m_Obj_Mst_It_Mast.T_OP_KGS = Val(dt.Rows(0).Item("op_kgs").ToString)
                m_Obj_Mst_It_Mast.T_J_OP_PCS = Val(dt.Rows(0).Item("j_op_pcs").ToString)
                m_Obj_Mst_It_Mast.T_J_OP_QTY = Val(dt.Rows(0).Item("j_op_qty").ToString)
                m_Obj_Mst_It_Mast.T_J_OP_RATE = Val(dt.Rows(0).Item("j_op_rate").ToString)
                m_Obj_Mst_It_Mast.T_J_OP_VAL = Val(dt.Rows(0).Item("j_op_val").ToString)
                m_Obj_Mst_It_Mast.T_J_CL_PCS = Val(dt.Rows(0).Item("j_cl_pcs").ToString)
                m_Obj_Mst_It_Mast.T_J_CL_QTY = Val(dt.Rows(0).Item("j_cl_qty").ToString)
                m_Obj_Mst_It_Mast.T_J_CL_VAL = Val(dt.Rows(0).Item("j_cl_val").ToString)
                m_Obj_Mst_It_Mast.T_RATE_PER1 = Val(dt.Rows(0).Item("rate_per1").ToString)
                m_Obj_Mst_It_Mast.T_RATE_PER2 = Val(dt.Rows(0).Item("rate_per2").ToString)
                m_Obj_Mst_It_Mast.T_RATE_PER3 = Val(dt.Rows(0).Item("rate_per3").ToString)
                m_Obj_Mst_It_Mast.T_IT_REMARK_1 = dt.Rows(0).Item("it_remark_1").ToString
                m_Obj_Mst_It_Mast.T_IT_REMARK_2 = dt.Rows(0).Item("it_remark_2").ToString
                m_Obj_Mst_It_Mast.T_IT_REMARK_3 = dt.Rows(0).Item("it_remark_3").ToString
                m_Obj_Mst_It_Mast.T_IT_VALUE_1 = Val(dt.Rows(0).Item("it_value_1").ToString)
                m_Obj_Mst_It_Mast.T_IT_VALUE_2 = Val(dt.Rows(0).Item("it_value_2").ToString)
                m_Obj_Mst_It_Mast.T_IT_VALUE_3 = Val(dt.Rows(0).Item("it_value_3").ToString)
                m_Obj_Mst_It_Mast.T_IT_TOT_VALUE = Val(dt.Rows(0).Item("it_tot_value").ToString)
                m_Obj_Mst_It_Mast.T_G_OP_KGS = Val(dt.Rows(0).Item("g_op_kgs").ToString)
                m_Obj_Mst_It_Mast.T_M_OP_KGS = Val(dt.Rows(0).Item("m_op_kgs").ToString)
                m_Obj_Mst_It_Mast.T_IT_CD = Val(dt.Rows(0).Item("it_cd").ToString)

                ' GST_PER and GST_2ND_PER are read as text, unlike tax_rate and tax_rate1 above,
                ' which go through Val.
                m_Obj_Mst_It_Mast.T_GST_PER = dt.Rows(0).Item("GST_PER").ToString
                m_Obj_Mst_It_Mast.T_EWAY_PROD_NAME = dt.Rows(0).Item("EWAY_PROD_NAME").ToString
                m_Obj_Mst_It_Mast.T_EWAY_PROD_DESC = dt.Rows(0).Item("EWAY_PROD_DESC").ToString
                m_Obj_Mst_It_Mast.T_SHOW_ALLFORM = dt.Rows(0).Item("SHOW_ALLFORM").ToString
                m_Obj_Mst_It_Mast.T_RATE_PROFIT = Val(dt.Rows(0).Item("RATE_PROFIT").ToString)
                m_Obj_Mst_It_Mast.T_IT_BUNDLE = Val(dt.Rows(0).Item("IT_BUNDLE").ToString)

                m_Obj_Mst_It_Mast.T_JOB_RATE = Val(dt.Rows(0).Item("job_rate").ToString)
                m_Obj_Mst_It_Mast.T_GST_2ND_PER = dt.Rows(0).Item("GST_2ND_PER").ToString
                ' SaveDataObj writes neither grit_name nor unit_name back.
                m_Obj_Mst_It_Mast.T_GRIT_NAME = dt.Rows(0).Item("grit_name").ToString
                m_Obj_Mst_It_Mast.T_UNIT_NAME = dt.Rows(0).Item("unit_name").ToString

            Else
                ' Replaces the empty object made above, so the caller receives Nothing.
                m_Obj_Mst_It_Mast = Nothing
            End If
            Return m_Obj_Mst_It_Mast
        End Function
        ''' <summary>
        ''' Returns 1 once DataTableUpdate finishes. It returns -1 when an update finds no row for
        ''' T_ITEM_CODE, and 0 after any exception, which triggers a rollback and a message box. For
        ''' a new item it also changes objAddress.T_ITEM_CODE to the code actually saved, so the
        ''' caller can read the new key from the object it passed in.
        ''' </summary>
        Public Function SaveDataObj(objAddress As Objects.Obj_Mst_It_Mast) As Integer

            Dim dt As DataTable = Nothing
            Dim dr As DataRow = Nothing
            Dim Obj_DataAccess As DataAccess = Nothing
            Dim itemValue As Integer
            Try
                Obj_DataAccess = New DataAccess
                ' Zero marks a new item. Its row comes from an empty schema table and is added to
                ' that table only at the end. Any other value loads the existing row, which is
                ' then edited in place.
                If objAddress.T_ITEM_CODE = 0 Then
                    dt = Obj_DataAccess.GetSchema(TABLE_NAME)
                    dr = dt.NewRow()
                Else
                    ' The key is passed as text. A Nothing table or no matching row ends the save
                    ' with -1 before anything is written.
                    dt = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ITEM_CODE", objAddress.T_ITEM_CODE.ToString)
                    If dt Is Nothing Then Return -1
                    If dt.Rows.Count = 0 Then Return -1
                    dr = dt.Rows(0)
                End If

                ' The company path and code come from ccc_co_path and ccc_co_code, so the object's
                ' own T_CO_PATH is not saved.
                dr("CO_PATH") = ccc_co_path
                dr("co_code") = ccc_co_code
                dr("GRIT_CODE") = objAddress.T_GRIT_CODE
                dr("CHR_CODE") = objAddress.T_CHR_CODE
                ' For a new item this writes 0 for now; the final code is put into the row near
                ' the end of the method.
                dr("ITEM_CODE") = objAddress.T_ITEM_CODE
                dr("ITEM_NAME") = objAddress.T_ITEM_NAME
                dr("UNIT_CODE") = objAddress.T_UNIT_CODE
                dr("CUT") = objAddress.T_CUT
                dr("FOLD") = objAddress.T_FOLD
                dr("MIN_LEVEL") = objAddress.T_MIN_LEVEL
                dr("MAX_LEVEL") = objAddress.T_MAX_LEVEL
                dr("OP_PCS") = objAddress.T_OP_PCS
                dr("OP_QTY") = objAddress.T_OP_QTY
                dr("OP_KGS") = objAddress.T_OP_KGS
                dr("OP_RATE") = objAddress.T_OP_RATE
                dr("OP_VAL") = objAddress.T_OP_VAL
                dr("SL_RATE") = objAddress.T_SL_RATE
                dr("JOB_RATE") = objAddress.T_JOB_RATE
                dr("MRP") = objAddress.T_MRP
                dr("PU_RATE") = objAddress.T_PU_RATE
                ' The closing figures and the G_, M_ and J_ opening and closing figures are
                ' written only for a new item. On update these columns keep their stored values,
                ' while the plain opening figures above are overwritten on every save.
                If objAddress.T_ITEM_CODE = 0 Then
                    dr("CL_PCS") = objAddress.T_CL_PCS
                    dr("CL_QTY") = objAddress.T_CL_QTY
                    dr("CL_VAL") = objAddress.T_CL_VAL
                    dr("G_OP_PCS") = objAddress.T_G_OP_PCS
                    dr("G_OP_QTY") = objAddress.T_G_OP_QTY
                    dr("G_OP_RATE") = objAddress.T_G_OP_RATE
                    dr("G_OP_VAL") = objAddress.T_G_OP_VAL
                    dr("G_CL_PCS") = objAddress.T_G_CL_PCS
                    dr("G_CL_QTY") = objAddress.T_G_CL_QTY
                    dr("G_CL_VAL") = objAddress.T_G_CL_VAL
                    dr("M_OP_PCS") = objAddress.T_M_OP_PCS
                    dr("M_OP_QTY") = objAddress.T_M_OP_QTY
                    dr("M_OP_RATE") = objAddress.T_M_OP_RATE
                    dr("M_OP_VAL") = objAddress.T_M_OP_VAL
                    dr("M_CL_PCS") = objAddress.T_M_CL_PCS
                    dr("M_CL_QTY") = objAddress.T_M_CL_QTY
                    dr("M_CL_VAL") = objAddress.T_M_CL_VAL
                    dr("J_OP_PCS") = objAddress.T_J_OP_PCS
                    dr("J_OP_QTY") = objAddress.T_J_OP_QTY
                    dr("J_OP_RATE") = objAddress.T_J_OP_RATE
                    dr("J_OP_VAL") = objAddress.T_J_OP_VAL
                    dr("J_CL_PCS") = objAddress.T_J_CL_PCS
                    dr("J_CL_QTY") = objAddress.T_J_CL_QTY
                    dr("J_CL_VAL") = objAddress.T_J_CL_VAL
                    dr("G_OP_KGS") = objAddress.T_G_OP_KGS
                    dr("M_OP_KGS") = objAddress.T_M_OP_KGS
                End If
                dr("NEGATIVE") = objAddress.T_NEGATIVE
                dr("HSN_CODE") = objAddress.T_HSN_CODE
                dr("TAX_RATE") = objAddress.T_TAX_RATE
                dr("TAX_RATE1") = objAddress.T_TAX_RATE1
                dr("RATE_PER1") = objAddress.T_RATE_PER1
                dr("RATE_PER2") = objAddress.T_RATE_PER2
                dr("RATE_PER3") = objAddress.T_RATE_PER3
                dr("IT_REMARK_1") = objAddress.T_IT_REMARK_1
                dr("IT_REMARK_2") = objAddress.T_IT_REMARK_2
                dr("IT_REMARK_3") = objAddress.T_IT_REMARK_3
                dr("IT_VALUE_1") = objAddress.T_IT_VALUE_1
                dr("IT_VALUE_2") = objAddress.T_IT_VALUE_2
                dr("IT_VALUE_3") = objAddress.T_IT_VALUE_3
                dr("IT_TOT_VALUE") = objAddress.T_IT_TOT_VALUE
                ' VIEW_LOG is saved from the object, but GetDataObj never reads it back.
                dr("VIEW_LOG") = objAddress.T_VIEW_LOG
                dr("IT_CD") = objAddress.T_IT_CD
                dr("GST_PER") = objAddress.T_GST_PER
                dr("EWAY_PROD_NAME") = objAddress.T_EWAY_PROD_NAME
                dr("EWAY_PROD_DESC") = objAddress.T_EWAY_PROD_DESC
                dr("RATE_PROFIT") = objAddress.T_RATE_PROFIT
                dr("SHOW_ALLFORM") = objAddress.T_SHOW_ALLFORM
                dr("IT_BUNDLE") = objAddress.T_IT_BUNDLE
                dr("GST_2ND_PER") = objAddress.T_GST_2ND_PER
                If objAddress.T_ITEM_CODE = 0 Then
                    ' T_ITEM_CODE first holds the GetMaxID result and is then set to the code
                    ' actually saved. If GetMaxID returns 57, the row and T_ITEM_CODE get 58.
                    objAddress.T_ITEM_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "ITEM_CODE")
                    ' A name that starts with "XYZ" supplies the code itself: "XYZ105" gives 105,
                    ' which replaces the maximum plus one. A name shorter than three characters
                    ' makes Substring throw, which is caught and leaves 0. "XYZ" alone or "XYZabc"
                    ' also gives 0 through Val, so the code falls back to the maximum plus one.
                    itemValue = 0
                    Try
                        If objAddress.T_ITEM_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                            itemValue = Val(objAddress.T_ITEM_NAME.ToString.Substring(3, objAddress.T_ITEM_NAME.Length - 3).ToString)
                        End If
                    Catch ex As Exception
                        itemValue = 0
                    End Try
                    If itemValue = 0 Then
                        objAddress.T_ITEM_CODE = objAddress.T_ITEM_CODE + 1
                    Else
                        objAddress.T_ITEM_CODE = itemValue
                    End If
                    ' The row is attached to the table only after its key is final, so the table
                    ' holds it as an added row.
                    dr("ITEM_CODE") = objAddress.T_ITEM_CODE
                    dt.Rows.Add(dr)
                End If
                ' The same call writes the table whether it holds an added row or an edited one.
                Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, dt)
                Return 1
            Catch ex As Exception
                ' Any exception, including one raised before anything was written, leads to a
                ' rollback call, a message box with the error text and a return of 0.
                Obj_DataAccess.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                ' Runs on every exit, including the early -1 returns, and only clears local
                ' references.
                dt = Nothing
                dr = Nothing
                Obj_DataAccess = Nothing
            End Try
        End Function
    End Class
End Namespace
