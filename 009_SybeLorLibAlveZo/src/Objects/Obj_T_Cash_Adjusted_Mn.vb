' Holds one receipt or payment entry as public fields. It carries account, cheque, supplier and
' T_BRK_CODE codes with their names, and the receipt amount with its dates as text. It also holds
' cheque details with a return flag, commission percentage and amount, T_Rec_UnPaid, the entry
' number in T_To_Adjusted_EntNo, and creation and change stamps. The constructor sets every field,
' leaving strings empty, numbers zero and T_CHQ_RETURN False.
Namespace Objects
    Public Class Obj_T_Cash_Adjusted_Mn
        Public T_CO_PATH As String
        Public T_ENT_NO As Integer
        Public T_SRAL_NO As Integer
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
        Public T_CHQ_STK As String
        Public T_SLIP_NO As String
        ''' <summary>
        ''' T_CHQ_RETURN is the only Boolean field in the class.
        ''' </summary>
        Public T_CHQ_RETURN As Boolean
        Public T_RT_DATE As String
        Public T_PEND As String
        Public T_INT_BRANCH_NO As String
        Public T_CHQ_PAYNAME As String
        Public T_SUP_CODE As Integer
        Public T_NewCbForm As String
        Public T_Rec_UnPaid As Decimal
        Public T_To_Adjusted_EntNo As Integer
        Public T_Lock_Entry As String
        Public T_BRK_CODE As Integer
        Public T_COMMI_PER As Decimal
        Public T_COMMI_AMT As Decimal

        Public T_BOOK_NAME As String
        Public T_AC_NAME As String
        Public T_PARTY_BANK As String
        ''' <summary>
        ''' T_CSRAL_NO and T_NCSRAL_NO are text, while T_SRAL_NO above is an Integer.
        ''' </summary>
        Public T_CSRAL_NO As String
        Public T_NCSRAL_NO As String
        Public T_BRK_NAME As String
        Public T_EXP_VNO As String
        ''' <summary>
        ''' T_ON_AMOUNT is a String, unlike the Decimal amount fields, so any arithmetic on it needs
        ''' a conversion first.
        ''' </summary>
        Public T_ON_AMOUNT As String
        Public T_OPEN_CLOSE As String
        ''' <summary>
        ''' The creation and modification stamps, including their times, are stored as text.
        ''' </summary>
        Public T_CREATED_BY As String
        Public T_CREATED_TIME As String
        Public T_MODIFY_BY As String
        Public T_MODIFY_TIME As String

        Public Sub New()

            T_CO_PATH = String.Empty
            T_ENT_NO = 0
            T_SRAL_NO = 0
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
            T_CHQ_STK = String.Empty
            T_SLIP_NO = String.Empty
            T_CHQ_RETURN = False
            T_RT_DATE = String.Empty
            T_PEND = String.Empty
            T_INT_BRANCH_NO = String.Empty
            T_CHQ_PAYNAME = String.Empty
            T_BOOK_NAME = String.Empty
            T_AC_NAME = String.Empty
            T_PARTY_BANK = String.Empty
            T_BRK_NAME = String.Empty
            T_SUP_CODE = 0
            T_NewCbForm = String.Empty
            T_Rec_UnPaid = 0
            T_To_Adjusted_EntNo = 0
            T_Lock_Entry = String.Empty
            T_CSRAL_NO = String.Empty
            T_NCSRAL_NO = String.Empty
            T_OPEN_CLOSE = String.Empty
            T_BRK_CODE = 0
            T_COMMI_PER = 0
            T_COMMI_AMT = 0
            T_EXP_VNO = String.Empty
            T_ON_AMOUNT = String.Empty
            T_CREATED_BY = String.Empty
            T_CREATED_TIME = String.Empty
            T_MODIFY_BY = String.Empty
            T_MODIFY_TIME = String.Empty
        End Sub

    End Class
End Namespace
