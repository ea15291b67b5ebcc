' Holds one row of public fields with no logic; here T_SRAL_NO is a String, while Obj_T_Purchase
' stores it as Int32.
Namespace Objects
Public Class Obj_T_Pu_Dt

    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_TR_CODE As Int32 = 0
    Public T_SR_NO As Int32 = 0
    Public T_NO_SR As Int32 = 0
    Public T_SRAL_NO As String = String.Empty
    Public T_QTY As Decimal = 0
    Public T_REMARK_1 As String = String.Empty
    Public T_FR_AMT As Decimal = 0
    Public T_FR_DATE As String = String.Empty

End Class
End Namespace
