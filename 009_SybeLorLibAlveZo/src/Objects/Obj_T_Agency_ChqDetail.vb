Namespace Objects
''' <summary>
''' A plain field holder. T_CHQ_DATE is text and T_CHQ_AMT is Decimal, and all fields default to
''' empty or zero.
''' </summary>
Public Class Obj_T_Agency_ChqDetail
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_CHQ_NO As String = String.Empty
    Public T_CHQ_DATE As String = String.Empty
    Public T_CHQ_CODE As Integer = 0
    Public T_CHQ_BANK As String = String.Empty
    Public T_CHQ_AMT As Decimal = 0
End Class
End Namespace
