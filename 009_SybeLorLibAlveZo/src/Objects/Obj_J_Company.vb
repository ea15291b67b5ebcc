' Holds one company record as public fields, mostly text, with a constructor that sets every field
' to empty text, zero or False. Nothing in the class validates, formats or links the fields, so
' any rule about them lives with the code that fills and reads the object.
Namespace Objects

Public Class Obj_J_Company
    Public T_CO_CODE As String
    Public T_CO_PATH As String
    Public T_CO_SHORT As String
    Public T_CO_NAME As String
    Public T_CO_NAME_1 As String
    Public T_CO_SIGNATURE As String
    Public T_CO_DESIGNATION As String
    Public T_CO_WORK As String
    Public T_CO_ADD_1 As String
    Public T_CO_ADD_2 As String
    Public T_CO_CITY As String
    Public T_CO_PHONE_1 As String
    Public T_CO_PHONE_2 As String
    Public T_CO_PHONE_3 As String
    Public T_CO_FAX_1 As String
    Public T_CO_MOBILE_1 As String
    Public T_CO_EMAIL As String
    Public T_CO_WEBSITE As String
    Public T_CO_PAN_NO As String
    Public T_CO_GST_NO As String
    Public T_CO_CST_NO As String
    Public T_CO_SLTAX_NO As String
    ''' <summary>
    ''' T_FROM_DATE and T_TO_DATE are plain text, not Date values, so comparing or ordering them
    ''' needs parsing first; a fresh object has both empty.
    ''' </summary>
    Public T_FROM_DATE As String
    Public T_TO_DATE As String
    ''' <summary>
    ''' Here T_VIEW_LOG is Boolean, whereas several other classes in this namespace declare a member
    ''' of the same name as Integer, so a value cannot be copied across without conversion.
    ''' </summary>
    Public T_VIEW_LOG As Boolean
    Public T_VW_SELECT As Boolean
    ''' <summary>
    ''' T_CO_YR_CLOSE_YN is an Integer while T_MAIN_MST_YN and T_DSP_ON_SCREEN_YN are Boolean.
    ''' T_NEXT_YR_CO_CODE and T_LAST_YR_CO_CODE are Integer although T_CO_CODE is text, so matching
    ''' them against T_CO_CODE needs a conversion.
    ''' </summary>
    Public T_CO_YR_CLOSE_YN As Integer
    Public T_NEXT_YR_CO_CODE As Integer
    Public T_LAST_YR_CO_CODE As Integer
    Public T_MAIN_MST_YN As Boolean
    Public T_DSP_ON_SCREEN_YN As Boolean
    Public T_CO_F_ADD1 As String
    Public T_CO_F_ADD2 As String
    Public T_CO_F_CITY As String
    Public T_CO_TYPE As String
    Public T_CO_EMAIL_PASS As String
    Public T_CO_TAN_NO As String
    Public T_CO_BANK_DETAIL As String
    Public T_CO_STATE_CODE As Integer
    Public T_CO_ADHAR_NO As String
    Public T_CO_NW_GST_NO As String
    Public T_CO_PINCODE As String
    Public T_CO_E_USER_ID As String
    Public T_CO_E_USER_PASS As String
    Public T_CO_NEXTYEAR_DB As String
    Public T_CO_APPL_TCS As String
    Public T_CO_APPL_TDS As String
    Public T_CO_PREVYEAR_DB As String
    Sub New()

        T_CO_CODE = String.Empty
        T_CO_PATH = String.Empty
        T_CO_SHORT = String.Empty
        T_CO_NAME = String.Empty
        T_CO_NAME_1 = String.Empty
        T_CO_SIGNATURE = String.Empty
        T_CO_DESIGNATION = String.Empty
        T_CO_WORK = String.Empty
        T_CO_ADD_1 = String.Empty
        T_CO_ADD_2 = String.Empty
        T_CO_CITY = String.Empty
        T_CO_PHONE_1 = String.Empty
        T_CO_PHONE_2 = String.Empty
        T_CO_PHONE_3 = String.Empty
        T_CO_FAX_1 = String.Empty
        T_CO_MOBILE_1 = String.Empty
        T_CO_EMAIL = String.Empty
        T_CO_WEBSITE = String.Empty
        T_CO_PAN_NO = String.Empty
        T_CO_GST_NO = String.Empty
        T_CO_CST_NO = String.Empty
        T_CO_SLTAX_NO = String.Empty
        T_FROM_DATE = String.Empty
        T_TO_DATE = String.Empty
        T_VIEW_LOG = False
        T_VW_SELECT = False
        T_CO_YR_CLOSE_YN = 0
        T_NEXT_YR_CO_CODE = 0
        T_LAST_YR_CO_CODE = 0
        T_MAIN_MST_YN = False
        T_DSP_ON_SCREEN_YN = False
        T_CO_F_ADD1 = String.Empty
        T_CO_F_ADD2 = String.Empty
        T_CO_F_CITY = String.Empty
        T_CO_TYPE = String.Empty
        T_CO_EMAIL_PASS = String.Empty
        T_CO_TAN_NO = String.Empty
        T_CO_BANK_DETAIL = String.Empty
        T_CO_STATE_CODE = 0
        ' These two assignments run in the opposite order to the declarations; the order has no
        ' effect because each sets a different field.
        T_CO_NW_GST_NO = String.Empty
        T_CO_ADHAR_NO = String.Empty
        T_CO_PINCODE = String.Empty
        T_CO_E_USER_ID = String.Empty
        T_CO_E_USER_PASS = String.Empty
        T_CO_NEXTYEAR_DB = String.Empty
        T_CO_APPL_TCS = String.Empty
        T_CO_APPL_TDS = String.Empty
        T_CO_PREVYEAR_DB = String.Empty
    End Sub
End Class
End Namespace
