' Holds one unit entry as public fields, set by the constructor; T_QUC and T_MST_TYPE are text,
' while T_UNIT_CODE and T_VIEW_LOG are Integer.
Namespace Objects

Public Class Obj_Mst_Unit

    Public T_CO_PATH As String
    Public T_UNIT_CODE As Integer
    Public T_UNIT_NAME As String
    Public T_QUC As String
    Public T_VIEW_LOG As Integer

    Public T_MST_TYPE As String
    Sub New()

        T_CO_PATH = String.Empty
        T_UNIT_CODE = 0
        T_UNIT_NAME = String.Empty
        T_QUC = String.Empty
        T_VIEW_LOG = 0
        T_MST_TYPE = String.Empty
    End Sub
End Class
End Namespace
