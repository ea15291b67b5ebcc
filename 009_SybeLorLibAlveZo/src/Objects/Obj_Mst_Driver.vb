' Holds one driver entry as public fields; T_DRIVER_LICENCENO is text, and the constructor starts
' every field as empty text or zero.
Namespace Objects

Public Class Obj_Mst_Driver
    Public T_CO_PATH As String
    Public T_MST_CODE As Integer
    Public T_DRIVER_NM As String
    Public T_DRIVER_LICENCENO As String
    Sub New()
        T_CO_PATH = String.Empty
        T_MST_CODE = 0
        T_DRIVER_NM = String.Empty
        T_DRIVER_LICENCENO = String.Empty
    End Sub
End Class
End Namespace
