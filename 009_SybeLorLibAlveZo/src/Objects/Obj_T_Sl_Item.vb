' Holds one sales item row as public fields with no methods. Every field except T_XX_ENTNO and
' T_XX_ENT_SRNO has an explicit String.Empty or zero start, and those two Integers default to 0
' anyway. This class keys rows by T_NCCHLN_NO, where the purchase and challan item classes use
' T_NCBILL_NO, so code that maps between them must carry the value across that name change.
Namespace Objects
Public Class Obj_T_Sl_Item
    Public T_CO_PATH As String = String.Empty
    Public T_TR_TYPE As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_SR_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_NCCHLN_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_ITEM_CODE As Integer = 0
    Public T_IT_DISC1 As String = String.Empty
    Public T_IT_DISC2 As String = String.Empty
    Public T_IT_DISC3 As String = String.Empty
    Public T_IT_DISC4 As String = String.Empty
    Public T_IT_DISC5 As String = String.Empty
    ''' <summary>
    ''' T_IT_FLD is Integer, as in Obj_T_Sl_Ch_It, so this field cannot hold fractional fold values.
    ''' </summary>
    Public T_IT_FLD As Integer = 0
    Public T_IT_CUT As Decimal = 0.0
    Public T_IT_PCS As Integer = 0
    Public T_IT_QTY As Decimal = 0.0
    Public T_IT_QTY1 As Decimal = 0.0
    Public T_IT_KGS As Decimal = 0.0
    Public T_IT_RATE As Decimal = 0.0
    Public T_IT_MRP As Decimal = 0.0
    Public T_IT_AMOUNT As Decimal = 0.0
    Public T_CP As String = String.Empty
    Public T_SGS As String = String.Empty
    Public T_UNIT_CODE As Integer = 0
    Public T_DISC_PER1 As Decimal = 0.0
    Public T_DISC_AMT1 As Decimal = 0.0
    Public T_DISC_PER2 As Decimal = 0.0
    Public T_DISC_AMT2 As Decimal = 0.0
    Public T_DISC_PER3 As Decimal = 0.0
    Public T_DISC_AMT3 As Decimal = 0.0
    Public T_VAT_PER1 As Decimal = 0.0
    Public T_VAT_AMT1 As Decimal = 0.0
    Public T_IT_DISC6 As String = String.Empty
    Public T_VAT_PER2 As Decimal = 0.0
    Public T_VAT_AMT2 As Decimal = 0.0
    Public T_XX_ENTNO As Integer
    Public T_XX_ENT_SRNO As Integer
    Public T_STOCK_CP As String = String.Empty
End Class
End Namespace
