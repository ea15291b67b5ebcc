' Holds a code, a name, a view value and T_CO_PATH as public fields, each set to empty text or
' zero by the constructor.
Namespace Objects

Public Class Obj_Mst_It_Ds
    Public T_CO_PATH As String
    Public T_MST_CODE As Integer
    Public T_MST_NAME As String
    Public T_VIEW_LOG As Integer
    Sub New()
        T_CO_PATH = String.Empty
        T_MST_CODE = 0
        T_MST_NAME = String.Empty
        T_VIEW_LOG = 0
    End Sub
End Class
End Namespace
