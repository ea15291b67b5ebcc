' Holds the header of one agency commission entry. It carries the voucher number as an Integer and
' in two text forms, the receipt and cheque dates as text, and account, cheque and supplier codes.
' It also holds the received, commission, TDS and T_ADLS_AMT amounts, plus display names for the
' book, account and party bank.
Namespace Objects
    Public Class Obj_T_Agency_Commi_Mn
        Public T_CO_PATH As String
        Public T_ENT_NO As Integer
        Public T_VOU_NO As Integer
        Public T_REC_PAY As String
        Public T_TR_CODE As Integer
        Public T_AC_CODE As Integer
        Public T_REC_DATE As String
        Public T_REC_AMT As Decimal
        Public T_ACC_BILL As String
        Public T_REMARK_1 As String
        Public T_REMARK_2 As String
        Public T_CHQ_NO As String
        Public T_CHQ_DATE As String
        Public T_CHQ_CODE As Integer
        ''' <summary>
        ''' T_SUP_CODE is not set in the constructor, but as an Integer it still starts at 0.
        ''' </summary>
        Public T_SUP_CODE As Integer
        Public T_COMMI_PER As Decimal
        Public T_COMMI_AMT As Decimal
        Public T_TDS_AMT As Decimal
        Public T_ADLS_AMT As Decimal
        Public T_BOOK_NAME As String
        Public T_AC_NAME As String
        Public T_PARTY_BANK As String

        ''' <summary>
        ''' T_CVOU_NO and T_NCVOU_NO are strings, while T_VOU_NO above is an Integer.
        ''' </summary>
        Public T_CVOU_NO As String
        Public T_NCVOU_NO As String
        Public T_OPEN_CLOSE As String

        Public Sub New()

            T_CO_PATH = String.Empty
            T_ENT_NO = 0
            T_VOU_NO = 0
            T_REC_PAY = String.Empty
            T_TR_CODE = 0
            T_AC_CODE = 0
            T_REC_DATE = String.Empty
            T_REC_AMT = 0
            T_ACC_BILL = String.Empty
            T_REMARK_1 = String.Empty
            T_REMARK_2 = String.Empty
            T_CHQ_NO = String.Empty
            T_CHQ_DATE = String.Empty
            T_CHQ_CODE = 0
            T_BOOK_NAME = String.Empty
            T_AC_NAME = String.Empty
            T_PARTY_BANK = String.Empty
            T_COMMI_PER = 0
            T_COMMI_AMT = 0
            T_TDS_AMT = 0
            T_ADLS_AMT = 0
            T_CVOU_NO = String.Empty
            T_NCVOU_NO = String.Empty
            T_OPEN_CLOSE = String.Empty
        End Sub

    End Class
End Namespace
