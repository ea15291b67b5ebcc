Namespace Objects
''' <summary>
''' A plain field holder. Every field starts at String.Empty or zero, so reading an unset field
''' never yields Nothing.
''' </summary>
Public Class Obj_I_Sl_Ch_It
    Public T_CO_PATH As String = String.Empty
    Public T_TR_TYPE As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_SR_NO As Integer = 0
    Public T_AUTO_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_NCCHLN_NO As String = String.Empty
    ''' <summary>
    ''' The date is kept as text, so any parsing or formatting happens wherever the value is used.
    ''' </summary>
    Public T_BILL_DATE As String = String.Empty
    Public T_ITEM_CODE As Integer = 0
    Public T_IT_DISC1 As String = String.Empty
    Public T_IT_DISC2 As String = String.Empty
    Public T_IT_DISC3 As String = String.Empty
    Public T_IT_DISC4 As String = String.Empty
    Public T_IT_DISC5 As String = String.Empty
    Public T_IT_FLD As Integer = 0
    Public T_IT_CUT As Decimal = 0
    Public T_IT_PCS As Integer = 0
    Public T_IT_QTY As Decimal = 0
    Public T_IT_QTY1 As Decimal = 0
    Public T_IT_KGS As Decimal = 0
    Public T_IT_RATE As Decimal = 0
    ''' <summary>
    ''' T_IT_MRP is a string, while rate and amount are Decimal, so it needs converting before any
    ''' arithmetic.
    ''' </summary>
    Public T_IT_MRP As String = String.Empty
    Public T_IT_AMOUNT As Decimal = 0
    Public T_CP As String = String.Empty
    Public T_SGC As String = String.Empty
    Public T_UNIT_CODE As Integer = 0


    ''' <summary>
    ''' Discount percentages and amounts come as numbered Decimal pairs, separate from the text
    ''' fields T_IT_DISC1 to T_IT_DISC6.
    ''' </summary>
    Public T_DISC_PER1 As Decimal = 0

    Public T_DISC_AMT1 As Decimal = 0

    Public T_DISC_PER2 As Decimal = 0

    Public T_DISC_AMT2 As Decimal = 0

    Public T_DISC_PER3 As Decimal = 0

    Public T_DISC_AMT3 As Decimal = 0

    Public T_VAT_PER1 As Decimal = 0
    Public T_VAT_AMT1 As Decimal = 0

    Public T_IT_DISC6 As String = String.Empty
    Public T_XX_ENTNO As Integer = 0
    Public T_STOCK_CP As String = String.Empty
    Public T_XX_ENT_SRNO As Integer = 0
End Class
End Namespace
