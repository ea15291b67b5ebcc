' Holds T_MST_CODE, T_MST_NAME, T_VIEW_LOG and the text fields T_REG_GST and T_TAX_GST, all set to
' empty text or zero by the constructor.
Namespace Objects

Public Class Obj_Mst_Type

    Public T_CO_PATH As String
    Public T_MST_CODE As Integer
    Public T_MST_NAME As String
    Public T_VIEW_LOG As Integer
    Public T_REG_GST As String
    Public T_TAX_GST As String
    Sub New()
        T_CO_PATH = String.Empty
        T_MST_CODE = 0
        T_MST_NAME = String.Empty
        T_VIEW_LOG = 0
        T_REG_GST = String.Empty
        T_TAX_GST = String.Empty
    End Sub
End Class
End Namespace
