' Maps records of MST_BOOK_MN to and from Obj_Mst_Book_Mn objects. GetDataObj reads one record
' through the without-copath access layer. SaveDataObj either edits the stored row that matches a
' nonzero book code or builds and numbers a new row, then writes the table back through the shared
' DataAccess instance.
Namespace BusinessLogic
Public Class BLogic_Mst_Book_Mn
    Private Obj_DataAccess As DataAccess
    Private Obj_DataAccess_Without_Copath As DataAccess_Without_Copath
    Private Shared ReadOnly TABLE_NAME As String = "MST_BOOK_MN"

    Public Sub New()

        Obj_DataAccess = New DataAccess
        Obj_DataAccess_Without_Copath = New DataAccess_Without_Copath

    End Sub
#Region "Function Database Operation"
    ''' <summary>
    ''' Only the first matching row is read, and with no match the result is Nothing, so callers
    ''' need a null check. Val turns a blank or non-numeric book_code into 0.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Column As Object, ByVal P_Query As Object) As Objects.Obj_Mst_Book_Mn
        Dim data As New DataTable
        data = Obj_DataAccess_Without_Copath.GetRecordsByColumn_Without_CoPath(P_Table, "*", P_Column, P_Query)
        Dim objAddress As New Objects.Obj_Mst_Book_Mn
        If data.Rows.Count > 0 Then
            objAddress.T_BOOK_CODE = Val(data.Rows(0)("book_code").ToString)
            objAddress.T_BOOK_NAME = data.Rows(0)("book_name").ToString
            ' A null view_log leaves the object's default value in place instead of raising a cast
            ' error.
            If Not IsDBNull(data.Rows(0)("view_log")) Then objAddress.T_VIEW_LOG = data.Rows(0)("view_log")
        Else
            objAddress = Nothing
        End If
        Return objAddress
    End Function
    Public Function SaveDataObj(ByVal objAddress As Objects.Obj_Mst_Book_Mn) As Integer
        Dim data As DataTable
        Dim nRow As DataRow
        Dim objDataAccess As DataAccess_Without_Copath = Nothing
        Try
            objDataAccess = New DataAccess_Without_Copath
            ' A nonzero code means an update, so the row must already exist; if it does not, -1 is
            ' returned before anything is written.
            If objAddress.T_BOOK_CODE <> 0 Then
                data = objDataAccess.GetRecordsByKeyValue_Without_CoPath(TABLE_NAME, "book_code", objAddress.T_BOOK_CODE.ToString)
                If data Is Nothing OrElse data.Rows.Count = 0 Then Return -1
                nRow = data.Rows(0)
            Else
                data = Obj_DataAccess.GetSchema(TABLE_NAME)
                nRow = data.NewRow
            End If
            nRow("book_code") = objAddress.T_BOOK_CODE
            nRow("book_name") = objAddress.T_BOOK_NAME
            nRow("view_log") = objAddress.T_VIEW_LOG
            If objAddress.T_BOOK_CODE = 0 Then
                ' The new row and the object get the highest nonzero BOOK_CODE plus one. For
                ' example, a highest code of 7 gives 8.
                objAddress.T_BOOK_CODE = objDataAccess.GetMaxID_ByQuery_Without_CoPath(TABLE_NAME, "BOOK_CODE", "BOOK_CODE<>0") + 1
                nRow("book_code") = objAddress.T_BOOK_CODE
                ' Only new rows are added here. An existing row was edited in place inside data,
                ' so its changes go out with the same update call.
                data.Rows.Add(nRow)
            End If
            Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, data)
            Return 1
        Catch ex As Exception
            ' Any failure rolls back, shows the message and returns 0, so callers get 1 for
            ' success, 0 for an error and -1 for a missing record.
            objDataAccess.RollbackTransaction()
            MsgBox(ex.Message)
            Return 0
        Finally
            data = Nothing
            nRow = Nothing
            objDataAccess = Nothing
        End Try
    End Function
#End Region


End Class
End Namespace
