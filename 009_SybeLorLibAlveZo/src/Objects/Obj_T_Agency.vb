' Holds one agency record as a flat set of public fields with no methods, so every value is read
' and written directly by whatever code loads, edits or saves it. Codes are Int32, amounts and
' rates are Decimal, and dates stay as String, so no date is parsed or checked here. Because it is
' a class, passing an instance shares the same object, and a change made through one variable
' shows through every other.
Namespace Objects
Public Class Obj_T_Agency

    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_TR_CODE As Int32 = 0
    Public T_SRAL_NO As Int32 = 0
    Public T_NCBILL_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_NCCHLN_NO As String = String.Empty
    Public T_CHLN_DATE As String = String.Empty
    Public T_ORD_NO As String = String.Empty
    Public T_ORD_DATE As String = String.Empty
    Public T_LOT_NO As String = String.Empty
    Public T_DL_CODE As Int32 = 0
    Public T_AC_CODE As Int32 = 0
    Public T_BR_CODE As Int32 = 0
    Public T_TRNS_CODE As Int32 = 0
    Public T_ST_CODE As Int32 = 0
    Public T_HASTE As String = String.Empty
    Public T_TO_PCS As Int32 = 0
    Public T_TO_QTY As Decimal = 0
    Public T_TO_QTY1 As Decimal = 0
    Public T_TO_KGS As Decimal = 0
    Public T_SUB_TOT As Decimal = 0
    Public T_NET_TOT As Decimal = 0
    Public T_ROUND_OFF As Decimal = 0
    Public T_LR_NO As String = String.Empty
    Public T_LR_DATE As String = String.Empty
    Public T_WEIGHT As Decimal = 0
    Public T_FREIGHT As Decimal = 0
    Public T_DUE_DAYS As Int32 = 0
    Public T_DUE_DATE As String = String.Empty
    Public T_STATUS As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    Public T_PER_1 As Decimal = 0
    Public T_AMT_1 As Decimal = 0
    ''' <summary>
    ''' From here to T_OPEN_CLOSE the fields have no initializer. The strings among them therefore
    ''' start as Nothing, not String.Empty, while the Decimal and Integer ones still start at zero,
    ''' so an empty-string test gives a different result here than for the fields above.
    ''' </summary>
    Public T_PER_2 As Decimal
    Public T_AMT_2 As Decimal
    Public T_AL_HEAD1 As String
    Public T_AL_HEAD2 As String
    Public T_SGC As String
    Public T_T_ADD As Decimal
    Public T_T_LESS As Decimal
    Public T_PM_1 As String
    Public T_PM_2 As String
    Public T_BOOK_NO As Integer
    Public T_OPEN_CLOSE As String
    Public T_STATUS_SUPPLIER As String = String.Empty
    Public T_GST_PER As Decimal = 0
    Public T_GST_AMT As Decimal = 0
    Public T_OTH_PER As Decimal = 0
    Public T_OTH_AMT As Decimal
    Public T_COMMI_PER As Decimal = 0
    Public T_COMMI_AMT As Decimal = 0
    Public T_TAXABLE_AMT As Decimal = 0
    Public T_TCS_PER As Decimal = 0
    Public T_TCS_AMT As Decimal = 0
    Public T_CREATED_BY As String = String.Empty
    Public T_CREATED_TIME As String = String.Empty
    Public T_MODIFY_BY As String = String.Empty
    Public T_MODIFY_TIME As String = String.Empty
    Public T_RD_RATE As Decimal = 0
    Public T_RD_AMT As Decimal = 0
    '================ ADDED ON 09/06/2016 ================
    Public T_BOOK_NAME As String = String.Empty
    ''' <summary>
    ''' Each name here sits beside a matching code, such as T_AC_NAME with T_AC_CODE, but the two
    ''' are stored separately. Setting a code leaves its name unchanged.
    ''' </summary>
    Public T_AC_NAME As String = String.Empty
    Public T_DL_NAME As String = String.Empty
    Public T_BR_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_TRNS_NAME As String = String.Empty
    '================ ADDED ON 09/06/2016 ================

End Class
End Namespace
