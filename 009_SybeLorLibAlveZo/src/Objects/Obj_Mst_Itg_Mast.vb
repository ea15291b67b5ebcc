' Holds T_GRIT_CODE, T_GRIT_NAME, a view value and T_CO_PATH as public fields, each set by the
' constructor.
Namespace Objects

Public Class Obj_Mst_Itg_Mast
    Public T_CO_PATH As String
    Public T_GRIT_CODE As Integer
    Public T_GRIT_NAME As String
    Public T_VIEW_LOG As Integer
    Sub New()
        T_CO_PATH = String.Empty
        T_GRIT_CODE = 0
        T_GRIT_NAME = String.Empty
        T_VIEW_LOG = 0
    End Sub
End Class
End Namespace
