'********** Its Used to Add,Del,Edit Data
Imports SybeLor.LibAlveZo.DataAccess
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils
Namespace BusinessLogic
    Public Class BLogic_Mst_Rate_DateWise

#Region "VARIABLE DECLARATION"

        ''' <summary>
        ''' Entry number captured by SaveData_ROLL and used by SaveFinal_ROLL to delete that entry's
        ''' existing rows. It stays 0 until SaveData_ROLL runs on this instance.
        ''' </summary>
        Private Tmp_EntNo As Integer

        Private Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_RATE_DATEWISE"

#End Region

#Region "CONSTRUCTOR"

        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

#End Region

#Region "METHODS"


        ''' <summary>
        ''' Replaces all rate rows of one entry number with the grid's rows, each stamped with the
        ''' entry's date and a 1-based SR_NO. Returns 1 when saved and 0 when building or saving
        ''' fails.
        ''' </summary>
        Public Function SaveData_ROLL(ByVal objAddress As Obj_Mst_Rate_Datewise, ByVal P_Dgv As Js_DataGridView.Js1_DataGridView) As Integer
            Tmp_EntNo = objAddress.T_ENT_NO

            Dim Obj_Mst_Rate_Datewise As New Obj_Mst_Rate_Datewise
            Dim Dt_Detail_Table As DataTable = Nothing
            Dim Dr_Detail_Row As DataRow
            Dim Obj_Dao_Rec_Detail As DataAccess = Nothing
            Obj_Dao_Rec_Detail = New DataAccess
            Try 'Save Detail Table Data
                ' Unlike the account-item save, the schema is fetched before the loop. An empty
                ' grid still yields a table, so the save deletes the entry's rows and inserts
                ' none.
                Dt_Detail_Table = Obj_Dao_Rec_Detail.GetSchema(BLogic_Mst_Rate_DateWise.TABLE_NAME)
                ' The grid's last row is left out, so 3 grid rows save rows 1 and 2.
                For VsDetLoopCnt As Integer = 0 To P_Dgv.Rows.Count - 2
                    Dr_Detail_Row = Dt_Detail_Table.NewRow

                    Dr_Detail_Row("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                    Dr_Detail_Row("DATE") = objAddress.T_DATE
                    Dr_Detail_Row("ENT_NO") = objAddress.T_ENT_NO
                    Dr_Detail_Row("SR_NO") = VsDetLoopCnt + 1
                    Dr_Detail_Row("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", VsDetLoopCnt).Value)
                    ' Val gives 0 for blank or non-numeric cells.
                    Dr_Detail_Row("IT_RATE") = Val(P_Dgv.Item("col_rate", VsDetLoopCnt).Value)
                    Dt_Detail_Table.Rows.Add(Dr_Detail_Row)
                Next
            Catch ex As Exception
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
        ''' Deletes the entry's rows and inserts the new ones in one transaction. On any error both
        ''' are rolled back and p_HasError is set to True. Opening the connection and beginning the
        ''' transaction sit outside the Try, so their errors reach the caller.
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
                cmd2.CommandText = "delete from " & TABLE_NAME & " where " & EltaNex.EltaNex.ccc_co_query & " and Ent_no=" & Tmp_EntNo & ""

                cmd2.ExecuteNonQuery()

                cmd2.CommandText = "select * from " & TABLE_NAME & ""

                da = New System.Data.SqlClient.SqlDataAdapter(cmd2)
                cb = New System.Data.SqlClient.SqlCommandBuilder(da)
                ' The new rows are all in the Added state, so the command builder's INSERT is used
                ' for each one.
                da.Update(P_Dt_Detail_Table)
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
