' Holds a code, a name, a view value and T_CO_PATH as public fields; the constructor sets each to
' empty text or zero.
Namespace Objects

Public Class Obj_Mst_Mn_Group
    Public T_CO_PATH As String
    Public T_MAIN_CODE As Integer
    Public T_MAIN_NAME As String
    Public T_VIEW_LOG As Integer
    Sub New()

        T_CO_PATH = String.Empty
        T_MAIN_CODE = 0
        T_MAIN_NAME = String.Empty
        T_VIEW_LOG = 0
    End Sub
End Class
End Namespace
