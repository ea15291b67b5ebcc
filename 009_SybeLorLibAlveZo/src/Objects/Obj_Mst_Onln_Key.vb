' Holds one entry as public fields, each set by the constructor to empty text or zero. The code
' and name pairs, T_ST_CODE with T_ST_NAME and T_TRNS_CODE with T_TRNS_NAME, are stored
' independently, so a caller that changes a code must also update its name.
Namespace Objects
Public Class Obj_Mst_Onln_Key

    Public T_CO_PATH As String
    Public T_MST_CODE As Integer
    Public T_MST_NAME As String
    Public T_BOOK_TYPE As String
    Public T_FUNCTION_KEY As String
    Public T_ADD_1 As String
    Public T_ADD_2 As String
    Public T_ST_NAME As String
    Public T_ST_CODE As Integer
    Public T_TRNS_NAME As String
    Public T_TRNS_CODE As Integer
    Public T_VIEW_LOG As Integer
    Sub New()
        T_CO_PATH = String.Empty
        T_MST_CODE = 0
        T_MST_NAME = String.Empty
        T_BOOK_TYPE = String.Empty
        T_FUNCTION_KEY = String.Empty
        T_ADD_1 = String.Empty
        T_ADD_2 = String.Empty
        T_ST_NAME = String.Empty
        T_ST_CODE = 0
        T_TRNS_NAME = String.Empty
        T_TRNS_CODE = 0
        T_VIEW_LOG = 0

    End Sub
End Class
End Namespace
