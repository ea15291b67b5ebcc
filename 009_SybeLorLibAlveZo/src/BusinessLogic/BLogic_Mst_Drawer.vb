' Reads and saves single rows of MST_DRAW_BANK through DataAccess. GetDataObj maps the first row
' of a query into an Obj_Mst_Drawer, or returns Nothing when there are no rows. SaveDataObj treats
' a nonzero MST_CODE as an edit of the existing row and a zero code as a new row. It gives a new
' row its code and writes back through DataTableUpdate. It returns 1 on success, 0 on an error and
' -1 when the code to edit is not found.
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
Public Class BLogic_Mst_Drawer
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_DRAW_BANK"

    Public Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Only the first row of the result is used. The caller supplies both the table and the query
    ''' text.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Drawer
        Dim Tmp_Dt_Df As New DataTable
        Tmp_Dt_Df = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim OBJ As New Obj_Mst_Drawer

        If Tmp_Dt_Df.Rows.Count > 0 Then
            OBJ.T_MST_CODE = Val(Tmp_Dt_Df.Rows(0)("mst_code").ToString)
            OBJ.T_MST_NAME = Tmp_Dt_Df.Rows(0)("mst_name").ToString
        Else
            OBJ = Nothing
        End If
        Return OBJ
    End Function

    Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Drawer) As Integer
        Dim tmpDataTable As DataTable
        Dim dtrAddress As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Try

            Obj_DataAccess = New DataAccess
            ' A nonzero code loads that row for editing. Zero starts a blank row from the table
            ' schema.
            If objAddress.T_MST_CODE <> 0 Then
                tmpDataTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "MST_CODE", objAddress.T_MST_CODE.ToString)
                If tmpDataTable Is Nothing OrElse tmpDataTable.Rows.Count = 0 Then
                    ' Returns -1 without writing anything. The Finally block still clears the
                    ' locals.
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
            dtrAddress("mst_code") = objAddress.T_MST_CODE
            dtrAddress("mst_name") = objAddress.T_MST_NAME
            dtrAddress("view_log") = objAddress.T_VIEW_LOG

            If objAddress.T_MST_CODE = 0 Then

                ' T_MST_CODE holds the current maximum here for a moment. It is replaced with the
                ' final code below.
                objAddress.T_MST_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "MST_CODE")

                Dim intTmp As Integer = 0
                Try
                    ' A name starting with "XYZ" uses the number after it as the code, so "XYZ25"
                    ' gives 25. Otherwise the code is max + 1, so max 12 gives 13. Names under 3
                    ' characters throw in Substring and fall back to 0. "XYZ" alone gives Val("")
                    ' = 0.
                    If objAddress.T_MST_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                        intTmp = Val(objAddress.T_MST_NAME.ToString.Substring(3, objAddress.T_MST_NAME.Length - 3).ToString)
                    End If
                Catch ex As Exception
                    intTmp = 0
                End Try

                If intTmp = 0 Then
                    dtrAddress("MST_CODE") = objAddress.T_MST_CODE + 1
                Else
                    dtrAddress("MST_CODE") = intTmp
                End If
                ' Sends the final code back to the caller through the object.
                objAddress.T_MST_CODE = dtrAddress("MST_CODE")

                ' Only new rows are added. An edited row already belongs to the loaded table, so
                ' its changes go out as an update.
                tmpDataTable.Rows.Add(dtrAddress)
            Else

            End If

            Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, tmpDataTable)
            SaveDataObj = 1
        Catch ex As Exception
            ' Rolls back whatever transaction DataAccess holds, then reports 0.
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
