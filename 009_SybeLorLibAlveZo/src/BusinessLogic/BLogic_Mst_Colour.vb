'********** Its Used to Add,Del,Edit Data
Imports SybeLor.LibAlveZo.DataAccess
Imports SybeLor.LibAlveZo.Objects
Namespace BusinessLogic
    Public Class BLogic_Mst_Colour

#Region "VARIABLE DECLARATION"

        Private Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_COLOUR"

#End Region

#Region "CONSTRUCTOR"

        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

#End Region

#Region "METHODS"

        ''' <summary>
        ''' Reads the first row matching P_Query in P_Table into an Obj_Mst_Colour, converting the
        ''' code with Val. Returns Nothing when no row matches, so callers must check for Nothing.
        ''' </summary>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Colour
            Dim TblGetData As DataTable = New DataTable
            TblGetData = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim ObjBjCategory As New Obj_Mst_Colour
            If TblGetData.Rows.Count > 0 Then
                ObjBjCategory.T_COLOUR_CODE = Val(TblGetData.Rows(0)("Colour_code").ToString)
                ObjBjCategory.T_COLOUR_NAME = TblGetData.Rows(0)("Colour_name").ToString
            Else
                ObjBjCategory = Nothing
            End If
            Return ObjBjCategory
        End Function


        ''' <summary>
        ''' Saves objAddress as a colour row for the current company. A nonzero code updates that
        ''' existing row, and zero inserts a new row with a generated code. Returns 1 on success, -1
        ''' when the code to update is not found, and 0 after rolling back and showing the error.
        ''' </summary>
        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Colour) As Integer
            Dim dtbMst As DataTable
            Dim drwMst As DataRow
            Dim objDataAccess As DataAccess = Nothing
            Try
                objDataAccess = New DataAccess
                '**** Update Master Table
                If objAddress.T_COLOUR_CODE <> 0 Then
                    dtbMst = objDataAccess.GetRecordsByKeyValue(BLogic_Mst_Colour.TABLE_NAME, "Colour_code", objAddress.T_COLOUR_CODE.ToString) 'Re-get
                    ' An update for a code that no longer exists stops here without writing
                    ' anything.
                    If dtbMst Is Nothing OrElse dtbMst.Rows.Count = 0 Then Return -1
                    drwMst = dtbMst.Rows(0)
                Else
                    dtbMst = objDataAccess.GetSchema(BLogic_Mst_Colour.TABLE_NAME) 'Create new Transaction Schema
                    drwMst = dtbMst.NewRow
                End If
                ' Company path and code are rewritten on every save, and both notes are blanked,
                ' even on update.
                drwMst("co_path") = EltaNex.EltaNex.ccc_co_path
                drwMst("co_code") = EltaNex.EltaNex.ccc_co_code
                ' For an update this writes back the same key. For an insert it is replaced below.
                drwMst("Colour_code") = objAddress.T_COLOUR_CODE
                drwMst("Colour_name") = objAddress.T_COLOUR_NAME
                drwMst("Note1") = ""
                drwMst("Note2") = ""

                ' A new code is the current maximum plus one, e.g. a maximum of 7 gives 8. A name
                ' starting with "XYZ" followed by a number takes that number as the code, e.g.
                ' XYZ30 gives 30. A name shorter than three characters throws inside the Try and
                ' keeps the plus-one rule. objAddress is left holding the stored code.
                If objAddress.T_COLOUR_CODE = 0 Then
                    objAddress.T_COLOUR_CODE = objDataAccess.GetMaxID(BLogic_Mst_Colour.TABLE_NAME, "Colour_code")
                    Dim Vr_Length As Integer = 0
                    Try
                        If objAddress.T_COLOUR_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                            Vr_Length = Val(objAddress.T_COLOUR_NAME.ToString.Substring(3, objAddress.T_COLOUR_NAME.Length - 3).ToString)
                        End If
                    Catch ex As Exception
                        Vr_Length = 0
                    End Try
                    If Vr_Length = 0 Then
                        drwMst("Colour_code") = objAddress.T_COLOUR_CODE + 1
                    Else
                        drwMst("Colour_code") = Vr_Length
                    End If
                    objAddress.T_COLOUR_CODE = drwMst("Colour_code")
                    ' Only the new row is added. An updated row is already in the fetched table
                    ' and is written as a change.
                    dtbMst.Rows.Add(drwMst)
                End If
                ' DataTableUpdate receives the table holding the one changed or added row, along
                ' with the select text for this table.
                objDataAccess.DataTableUpdate("Select * from " & BLogic_Mst_Colour.TABLE_NAME, dtbMst)

                Return 1

            Catch ex As Exception
                ' Any error from the fetch, the code generation or the write ends here with a
                ' message and a result of 0.
                objDataAccess.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                dtbMst = Nothing
                drwMst = Nothing
                objDataAccess = Nothing
            End Try
        End Function

#End Region
    End Class
End Namespace
