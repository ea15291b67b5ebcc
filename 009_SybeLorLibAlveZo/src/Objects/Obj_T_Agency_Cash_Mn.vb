' Carries one agency cash entry as public fields only, with no logic, so every rule on these
' values lives in the code that fills and reads it. Every field starts from a set value: an empty
' string, zero, or False for T_CHQ_RETURN, so a new instance holds no Nothing. Dates such as
' T_REC_DATE, T_CHQ_DATE and T_COMMI_DATE are plain strings, neither parsed nor checked here.
Namespace Objects
Public Class Obj_T_Agency_Cash_Mn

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
    Public T_COMMI_PAID_DTL As String = String.Empty
    Public T_CHQ_NO As String = String.Empty
    Public T_CHQ_DATE As String = String.Empty
    Public T_CHQ_CODE As Int32 = 0
    Public T_CHQ_STK As String = String.Empty
    Public T_SLIP_NO As String = String.Empty
    Public T_CHQ_RETURN As Boolean = False
    Public T_RT_DATE As String = String.Empty
    Public T_PEND As String = String.Empty
    Public T_INT_BRANCH_NO As String = String.Empty
    Public T_SUP_CODE As Int32 = 0
    Public T_COMMI_PER As Decimal = 0
    Public T_COMMI_AMT As Decimal = 0
    Public T_COMMI_PAID As String = String.Empty
    Public T_GST_AMT As Decimal = 0
    Public T_NewCbForm As String = String.Empty
    Public T_COMMI_DATE As String = String.Empty
    Public T_TDS_AMT As Decimal = 0
    Public T_CPAID_NCVOU_NO As String = String.Empty 'Added On 18/06/2011
    Public T_BOOK_NAME As String = String.Empty 'Book Name
    Public T_AC_NAME As String = String.Empty  'Ledger Name
    Public T_PARTY_BANK As String = String.Empty ' Ledgers Bank_name
    ''' <summary>
    ''' T_CSRAL_NO and T_NCSRAL_NO are strings while T_SRAL_NO is Int32, so copying a value between
    ''' them needs a conversion.
    ''' </summary>
    Public T_CSRAL_NO As String = String.Empty
    Public T_NCSRAL_NO As String = String.Empty
    Public T_REC_UNPAID As Decimal = 0
    Public T_ONACC_SRNO As Int32 = 0
    Public T_ONACC_AMT As Decimal = 0
    Public T_SUP_NAME As String = String.Empty
    Public T_ONCOMMI_AMT As Decimal = 0
    Public T_ONACCOUNT As String = String.Empty
    ''' <summary>
    ''' T_BRK_AC_CODE with T_BRK_AC_NAME, like T_SUP_CODE with T_SUP_NAME, is stored as two separate
    ''' fields. Nothing here keeps a code and its name matching.
    ''' </summary>
    Public T_BRK_AC_CODE As Int32 = 0
    Public T_BRK_AC_NAME As String = String.Empty
    Public T_To_Adjusted_EntNo As Int32 = 0
    Public T_Lock_Entry As String = String.Empty
    Public T_OPEN_CLOSE As String = String.Empty

    Public T_NCBILL_NO As String = String.Empty
    Public T_CREATED_BY As String = String.Empty
    Public T_CREATED_TIME As String = String.Empty
    Public T_MODIFY_BY As String = String.Empty
    Public T_MODIFY_TIME As String = String.Empty
End Class
End Namespace
