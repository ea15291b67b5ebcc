' Holds one commission voucher header. It carries the voucher number as an Integer and in two text
' forms, T_BR_CODE and T_BR1_CODE with their names, the voucher date as text, remarks,
' T_TEXT_ONAMT as text, and bill and commission amounts.
Namespace Objects
    Public Class Obj_T_Commi_Mn
        Public T_CO_PATH As String
        Public T_ENT_NO As Integer
        Public T_VOU_NO As Integer
        Public T_CVOU_NO As String
        Public T_NCVOU_NO As String
        Public T_BR_CODE As Integer
        Public T_VOU_DATE As String
        ''' <summary>
        ''' T_COMMI_PER is not assigned in the constructor, but as a Decimal it still starts at 0.
        ''' </summary>
        Public T_COMMI_PER As Decimal
        Public T_REMARK_1 As String
        Public T_REMARK_2 As String
        Public T_TEXT_ONAMT As String
        Public T_BILL_AMT As Decimal
        Public T_COMMI_AMT As Decimal

        Public T_BR1_CODE As Integer
        Public T_BR_NAME As String
        Public T_BR1_NAME As String

        Public Sub New()

            T_CO_PATH = String.Empty
            T_ENT_NO = 0
            T_VOU_NO = 0
            T_CVOU_NO = String.Empty
            T_NCVOU_NO = String.Empty
            T_BR_CODE = 0
            T_VOU_DATE = String.Empty
            T_REMARK_1 = String.Empty
            T_REMARK_2 = String.Empty
            T_TEXT_ONAMT = String.Empty
            T_BILL_AMT = 0
            T_COMMI_AMT = 0
            T_BR1_CODE = 0
            T_BR_NAME = String.Empty
            T_BR1_NAME = String.Empty
        End Sub
    End Class
End Namespace
