'********** Its Used to Add,Del,Edit Data
Imports SybeLor.LibAlveZo.DataAccess
Imports SybeLor.LibAlveZo.Objects
Namespace BusinessLogic
    Public Class BLogic_Mst_Size

#Region "VARIABLE DECLARATION"

        Private Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_SIZE"

#End Region

#Region "CONSTRUCTOR"

        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

#End Region

#Region "METHODS"

        ''' <summary>
        ''' Loads the first row returned for P_Query from P_Table into an Obj_Mst_Size, with Val
        ''' turning a non-numeric code into 0. No matching row gives Nothing rather than an empty
        ''' object.
        ''' </summary>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Size
            Dim TblGetData As DataTable = New DataTable
            TblGetData = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim ObjBjCategory As New Obj_Mst_Size
            If TblGetData.Rows.Count > 0 Then
                ObjBjCategory.T_SIZE_CODE = Val(TblGetData.Rows(0)("Size_code").ToString)
                ObjBjCategory.T_SIZE_NAME = TblGetData.Rows(0)("Size_name").ToString
            Else
                ObjBjCategory = Nothing
            End If
            Return ObjBjCategory
        End Function


        ''' <summary>
        ''' Writes objAddress as a size row for the current company. A nonzero T_SIZE_CODE updates
        ''' the stored row with that code, and zero inserts a new row under a generated code. The
        ''' result is 1 when saved, -1 when the code is not found, and 0 on any error after a
        ''' rollback and message.
        ''' </summary>
        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Size) As Integer
            Dim dtbMst As DataTable
            Dim drwMst As DataRow
            Dim objDataAccess As DataAccess = Nothing
            Try
                objDataAccess = New DataAccess
                '**** Update Master Table
                If objAddress.T_SIZE_CODE <> 0 Then
                    dtbMst = objDataAccess.GetRecordsByKeyValue(BLogic_Mst_Size.TABLE_NAME, "Size_code", objAddress.T_SIZE_CODE.ToString) 'Re-get
                    ' When no row exists for the given code, nothing is written and -1 is
                    ' returned.
                    If dtbMst Is Nothing OrElse dtbMst.Rows.Count = 0 Then Return -1
                    drwMst = dtbMst.Rows(0)
                Else
                    dtbMst = objDataAccess.GetSchema(BLogic_Mst_Size.TABLE_NAME) 'Create new Transaction Schema
                    drwMst = dtbMst.NewRow
                End If
                ' Company fields and the two notes are set on both paths, so an update clears any
                ' stored notes.
                drwMst("co_path") = EltaNex.EltaNex.ccc_co_path
                drwMst("co_code") = EltaNex.EltaNex.ccc_co_code
                ' On update this keeps the existing key. A new row gets its code assigned below.
                drwMst("Size_code") = objAddress.T_SIZE_CODE
                drwMst("Size_name") = objAddress.T_SIZE_NAME
                drwMst("Note1") = ""
                drwMst("Note2") = ""

                ' The new code is the current maximum plus one, e.g. a maximum of 14 gives 15. A
                ' name of "XYZ" followed by a number uses that number instead, e.g. XYZ20 gives
                ' 20. Names shorter than three characters fall into the Catch and keep the
                ' plus-one rule. objAddress keeps the saved code.
                If objAddress.T_SIZE_CODE = 0 Then
                    objAddress.T_SIZE_CODE = objDataAccess.GetMaxID(BLogic_Mst_Size.TABLE_NAME, "Size_code")
                    Dim Vr_Length As Integer = 0
                    Try
                        If objAddress.T_SIZE_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                            Vr_Length = Val(objAddress.T_SIZE_NAME.ToString.Substring(3, objAddress.T_SIZE_NAME.Length - 3).ToString)
                        End If
                    Catch ex As Exception
                        Vr_Length = 0
                    End Try
                    If Vr_Length = 0 Then
                        drwMst("Size_code") = objAddress.T_SIZE_CODE + 1
                    Else
                        drwMst("Size_code") = Vr_Length
                    End If
                    objAddress.T_SIZE_CODE = drwMst("Size_code")
                    ' Only a new row needs adding, since an edited row is already in the fetched
                    ' table.
                    dtbMst.Rows.Add(drwMst)
                End If
                objDataAccess.DataTableUpdate("Select * from " & BLogic_Mst_Size.TABLE_NAME, dtbMst)

                Return 1

            Catch ex As Exception
                ' The exception message is shown and 0 returned, and the Finally block clears the
                ' references either way.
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
