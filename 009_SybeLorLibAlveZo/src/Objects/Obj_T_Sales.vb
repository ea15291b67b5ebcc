' Holds one sales bill header as a flat set of public fields, with no methods or validation. Text
' fields start as String.Empty and numeric ones at zero, so an unfilled object reads as blank
' rather than Nothing. Beside the numeric codes it carries matching name fields, GST, TDS and TCS
' figures, and e-way and acknowledgement strings. None of these are computed or cross-checked
' here, so callers must keep totals, tax splits and code/name pairs consistent themselves.
Namespace Objects
Public Class Obj_T_Sales
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Integer = 0
    Public T_TR_CODE As Integer = 0
    Public T_SRAL_NO As Integer = 0
    ''' <summary>
    ''' T_BILL_NO and T_CHLN_NO are Integer, while T_CBILL_NO, T_NCBILL_NO, T_CCHLN_NO and
    ''' T_NCCHLN_NO are strings. A bill or challan number can therefore be held in more than one
    ''' form, and nothing here keeps those forms matched.
    ''' </summary>
    Public T_BILL_NO As Integer = 0
    Public T_CBILL_NO As String = String.Empty
    Public T_NCBILL_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_CHLN_NO As Integer = 0
    Public T_CCHLN_NO As String = String.Empty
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
    Public T_REMARK_3 As String = String.Empty

    ''' <summary>
    ''' Percentage and amount pairs run from 1 to 7 together with the T_PM_ strings. The seventh set
    ''' (T_PM_7, T_PER_7, T_AMT_7) is declared further down, after T_BOOK_NO.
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
    Public T_AL_HEAD3_RD As String = String.Empty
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
    Public T_BOOK_NO As Integer = 0
    Public T_PM_7 As String = String.Empty
    Public T_PER_7 As Decimal = 0.0
    Public T_AMT_7 As Decimal = 0.0
    Public T_PRINT_COPY As Integer = 0

    ''' <summary>
    ''' Audit fields such as T_CREATED_TIME and T_MODIFY_TIME are strings, not dates, so this class
    ''' applies no format or time-zone conversion.
    ''' </summary>
    Public T_OPEN_CLOSE As String = String.Empty
    Public T_DOLLAR_RATE As Decimal = 0.0
    Public T_CREATED_BY As String = String.Empty
    Public T_CREATED_TIME As String = String.Empty
    Public T_MODIFY_BY As String = String.Empty
    Public T_MODIFY_TIME As String = String.Empty

    Public T_EWAY_NO As String = String.Empty
    Public T_EWAY_DATE As String = String.Empty
    Public T_EWAY_DATE_UPTO As String = String.Empty
    Public T_BALE_NO_INT As Integer = 0
    Public T_SL_STATE_CODE As Integer = 0
    Public T_BOOK_NAME As String = String.Empty
    Public T_AC_NAME As String = String.Empty
    Public T_DL_NAME As String = String.Empty
    Public T_BR_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_TRNS_NAME As String = String.Empty
    Public T_TYPE_NAME As String = String.Empty

    ''' <summary>
    ''' GST amounts and rates are stored separately. T_CGST_PER = 9 with a T_TAXABLE_AMT of 1000
    ''' does not put 90 into T_CGST_AMT; the caller must write that figure.
    ''' </summary>
    Public T_SGST_AMT As Decimal = 0.0
    Public T_CGST_AMT As Decimal = 0.0
    Public T_IGST_AMT As Decimal = 0.0
    Public T_CESS_AMT As Decimal = 0.0

    Public T_SGST_PER As Decimal = 0.0
    Public T_CGST_PER As Decimal = 0.0
    Public T_IGST_PER As Decimal = 0.0
    Public T_CESS_PER As Decimal = 0.0

    Public T_TXA_GST_AMT As Decimal = 0.0
    Public DIS_PER1 As Decimal = 0.0
    Public DIS_AMT1 As Decimal = 0.0
    Public DIS_PER2 As Decimal = 0.0
    Public DIS_AMT2 As Decimal = 0.0
    Public T_RD_AMT1 As Decimal = 0.0
    Public T_ADD_AMT1 As Decimal = 0.0
    Public T_ADD_AMT1_HEAD As String = String.Empty
    Public T_ADD_AMT3_HEAD As String = String.Empty
    Public T_TDS_PER As Decimal = 0.0
    Public T_TDS_AMT As Decimal = 0.0
    Public T_ON_TDS_AMT As Decimal = 0.0
    ''' <summary>
    ''' T_SLAB_CODE is declared Decimal while the other *_CODE fields are Integer, so assigning
    ''' between them needs a conversion.
    ''' </summary>
    Public T_SLAB_CODE As Decimal = 0.0
    Public T_TOT_GST_PER As Decimal = 0.0
    Public T_TOT_GST_AMT As Decimal = 0.0
    Public T_TAXABLE_AMT As Decimal = 0.0
    Public T_HSN_CODE As String = String.Empty

    Public T_TCS_PER As Decimal = 0.0
    Public T_TCS_AMT As Decimal = 0.0
    Public T_BRKCOMMI_PER As Decimal = 0.0
    Public T_BRK_NCBILL_NO As String = String.Empty
    Public T_IRN As String = String.Empty
    Public T_ACK_NO As String = String.Empty
    Public T_ACK_DATE As String = String.Empty
End Class
End Namespace
