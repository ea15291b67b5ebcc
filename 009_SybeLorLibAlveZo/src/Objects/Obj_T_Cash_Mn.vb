' Holds one cash entry as public fields with no behavior, each starting at an empty string, zero
' or False, so a new instance holds no Nothing. Many of its field names and types match
' Obj_T_Agency_Cash_Mn, but it lacks the commission and brokerage fields and adds T_CHQ_PAYNAME.
Namespace Objects
Public Class Obj_T_Cash_Mn

    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_SRAL_NO As Int32 = 0
    Public T_REC_PAY As String = String.Empty
    Public T_TR_CODE As Int32 = 0
    Public T_AC_CODE As Int32 = 0
    Public T_REC_DATE As String = String.Empty
    Public T_REC_AMT As Decimal = 0
    Public T_ACC_BILL As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    Public T_CHQ_NO As String = String.Empty
    Public T_CHQ_DATE As String = String.Empty
    Public T_CHQ_CODE As Int32 = 0
    Public T_CHQ_STK As String = String.Empty
    Public T_SLIP_NO As String = String.Empty
    Public T_CHQ_RETURN As Boolean = False
    Public T_RT_DATE As String = String.Empty
    Public T_PEND As String = String.Empty
    Public T_INT_BRANCH_NO As String = String.Empty
    Public T_CHQ_PAYNAME As String = String.Empty
    Public T_SUP_CODE As Int32 = 0
    Public T_NewCbForm As String = String.Empty
    ''' <summary>
    ''' T_Rec_UnPaid is the same identifier as T_REC_UNPAID in Obj_T_Agency_Cash_Mn, since Visual
    ''' Basic ignores case in names.
    ''' </summary>
    Public T_Rec_UnPaid As Decimal = 0
    Public T_BOOK_NAME As String = String.Empty 'Book Name
    Public T_AC_NAME As String = String.Empty  'Ledger Name
    Public T_PARTY_BANK As String = String.Empty ' Ledgers Bank_name
    Public T_CSRAL_NO As String = String.Empty
    Public T_NCSRAL_NO As String = String.Empty
    Public T_OPEN_CLOSE As String = String.Empty

End Class
End Namespace
