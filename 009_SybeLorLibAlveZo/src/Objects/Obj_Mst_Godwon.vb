' Holds one entry as public fields, set to empty text or zero by the constructor. T_PUMP_STATUS is
' an Integer, so any status it holds is a number, starting at 0.
Namespace Objects
Public Class Obj_Mst_Godwon
    Public T_CO_PATH As String
    Public T_MST_CODE As Integer
    Public T_MST_NAME As String
    Public T_B_SORT_NM As String
    Public T_VIEW_LOG As Integer
    Public T_ADDRESS_1 As String
    Public T_ADDRESS_2 As String
    Public T_PUMP_STATUS As Integer
    Sub New()
        T_CO_PATH = String.Empty
        T_MST_CODE = 0
        T_MST_NAME = String.Empty
        T_B_SORT_NM = String.Empty
        T_VIEW_LOG = 0
        T_ADDRESS_1 = String.Empty
        T_ADDRESS_2 = String.Empty
        T_PUMP_STATUS = 0
    End Sub

End Class
End Namespace
