' Reads and saves single main-group rows of MST_MN_GRP, keyed by main_code. GetDataObj copies the
' first row of a query into an Obj_Mst_Mn_Group, or returns Nothing when there are no rows.
' SaveDataObj edits the row for a nonzero code or builds a new row for code 0. A new row is
' numbered from GetMaxID, and the row is saved with DataTableUpdate. Results are 1 for saved, 0
' for an error and -1 for a code that was not found.
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
Public Class BLogic_Mst_Mn_Group
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_MN_GRP"

    Public Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Only the first returned row is mapped. An empty result gives Nothing instead of a blank
    ''' object.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Mn_Group
        Dim Tmp_Dt_Df As New DataTable
        Tmp_Dt_Df = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim OBJ As New Obj_Mst_Mn_Group

        If Tmp_Dt_Df.Rows.Count > 0 Then
            OBJ.T_MAIN_CODE = Val(Tmp_Dt_Df.Rows(0)("main_code").ToString)
            OBJ.T_MAIN_NAME = Tmp_Dt_Df.Rows(0)("main_name").ToString
        Else
            OBJ = Nothing
        End If
        Return OBJ
    End Function

    Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Mn_Group) As Integer
        Dim tmpDataTable As DataTable
        Dim dtrAddress As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Try

            Obj_DataAccess = New DataAccess
            ' A nonzero code loads the existing row so that its fields can be overwritten.
            If objAddress.T_MAIN_CODE <> 0 Then
                tmpDataTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "main_code", objAddress.T_MAIN_CODE.ToString)
                If tmpDataTable Is Nothing OrElse tmpDataTable.Rows.Count = 0 Then
                    ' -1 means the code was not found. Nothing is saved.
                    SaveDataObj = -1
                    Exit Function
                End If
                dtrAddress = tmpDataTable.Rows(0)
            Else
                tmpDataTable = Obj_DataAccess.GetSchema(TABLE_NAME)
                dtrAddress = tmpDataTable.NewRow
            End If
            dtrAddress("co_path") = EltaNex.EltaNex.ccc_co_path
            dtrAddress("co_code") = EltaNex.EltaNex.ccc_co_code
            ' A new row gets 0 here. The real code is set in the block below.
            dtrAddress("main_code") = objAddress.T_MAIN_CODE
            dtrAddress("main_name") = objAddress.T_MAIN_NAME
            dtrAddress("view_log") = objAddress.T_VIEW_LOG


            If objAddress.T_MAIN_CODE = 0 Then
                ' New groups always get GetMaxID's value plus one, so 9 gives 10. There is no XYZ
                ' name prefix here. The object takes the new code too.
                objAddress.T_MAIN_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "MAIN_CODE") + 1
                dtrAddress("main_code") = objAddress.T_MAIN_CODE
                ' Only new rows are added. An edited row is already tracked by the loaded table.
                tmpDataTable.Rows.Add(dtrAddress)
            Else

            End If

            ' Writes the table's added or modified rows.
            Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, tmpDataTable)
            SaveDataObj = 1
        Catch ex As Exception
            ' On any error the DataAccess transaction is rolled back and 0 is returned.
            Obj_DataAccess.RollbackTransaction()
            MsgBox(ex.Message)
            SaveDataObj = 0
        Finally
            tmpDataTable = Nothing
            dtrAddress = Nothing
            Obj_DataAccess = Nothing
        End Try
    End Function

End Class
End Namespace
