' Holds two plain records made of public mutable fields with no methods: a line-item row
' (Obj_T_Pu_Item) and a challan header row (Obj_Sales_Challan). Neither class refers to the other.
' A header and its items can be matched only through values they share, such as T_CO_PATH,
' T_ENT_NO, T_TR_CODE, T_NCBILL_NO and T_BILL_DATE, so callers must set those consistently.
' Nothing here validates, computes or stores values, so the rules about them live in the code that
' reads and writes these objects.
Namespace Objects
''' <summary>
''' Every text field in this class starts at String.Empty rather than Nothing, and every number
''' starts at zero, so a new row can be read or concatenated without null checks.
''' </summary>
Public Class Obj_T_Pu_Item
    Public T_CO_PATH As String = String.Empty
    Public T_TR_TYPE As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_SR_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_NCBILL_NO As String = String.Empty
    ''' <summary>
    ''' The date is kept as a string, so its format is whatever the caller stores; no parsing or
    ''' range check happens here.
    ''' </summary>
    Public T_BILL_DATE As String = String.Empty
    Public T_ITEM_CODE As Integer = 0
    Public T_IT_DISC1 As String = String.Empty
    Public T_IT_DISC2 As String = String.Empty
    Public T_IT_DISC3 As String = String.Empty
    Public T_IT_DISC4 As String = String.Empty
    Public T_IT_DISC5 As String = String.Empty
    ''' <summary>
    ''' T_IT_FLD is Decimal here, while the sales item classes declare it as Integer. Copying a
    ''' value across converts it with VB rounding, so 2.5 becomes 2.
    ''' </summary>
    Public T_IT_FLD As Decimal = 0.0
    Public T_IT_CUT As Decimal = 0.0
    Public T_IT_PCS As Integer = 0
    Public T_IT_QTY As Decimal = 0.0
    Public T_IT_QTY1 As Decimal = 0.0
    Public T_IT_KGS As Decimal = 0.0
    Public T_IT_RATE As Decimal = 0.0
    Public T_IT_MRP As Decimal = 0.0
    Public T_IT_AMOUNT As Decimal = 0.0
    Public T_CP As String = String.Empty
    Public T_SGC As String = String.Empty
    Public T_UNIT_CODE As Integer = 0
    ''' <summary>
    ''' Each discount and VAT percentage sits beside a separate amount field, and the class does not
    ''' derive one from the other. Setting T_DISC_PER1 to 10 leaves T_DISC_AMT1 at 0 until the
    ''' caller fills it.
    ''' </summary>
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
    Public T_IT_NET_AMOUNT As Decimal = 0.0
End Class
''' <summary>
''' Header totals such as T_TO_PCS, T_TO_QTY, T_SUB_TOT and T_NET_TOT are stored, not summed from
''' item rows, so they stay at zero until set.
''' </summary>
Public Class Obj_Sales_Challan
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_SRAL_NO As Integer = 0
    Public T_NCBILL_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_NCCHLN_NO As String = String.Empty
    Public T_CHLN_DATE As String = String.Empty
    Public T_ORD_NO As String = String.Empty
    Public T_ORD_DATE As String = String.Empty
    Public T_LOT_NO As String = String.Empty
    Public T_DL_CODE As Integer = 0
    Public T_AC_CODE As Integer = 0
    Public T_BR_CODE As Integer = 0
    Public T_TRNS_CODE As Integer = 0
    Public T_ST_CODE As Integer = 0
    Public T_TY_CODE As Integer = 0
    Public T_HASTE As String = String.Empty
    Public T_TO_PCS As Integer = 0
    Public T_TO_QTY As Decimal = 0.0
    Public T_TO_QTY1 As Decimal = 0.0
    Public T_TO_KGS As Decimal = 0.0
    Public T_SUB_TOT As Decimal = 0.0
    Public T_NET_TOT As Decimal = 0.0
    Public T_ROUND_OFF As Decimal = 0.0
    Public T_LR_NO As String = String.Empty
    Public T_LR_DATE As String = String.Empty
    Public T_WEIGHT As Decimal = 0.0
    Public T_FREIGHT As Decimal = 0.0
    Public T_DUE_DAYS As Integer = 0
    Public T_DUE_DATE As String = String.Empty
    Public T_STATUS As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    Public T_REMARK_3 As String = String.Empty
    Public T_PER_1 As Decimal = 0.0
    Public T_AMT_1 As Decimal = 0.0
    Public T_PER_2 As Decimal = 0.0
    Public T_AMT_2 As Decimal = 0.0
    Public T_PER_3 As Decimal = 0.0
    Public T_AMT_3 As Decimal = 0.0
    Public T_PER_4 As Decimal = 0.0
    Public T_AMT_4 As Decimal = 0.0
    Public T_PER_5 As Decimal = 0.0
    Public T_AMT_5 As Decimal = 0.0
    Public T_PER_6 As Decimal = 0.0
    Public T_AMT_6 As Decimal = 0.0
    Public T_AL_HEAD1 As String = String.Empty
    Public T_AL_HEAD2 As String = String.Empty
    Public T_SGC As String = String.Empty
    Public T_SEND_ENTNO As Integer = 0
    Public T_T_ADD As Decimal = 0.0
    Public T_T_LESS As Decimal = 0.0
    Public T_PM_1 As String = String.Empty
    Public T_PM_2 As String = String.Empty
    Public T_PM_3 As String = String.Empty
    Public T_PM_4 As String = String.Empty
    Public T_PM_5 As String = String.Empty
    Public T_PM_6 As String = String.Empty
    Public T_BOOK_NAME As String = String.Empty
    Public T_AC_NAME As String = String.Empty
    Public T_DL_NAME As String = String.Empty
    Public T_BR_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_TRNS_NAME As String = String.Empty
    Public T_TYPE_NAME As String = String.Empty
End Class
End Namespace
