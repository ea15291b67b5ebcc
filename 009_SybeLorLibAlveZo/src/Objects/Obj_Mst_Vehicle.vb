' Holds one vehicle entry as public fields, each set to empty text or zero by the constructor.
' Apart from the Integer T_MST_CODE, every member is text, including T_VEHICLE_NO and T_ENGINE_NO,
' so their values keep any letters, spaces or leading zeros as written.
Namespace Objects

Public Class Obj_Mst_Vehicle
    Public T_CO_PATH As String
    Public T_MST_CODE As Integer
    Public T_VEHICLE_NO As String
    Public T_VEHICLE_TYPE As String
    Public T_ENGINE_NO As String
    Public T_CHESIS_NO As String
    Public T_INSURANCE As String
    Public T_POLICY As String
    Public T_OWNER_NM As String
    Sub New()
        T_CO_PATH = String.Empty
        T_MST_CODE = 0
        T_VEHICLE_NO = String.Empty
        T_VEHICLE_TYPE = String.Empty
        T_ENGINE_NO = String.Empty
        T_CHESIS_NO = String.Empty
        T_INSURANCE = String.Empty
        T_POLICY = String.Empty
        T_OWNER_NM = String.Empty
    End Sub
End Class
End Namespace
