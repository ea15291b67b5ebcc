' Reads and saves single item-group rows of MST_ITG_MAST, keyed by grit_code. GetDataObj copies
' the first row of a query into an Obj_Mst_Itg_Mast, or returns Nothing when there are no rows.
' SaveDataObj loads the existing row for a nonzero code or builds one from the schema for code 0.
' It picks a new code from an "XYZ" name prefix or from the maximum plus one, then saves through
' DataTableUpdate. It returns 1, 0 on an error, or -1 for an unknown code.
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
Public Class BLogic_Mst_Itg_Mast
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_ITG_MAST"

    Public Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Uses only the first row of the result. Numeric text goes through Val, so a blank value
    ''' becomes 0.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Itg_Mast
        Dim Tmp_Dt_Df As New DataTable
        Tmp_Dt_Df = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim OBJ As New Obj_Mst_Itg_Mast

        If Tmp_Dt_Df.Rows.Count > 0 Then
            OBJ.T_GRIT_CODE = Val(Tmp_Dt_Df.Rows(0)("grit_code").ToString)
            OBJ.T_GRIT_NAME = Tmp_Dt_Df.Rows(0)("grit_name").ToString

        Else
            OBJ = Nothing
        End If
        Return OBJ
    End Function

    Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Itg_Mast) As Integer
        Dim tmpDataTable As DataTable
        Dim dtrAddress As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Try

            Obj_DataAccess = New DataAccess
            ' A nonzero grit code edits that existing row. Zero creates a new one.
            If objAddress.T_GRIT_CODE <> 0 Then
                tmpDataTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "grit_code", objAddress.T_GRIT_CODE.ToString)
                If tmpDataTable Is Nothing OrElse tmpDataTable.Rows.Count = 0 Then
                    ' Unknown code: returns -1 and writes nothing.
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
            dtrAddress("grit_code") = objAddress.T_GRIT_CODE
            dtrAddress("grit_name") = objAddress.T_GRIT_NAME

            dtrAddress("view_log") = objAddress.T_VIEW_LOG

            If objAddress.T_GRIT_CODE = 0 Then
                ' Holds the current maximum grit code until the final value is chosen below.
                objAddress.T_GRIT_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "GRIT_CODE")

                Dim intTmp As Integer = 0
                Try
                    ' A name like "XYZ40" makes the code 40. Otherwise the code is max + 1, so max
                    ' 7 gives 8. A name shorter than 3 characters throws in Substring and is
                    ' caught as 0.
                    If objAddress.T_GRIT_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                        intTmp = Val(objAddress.T_GRIT_NAME.ToString.Substring(3, objAddress.T_GRIT_NAME.Length - 3).ToString)
                    End If
                Catch ex As Exception
                    intTmp = 0
                End Try

                If intTmp = 0 Then
                    ' The object is updated before the row, so the caller sees the same code that
                    ' is saved.
                    objAddress.T_GRIT_CODE = objAddress.T_GRIT_CODE + 1
                Else
                    objAddress.T_GRIT_CODE = intTmp
                End If
                dtrAddress("GRIT_CODE") = objAddress.T_GRIT_CODE

                ' New rows are added. Edited rows already belong to the table and save as updates.
                tmpDataTable.Rows.Add(dtrAddress)
            Else

            End If

            Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, tmpDataTable)
            SaveDataObj = 1
        Catch ex As Exception
            ' Rolls back the DataAccess transaction and reports 0 after showing the error.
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
