Namespace Objects
Public Class Obj_T_Sl_Ch_It
    Public T_CO_PATH As String = String.Empty
    Public T_TR_TYPE As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_SR_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_NCBILL_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_ITEM_CODE As Integer = 0
    Public T_IT_DISC1 As String = String.Empty
    Public T_IT_DISC2 As String = String.Empty
    Public T_IT_DISC3 As String = String.Empty
    Public T_IT_DISC4 As String = String.Empty
    Public T_IT_DISC5 As String = String.Empty
    ''' <summary>
    ''' T_IT_FLD is Integer here but Decimal in Obj_T_Pu_Item, so moving a value from that class
    ''' rounds it; for example, 2.5 becomes 2.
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
    Public T_XX_ENT_NO As Integer = 0
    Public T_XX_SR_NO As Integer = 0
    Public T_IT_NET_AMOUNT As Decimal = 0.0
    ''' <summary>
    ''' T_IT_RT_PCS and T_IT_BL_PCS are not tied to T_IT_PCS. With T_IT_PCS = 10, nothing stops the
    ''' two counts from adding up to more than 10.
    ''' </summary>
    Public T_IT_RT_PCS As Integer = 0
    Public T_IT_BL_PCS As Integer = 0
    Public T_FOLD_PER As Decimal = 0.0
    Public T_FOLD_AMT As Decimal = 0.0
    Public T_STOCK_CP As String = String.Empty
    Public T_PU_CODE As Integer = 0
    Public T_PU_BILLNO As String = String.Empty
    Public T_PU_SRALNO As String = String.Empty
    Public T_LESSPER1 As Decimal = 0.0
    Public T_LESSAMT1 As Decimal = 0.0
End Class
End Namespace
