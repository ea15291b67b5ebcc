' Holds one cash row as public fields only, each starting at an empty string or zero. It keeps the
' field names and types of Obj_T_Agency_Cash_Rpd, except that it ends with T_AC_CODE where that
' class has T_AGCY_SRNO.
Namespace Objects
Public Class Obj_T_Cash_Rpd

    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_NO_SR As Int32 = 0
    Public T_NEW As String = String.Empty
    Public T_INVOICE As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_BILL_AMT As Decimal = 0
    Public T_REC_AMT As Decimal = 0
    Public T_OUT_AMT As Decimal = 0
    Public T_ADJUST As Decimal = 0
    Public T_STATUS As String = String.Empty
    Public T_TOT_DISC As Decimal = 0
    Public T_SP_TYPE As String = String.Empty
    Public T_XX_ENT As Int32 = 0
    ''' <summary>
    ''' Rates and amounts come in numbered slots 1 to 7, alongside T_PM_1 to T_PM_7. Each is stored
    ''' as given, and no rate is applied to an amount here.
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
    Public T_RG_PEND As String = String.Empty
    Public T_RC_REM As String = String.Empty
    Public T_SELEC As String = String.Empty
    Public T_PM_1 As String = String.Empty
    Public T_PM_2 As String = String.Empty
    Public T_PM_3 As String = String.Empty
    Public T_PM_4 As String = String.Empty
    Public T_PM_5 As String = String.Empty
    Public T_PM_6 As String = String.Empty
    Public T_PM_7 As String = String.Empty
    Public T_PER_7 As Decimal = 0
    Public T_AMT_7 As Decimal = 0
    ''' <summary>
    ''' This is the same identifier as T_AC_ADLS_CODE6 in the agency class, since Visual Basic
    ''' ignores case.
    ''' </summary>
    Public T_ac_adls_code6 As Int32 = 0
    Public T_AC_CODE As Int32 = 0

End Class
End Namespace
