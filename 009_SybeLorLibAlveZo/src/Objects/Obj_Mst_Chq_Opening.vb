' Holds one cheque entry as public fields, each set by the constructor to empty text, zero or
' False. Dates such as T_REC_DATE, T_CHQ_DATE and T_RT_DATE are kept as text, and T_REC_AMT is the
' only Decimal; T_CHQ_RETURN starts False.
Namespace Objects

Public Class Obj_Mst_Chq_Opening
    Public T_CO_PATH As String
    Public T_ENT_NO As Integer
    ''' <summary>
    ''' T_SRAL_NO is an Integer while T_CSRAL_NO and T_NCSRAL_NO are text, so comparing them needs a
    ''' conversion.
    ''' </summary>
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
    Public T_CHQ_RETURN As Boolean
    Public T_RT_DATE As String
    Public T_PEND As String
    Public T_INT_BRANCH_NO As String
    ''' <summary>
    ''' T_BOOK_NAME and T_AC_NAME are separate text fields; setting T_AC_CODE or T_TR_CODE does not
    ''' fill them.
    ''' </summary>
    Public T_BOOK_NAME As String
    Public T_AC_NAME As String
    Public T_PARTY_BANK As String
    Public T_CSRAL_NO As String
    Public T_NCSRAL_NO As String


    Sub New()

        T_CO_PATH = String.Empty
        T_ENT_NO = 0
        T_SRAL_NO = 0
        T_REC_PAY = String.Empty
        T_TR_CODE = 0
        T_AC_CODE = 0
        T_REC_DATE = String.Empty
        T_REC_AMT = 0.0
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
        T_BOOK_NAME = String.Empty
        T_AC_NAME = String.Empty
        T_PARTY_BANK = String.Empty
        T_CSRAL_NO = String.Empty
        T_NCSRAL_NO = String.Empty

    End Sub
End Class
End Namespace
