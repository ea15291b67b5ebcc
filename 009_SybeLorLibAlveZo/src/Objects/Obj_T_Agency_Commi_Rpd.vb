' Holds one detail row of an agency commission entry. Its fields are the entry number, T_NO_SR,
' invoice text, the bill date as text, bill, received and adjusted amounts, and status and type
' text; all of them start empty or zero.
Namespace Objects
    Public Class Obj_T_Agency_Commi_Rpd
        Public T_CO_PATH As String
        Public T_ENT_NO As Integer
        Public T_NO_SR As Integer
        Public T_NEW As String
        Public T_INVOICE As String
        Public T_BILL_DATE As String
        Public T_BILL_AMT As Decimal
        Public T_REC_AMT As Decimal
        Public T_ADJUST As Decimal
        Public T_STATUS As String
        Public T_SP_TYPE As String
        Public T_XX_ENT As Integer
        Public Sub New()

            T_CO_PATH = String.Empty
            T_ENT_NO = 0
            T_NO_SR = 0
            T_NEW = String.Empty
            T_INVOICE = String.Empty
            T_BILL_DATE = String.Empty
            T_BILL_AMT = 0
            T_REC_AMT = 0
            T_ADJUST = 0
            T_STATUS = String.Empty
            T_SP_TYPE = String.Empty
            T_XX_ENT = 0

        End Sub

    End Class
End Namespace
