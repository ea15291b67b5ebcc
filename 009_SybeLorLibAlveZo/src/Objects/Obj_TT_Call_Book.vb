Namespace Objects
 ''' <summary>
 ''' A plain field holder. Codes are Integer and dates are strings, and every field defaults to zero
 ''' or String.Empty.
 ''' </summary>
 Public Class Obj_TT_Call_Book


    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_SRAL_NO As Integer = 0
    Public T_ENT_DATE As String = String.Empty
    Public T_AC_CODE As Integer = 0
    Public T_NEW_REGULAR As String = String.Empty
    Public T_REMARK As String = String.Empty
    Public T_C_V As String = String.Empty
    Public T_ATTEND_BY_CD As Integer = 0
    Public T_ATTEND_NXT_CD As Integer = 0
    Public T_NEXT_DATE As String = String.Empty
    Public T_STATUS As String = String.Empty

    ''' <summary>
    ''' Text fields that sit alongside the integer T_AC_CODE, T_ATTEND_BY_CD and T_ATTEND_NXT_CD
    ''' fields.
    ''' </summary>
    Public T_AC_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_ATTEND_BY_NAME As String = String.Empty
    Public T_ATTEND_NXT_NAME As String = String.Empty


End Class
End Namespace
