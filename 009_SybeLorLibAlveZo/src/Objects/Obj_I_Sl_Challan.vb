Namespace Objects
''' <summary>
''' A plain field holder. Every field defaults to String.Empty or zero, so a new instance can be
''' read without null checks.
''' </summary>
Public Class Obj_I_Sl_Challan
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_SRAL_NO As Integer = 0
    Public T_NCBILL_NO As String = String.Empty
    ''' <summary>
    ''' All date fields in this class are strings, so comparing or sorting them follows text order,
    ''' not date order.
    ''' </summary>
    Public T_BILL_DATE As String = String.Empty
    Public T_NCCHLN_NO As String = String.Empty
    Public T_CHLN_DATE As String = String.Empty
    Public T_ORD_NO As String = String.Empty
    Public T_ORD_DATE As String = String.Empty
    ''' <summary>
    ''' T_LOT_NO is a string here but an Integer in Obj_I_OUTWARD_DT, so copying between the two
    ''' needs a conversion.
    ''' </summary>
    Public T_LOT_NO As String = String.Empty
    Public T_DL_CODE As Integer = 0
    Public T_AC_CODE As Integer = 0
    Public T_BR_CODE As Integer = 0
    Public T_TRNS_CODE As Integer = 0
    Public T_ST_CODE As Integer = 0
    Public T_TY_CODE As Integer = 0
    Public T_HASTE As String = String.Empty
    Public T_TO_PCS As Integer = 0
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
    Public T_DUE_DAYS As Integer = 0
    Public T_DUE_DATE As String = String.Empty
    Public T_STATUS As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    ''' <summary>
    ''' Six numbered percentage and amount pairs, T_PER_n with T_AMT_n, both Decimal.
    ''' </summary>
    Public T_PER_1 As Decimal = 0
    Public T_AMT_1 As Decimal = 0
    Public T_PER_2 As Decimal = 0
    Public T_AMT_2 As Decimal = 0
    Public T_PER_3 As Decimal = 0
    Public T_AMT_3 As Decimal = 0
    Public T_PER_4 As Decimal = 0
    Public T_AMT_4 As Decimal = 0
    Public T_PER_5 As Decimal = 0
    Public T_AMT_5 As Decimal = 0
    Public T_PER_6 As Decimal = 0
    Public T_AMT_6 As Decimal = 0
    Public T_AL_HEAD1 As String = String.Empty
    Public T_AL_HEAD2 As String = String.Empty
    Public T_SGC As String = String.Empty
    Public T_SEND_ENTNO As Integer = 0
    Public T_T_ADD As Decimal = 0
    Public T_T_LESS As Decimal = 0

    ''' <summary>
    ''' Six numbered text fields, separate from the numeric pairs above.
    ''' </summary>
    Public T_PM_1 As String = String.Empty
    Public T_PM_2 As String = String.Empty
    Public T_PM_3 As String = String.Empty
    Public T_PM_4 As String = String.Empty
    Public T_PM_5 As String = String.Empty
    Public T_PM_6 As String = String.Empty



    ''' <summary>
    ''' T_CHLN_NO is an Integer, while T_NCCHLN_NO and T_CCHLN_NO hold challan numbers as text.
    ''' </summary>
    Public T_CHLN_NO As Integer = 0
    Public T_CCHLN_NO As String = String.Empty
    ''' <summary>
    ''' These name fields sit alongside the integer code fields above, so an instance can carry both
    ''' a code and its text.
    ''' </summary>
    Public T_AC_NAME As String = String.Empty
    Public T_DL_NAME As String = String.Empty
    Public T_BR_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_TRNS_NAME As String = String.Empty
    Public T_TYPE_NAME As String = String.Empty
End Class
End Namespace
