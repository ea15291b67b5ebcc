' Holds one detail row as seven public fields with no methods, each starting at String.Empty or
' zero.
Namespace Objects
''' <summary>
''' Define sales transaction
''' </summary>
Public Class Obj_T_Sl_Dt
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_SR_NO As Integer = 0
    Public T_NO_SR As Integer = 0
    Public T_QTY As Decimal = 0.0
    Public T_REMARK_1 As String = String.Empty
End Class
End Namespace
