' Holds one sales-return header as public fields with no behaviour of its own. It mirrors the
' sales header's codes, totals and GST fields. It adds bill-matching values (T_BILL_AMT,
' T_REC_AMT, T_NET_TOT_BILL, T_DIFF_GST), which are stored rather than derived.
Namespace Objects
Public Class Obj_T_Sales_Return
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_SRAL_NO As Integer = 0
    Public T_NCBILL_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_NCCHLN_NO As String = String.Empty
    Public T_CHLN_DATE As String = String.Empty
    Public T_ORD_NO As String = String.Empty
    Public T_ORD_DATE As String = String.Empty
    Public T_LOT_NO As String = String.Empty
    Public T_DL_CODE As Integer = 0
    Public T_AC_CODE As Integer = 0
    Public T_BR_CODE As Integer = 0
    Public T_TRNS_CODE As Integer = 0
    Public T_ST_CODE As Integer = 0
    Public T_TY_CODE As Integer = 0
    Public T_HASTE As String = String.Empty
    Public T_TO_PCS As Integer = 0
    Public T_TO_QTY As Decimal = 0.0
    Public T_TO_QTY1 As Decimal = 0.0
    Public T_TO_KGS As Decimal = 0.0
    Public T_SUB_TOT As Decimal = 0.0
    Public T_NET_TOT As Decimal = 0.0
    Public T_ROUND_OFF As Decimal = 0.0
    Public T_LR_NO As String = String.Empty
    Public T_LR_DATE As String = String.Empty
    Public T_WEIGHT As Decimal = 0.0
    Public T_FREIGHT As Decimal = 0.0
    Public T_DUE_DAYS As Integer = 0
    Public T_DUE_DATE As String = String.Empty
    Public T_STATUS As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    ''' <summary>
    ''' Unlike the sales header, this class has no T_REMARK_3, so code that copies remarks between
    ''' the two must drop or otherwise handle the third line.
    ''' </summary>
    Public T_PER_1 As Decimal = 0.0
    Public T_AMT_1 As Decimal = 0.0
    Public T_PER_2 As Decimal = 0.0
    Public T_AMT_2 As Decimal = 0.0
    Public T_PER_3 As Decimal = 0.0
    Public T_AMT_3 As Decimal = 0.0
    Public T_PER_4 As Decimal = 0.0
    Public T_AMT_4 As Decimal = 0.0
    Public T_PER_5 As Decimal = 0.0
    Public T_AMT_5 As Decimal = 0.0
    Public T_PER_6 As Decimal = 0.0
    Public T_AMT_6 As Decimal = 0.0
    Public T_AL_HEAD1 As String = String.Empty
    Public T_AL_HEAD2 As String = String.Empty
    Public T_SGC As String = String.Empty
    Public T_SEND_ENTNO As Integer = 0
    Public T_T_ADD As Decimal = 0.0
    Public T_T_LESS As Decimal = 0.0
    Public T_PM_1 As String = String.Empty
    Public T_PM_2 As String = String.Empty
    Public T_PM_3 As String = String.Empty
    Public T_PM_4 As String = String.Empty
    Public T_PM_5 As String = String.Empty
    Public T_PM_6 As String = String.Empty
    ''' <summary>
    ''' Numeric fields without an initializer, such as T_XX_ENT, SRAL_NOSR and T_CO_CODE, still
    ''' start at 0 by the language default, so leaving out "= 0" changes nothing for them.
    ''' </summary>
    Public T_XX_ENT As Integer
    ''' <summary>
    ''' T_OLD_NEW is the one String field here without "= String.Empty". On a new object it is
    ''' Nothing, so calling .Trim or .Length on it throws a NullReferenceException.
    ''' </summary>
    Public T_OLD_NEW As String
    Public T_PM_7 As String = String.Empty
    Public T_PER_7 As Decimal = 0.0
    Public T_AMT_7 As Decimal = 0.0
    Public SRAL_NOSR As Integer
    ''' <summary>
    ''' The bill, received and difference amounts are independent. A T_BILL_AMT of 500 with a
    ''' T_REC_AMT of 200 fills no balance field; callers compute whatever they need.
    ''' </summary>
    Public T_BILL_AMT As Decimal
    Public T_REC_AMT As Decimal
    Public T_NET_TOT_BILL As Decimal
    Public T_SGST_PER As Decimal = 0.0
    Public T_CGST_PER As Decimal = 0.0
    Public T_IGST_PER As Decimal = 0.0
    Public T_SGST_AMT As Decimal = 0.0
    Public T_CGST_AMT As Decimal = 0.0
    Public T_IGST_AMT As Decimal = 0.0
    Public T_OPEN_CLOSE As String = String.Empty
    Public T_TAXABLE_AMT As Decimal = 0.0
    Public T_SL_STATE_CODE As Integer = 0
    Public T_CREATED_BY As String = String.Empty
    Public T_CREATED_TIME As String = String.Empty
    Public T_MODIFY_BY As String = String.Empty
    Public T_MODIFY_TIME As String = String.Empty
    Public T_DIFF_GST As Decimal
    Public T_CO_CODE As Integer
    Public T_BRK_NCBILL_NO As String = String.Empty
    Public T_CESS_PER As Decimal = 0.0
    Public T_CESS_AMT As Decimal = 0.0
    Public T_TCS_PER As Decimal = 0.0
    Public T_TCS_AMT As Decimal = 0.0
    Public T_BOOK_NAME As String = String.Empty
    Public T_AC_NAME As String = String.Empty
    Public T_DL_NAME As String = String.Empty
    Public T_BR_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_TRNS_NAME As String = String.Empty
    Public T_TYPE_NAME As String = String.Empty
End Class
End Namespace
