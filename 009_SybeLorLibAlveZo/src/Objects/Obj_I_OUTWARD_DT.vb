Namespace Objects
''' <summary>
''' A plain holder with no behaviour. Each field starts at String.Empty or zero, never Nothing.
''' T_SEND_TPQTY is text while the other quantities are Decimal.
''' </summary>
Public Class Obj_I_OUTWARD_DT
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_ITEMSR_NO As Integer = 0
    Public T_NO_SR As Integer = 0
    Public T_SEND_GQTY As Decimal = 0
    Public T_SEND_FQTY As Decimal = 0
    Public T_SEND_TPQTY As String = String.Empty
    Public T_SHORT_QTY As Decimal = 0
    Public T_SHORT_PER As Decimal = 0
    Public T_LOT_NO As Integer = 0
End Class
End Namespace
