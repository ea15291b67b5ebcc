' Holds one journal entry with its TDS and GST fields as public fields and no logic. Totals such
' as T_NET_AMOUNT, T_TOTGST_AMT and T_FINAL_AMT are therefore stored as given, not computed from
' their parts. The debit and credit sides each have a code, an amount and, further down, a name,
' and nothing here keeps them matched.
Namespace Objects
Public Class Obj_T_Jv_Tds_entry

    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_V_TYPE As String = String.Empty
    Public T_VOU_NO As Int32 = 0
    Public T_ENT_DATE As String = String.Empty
    Public T_CHEQUE_NO As String = String.Empty
    Public T_DR_CODE As Int32 = 0
    Public T_CR_CODE As Int32 = 0
    Public T_DR_AMOUNT As Decimal = 0
    Public T_CR_AMOUNT As Decimal = 0
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    ''' <summary>
    ''' The numeric literal 0 is converted to text, so an unset T_TDS_CODE holds "0", not an empty
    ''' string. A test for String.Empty will not treat it as unset.
    ''' </summary>
    Public T_TDS_CODE As String = 0
    Public T_TDS_PER As Decimal = 0
    Public T_TDS_AMT As Decimal = 0
    Public T_TDS_REMARK As String = String.Empty
    ''' <summary>
    ''' T_GST_CODE has no initializer, but as an Int32 it still starts at zero.
    ''' </summary>
    Public T_GST_CODE As Int32
    Public T_SGST_PER As Decimal = 0
    Public T_SGST_AMT As Decimal = 0
    Public T_CGST_PER As Decimal = 0
    Public T_CGST_AMT As Decimal = 0
    Public T_IGST_PER As Decimal = 0
    Public T_IGST_AMT As Decimal = 0
    Public T_TOTGST_PER As Decimal = 0
    Public T_TOTGST_AMT As Decimal = 0
    Public T_NET_AMOUNT As Decimal = 0
    Public T_NCBILL_NO As String = String.Empty
    Public T_RVRS_CHRG_YN As String = String.Empty
    Public T_RVRS_CHRG_AMT As Decimal = 0
    Public T_FINAL_AMT As Decimal = 0
    Public T_TY_CODE As Int32 = 0
    Public T_ITC_GST_TYPE As String = String.Empty
    Public T_HSN_CODE As String = String.Empty
    Public T_EXP_INC As String = String.Empty
    Public T_SL_PU As String = String.Empty
    Public T_ROUND_OFF As Decimal = 0
    Public T_Reason_IssNote As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_QUC As String = String.Empty
    Public T_PARTY_VNO As String = String.Empty
    Public T_PARTY_VDT As String = String.Empty

    '' ADDED ON 01/03/2014
    Public T_TDS_DATE As String = String.Empty
    ''' <summary>
    ''' T_DR_NAME, T_CR_NAME and T_TDS_NAME are kept separately from their codes. Changing
    ''' T_DR_CODE, T_CR_CODE or T_TDS_CODE leaves them as they were.
    ''' </summary>
    Public T_DR_NAME As String = String.Empty
    Public T_CR_NAME As String = String.Empty
    Public T_TDS_NAME As String = String.Empty
    Public T_GST_TYPE_AC As String = String.Empty
    Public T_OPEN_CLOSE As String = String.Empty
    '' ADDED ON 16/03/2016
    Public T_NOTE_ADJ_BILLNO As String = String.Empty
    Public T_TO_ADJUSTED_ENTNO As Int32 = 0
    Public T_A2_BILLNO As String = String.Empty
    Public T_ACC_BILL As String = String.Empty

End Class
End Namespace
