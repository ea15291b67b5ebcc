' Holds one book record as public fields, set to zero or empty text by the constructor; unlike
' most classes here, it has no T_CO_PATH.
Namespace Objects

Public Class Obj_Mst_Book_Mn
    Public T_BOOK_CODE As Integer
    Public T_BOOK_NAME As String
    Public T_SET1 As String
    Public T_SET2 As String
    Public T_VIEW_LOG As Integer
    Public T_COMP_MST As String
    Sub New()
        T_BOOK_CODE = 0
        T_BOOK_NAME = String.Empty
        T_SET1 = String.Empty
        T_SET2 = String.Empty
        T_VIEW_LOG = 0
        T_COMP_MST = String.Empty
    End Sub
End Class
End Namespace
