Namespace Objects
''' <summary>
''' A plain field holder with no behaviour. Every field starts at String.Empty or zero, so unset
''' values read as empty or 0, never Nothing.
''' </summary>
Public Class Obj_T_Ag_Item
    Public T_CO_PATH As String = String.Empty
    Public T_TR_TYPE As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_SR_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_NCBILL_NO As String = String.Empty

    ''' <summary>
    ''' The date is stored as a string, not a Date.
    ''' </summary>
    Public T_BILL_DATE As String = String.Empty
    Public T_ITEM_CODE As Integer = 0
    Public T_IT_DISC1 As String = String.Empty
    Public T_IT_DISC2 As String = String.Empty
    Public T_IT_FLD As Integer = 0
    Public T_IT_CUT As Decimal = 0
    Public T_IT_PCS As Integer = 0
    Public T_IT_QTY As Decimal = 0
    Public T_IT_QTY1 As Decimal = 0
    Public T_IT_KGS As Decimal = 0
    Public T_IT_RATE As Decimal = 0
    Public T_IT_AMOUNT As Decimal = 0
    Public T_CP As String = String.Empty
    Public T_UNIT_CODE As Integer = 0


    ''' <summary>
    ''' Two extra integer numbers kept apart from T_ENT_NO and T_SR_NO. Both default to 0 when not
    ''' set.
    ''' </summary>
    Public T_XX_ENT_NO As Integer = 0
    Public T_XX_SR_NO As Integer = 0

    Public T_IT_NET_AMOUNT As Decimal = 0
    Public T_STOCK_CP As String = String.Empty
End Class
End Namespace
