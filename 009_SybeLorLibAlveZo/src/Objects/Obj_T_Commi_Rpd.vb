' Holds one commission detail row: the entry number, T_NO_SR, T_NEW and T_NCVOU_NO text, T_XX_ENT,
' and T_ON_AMT, the percentage and the commission as Decimal, all starting zero or empty.
Namespace Objects
    Public Class Obj_T_Commi_Rpd
        Public T_CO_PATH As String
        Public T_ENT_NO As Integer
        Public T_NO_SR As Integer
        Public T_NEW As String
        Public T_NCVOU_NO As String
        Public T_XX_ENT As Integer
        Public T_ON_AMT As Decimal
        Public T_COMMI_PER As Decimal
        Public T_COMMI_AMT As Decimal
        Public Sub New()

            T_CO_PATH = String.Empty
            T_ENT_NO = 0
            T_NO_SR = 0
            T_NEW = String.Empty
            T_NCVOU_NO = String.Empty
            T_XX_ENT = 0
            T_ON_AMT = 0
            T_COMMI_PER = 0
            T_COMMI_AMT = 0
        End Sub

    End Class
End Namespace
