'********** Its Used to Add,Del,Edit Data
Imports SybeLor.LibAlveZo.DataAccess
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils
Namespace BusinessLogic
    Public Class BLogic_Mst_Account_Item

#Region "VARIABLE DECLARATION"

        ''' <summary>
        ''' Keys captured by SaveData_ROLL and read by SaveFinal_ROLL to choose which rows to
        ''' delete. SaveFinal_ROLL uses whatever the latest SaveData_ROLL stored, or 0 if none has
        ''' run on this instance.
        ''' </summary>
        Private Tmp_Ac_Code As Integer
        Private Tmp_St_Code As Integer
        Private Tmp_It_Code As Integer

        Private Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_IT_RATE_MAST"

#End Region

#Region "CONSTRUCTOR"

        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

#End Region

#Region "METHODS"


        ''' <summary>
        ''' Replaces the rate rows for one account, ST code and main item with the grid's rows.
        ''' Returns 1 on success and 0 when building rows or saving fails, with each failure shown
        ''' in a message box.
        ''' </summary>
        Public Function SaveData_ROLL(ByVal objAddress As Obj_Mst_It_Rate_Mast, ByVal P_Dgv As Js_DataGridView.Js1_DataGridView) As Integer
            Tmp_Ac_Code = objAddress.T_AC_CODE
            Tmp_St_Code = objAddress.T_ST_CODE
            Tmp_It_Code = objAddress.T_MN_ITEM_CODE

            Dim Obj_Mst_It_Rate_Mast_Child As New Obj_Mst_It_Rate_Mast
            Dim Dt_Detail_Table As DataTable = Nothing
            Dim Dr_Detail_Row As DataRow
            Dim Obj_Dao_Rec_Detail As DataAccess = Nothing
            Obj_Dao_Rec_Detail = New DataAccess
            Try 'Save Detail Table Data
                ' Rows.Count - 2 leaves out the grid's last row, e.g. 4 grid rows give indices 0
                ' to 2 and SR_NO 1 to 3.
                For VsDetLoopCnt As Integer = 0 To P_Dgv.Rows.Count - 2
                    ' The schema is fetched only on the first pass. With no data rows the table
                    ' stays Nothing, and the save then only deletes.
                    If VsDetLoopCnt = 0 Then Dt_Detail_Table = Obj_Dao_Rec_Detail.GetSchema(BLogic_Mst_Account_Item.TABLE_NAME)
                    Dr_Detail_Row = Dt_Detail_Table.NewRow
                    Dr_Detail_Row("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                    Dr_Detail_Row("AC_CODE") = objAddress.T_AC_CODE
                    Dr_Detail_Row("ST_CODE") = objAddress.T_ST_CODE
                    Dr_Detail_Row("SR_NO") = VsDetLoopCnt + 1
                    ' Val turns empty or non-numeric cells into 0 instead of failing.
                    Dr_Detail_Row("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", VsDetLoopCnt).Value)
                    Dr_Detail_Row("RATE") = Val(P_Dgv.Item("col_rate", VsDetLoopCnt).Value)
                    Dr_Detail_Row("IT_UNIT") = 0
                    Dr_Detail_Row("MN_ITEM_CODE") = objAddress.T_MN_ITEM_CODE
                    Dr_Detail_Row("IT_PCS") = Val(P_Dgv.Item("col_pcs", VsDetLoopCnt).Value)
                    Dr_Detail_Row("IT_QTY") = Val(P_Dgv.Item("col_qty", VsDetLoopCnt).Value)
                    Dt_Detail_Table.Rows.Add(Dr_Detail_Row)
                Next
            Catch ex As Exception
                ' A failure while building rows returns before any database change.
                MsgBox(ex.Message)
                Return 0
            End Try


            Dim HasError As Boolean = False
            SaveFinal_ROLL(Dt_Detail_Table, P_Dgv, HasError)
            If HasError = False Then
                Return 1
            Else : Return 0
            End If
        End Function

        ''' <summary>
        ''' Runs the delete and the insert of the new rows in one transaction, so the old rows
        ''' survive if any insert fails. On failure it rolls back and sets p_HasError to True.
        ''' Errors from opening the connection or starting the transaction occur before the Try and
        ''' reach the caller instead.
        ''' </summary>
        Public Sub SaveFinal_ROLL(ByVal P_Dt_Detail_Table, ByVal P_Dgv, ByRef p_HasError)
            Dim mycon As String = EltaNex.EltaNex.All_sSQL_Strg
            Dim cn As New System.Data.SqlClient.SqlConnection(mycon)
            Dim da As New System.Data.SqlClient.SqlDataAdapter
            Dim cb As New System.Data.SqlClient.SqlCommandBuilder

            Dim tn1 As System.Data.SqlClient.SqlTransaction
            'Start Local Transaction
            Dim cmd2 As System.Data.SqlClient.SqlCommand = cn.CreateCommand
            cn.Open()
            tn1 = cn.BeginTransaction
            Try
                cmd2.Transaction = tn1
                'Delete Record From Master Table
                cmd2.CommandText = "delete from " & TABLE_NAME & " where " & EltaNex.EltaNex.ccc_co_query & " and ac_code=" & Tmp_Ac_Code & " and st_code=" & Tmp_St_Code & " and mn_item_code=" & Tmp_It_Code & ""

                cmd2.ExecuteNonQuery()

                cmd2.CommandText = "select * from " & TABLE_NAME & ""

                ' Rows made with NewRow and Rows.Add are in the Added state, so Update issues one
                ' INSERT per row, built by the command builder from this select.
                da = New System.Data.SqlClient.SqlDataAdapter(cmd2)
                cb = New System.Data.SqlClient.SqlCommandBuilder(da)
                If P_Dt_Detail_Table IsNot Nothing Then da.Update(P_Dt_Detail_Table)
                tn1.Commit()

            Catch ex As Exception
                tn1.Rollback()
                p_HasError = True
                MsgBox(ex.Message)
            Finally
                If cn IsNot Nothing Then
                    cn.Close()
                    cn = Nothing
                End If
            End Try
        End Sub

#End Region

    End Class
End Namespace
