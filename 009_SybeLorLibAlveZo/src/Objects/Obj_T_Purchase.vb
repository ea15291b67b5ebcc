' Holds one purchase record as a flat set of public fields with no methods, each starting at an
' empty string or zero, so a new instance holds no Nothing. Codes are Int32 and amounts and rates
' are Decimal, while each field named as a date, such as T_BILL_DATE, T_DUE_DATE and T_TDS_DATE,
' is a String that is neither parsed nor checked here. Totals such as T_SUB_TOT, T_NET_TOT and
' T_TAXABLE_AMT are stored as given, not worked out from the numbered slots or the tax fields. As
' a class instance it is shared by reference.
Namespace Objects
Public Class Obj_T_Purchase

    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_TR_CODE As Int32 = 0
    Public T_SRAL_NO As Int32 = 0
    Public T_NCBILL_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_NCCHLN_NO As String = String.Empty
    Public T_CHLN_DATE As String = String.Empty
    ''' <summary>
    ''' Where Obj_T_Agency has T_ORD_NO, this class has T_ORD_NO_2A and, further down, T_ORD_NO_NEW.
    ''' Code moving values between the two classes must map these by hand.
    ''' </summary>
    Public T_ORD_NO_2A As String = String.Empty
    Public T_ORD_DATE As String = String.Empty
    Public T_LOT_NO As String = String.Empty
    Public T_DL_CODE As Int32 = 0
    Public T_AC_CODE As Int32 = 0
    Public T_BR_CODE As Int32 = 0
    Public T_TRNS_CODE As Int32 = 0
    Public T_ST_CODE As Int32 = 0
    Public T_TY_CODE As Int32 = 0
    Public T_HASTE As String = String.Empty
    Public T_TO_PCS As Int32 = 0
    Public T_TO_QTY As Decimal = 0
    Public T_TO_QTY1 As Decimal = 0
    Public T_TO_KGS As Decimal = 0
    Public T_SUB_TOT As Decimal = 0
    Public T_NET_TOT As Decimal = 0
    Public T_ROUND_OFF As Decimal = 0
    Public T_LR_NO As String = String.Empty
    Public T_LR_DATE As String = String.Empty
    Public T_WEIGHT As Decimal = 0
    Public T_FREIGHT As Decimal = 0
    Public T_DUE_DAYS As Int32 = 0
    Public T_DUE_DATE As String = String.Empty
    Public T_STATUS As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    ''' <summary>
    ''' Slots 1 to 6 of T_PER_n and T_AMT_n are declared here, with slot 7 after T_PM_1 to T_PM_7.
    ''' Each rate and amount is stored separately, so changing a rate leaves its amount as it was.
    ''' </summary>
    Public T_PER_1 As Decimal = 0
    Public T_AMT_1 As Decimal = 0
    Public T_PER_2 As Decimal = 0
    Public T_AMT_2 As Decimal = 0
    Public T_PER_3 As Decimal = 0
    Public T_AMT_3 As Decimal = 0
    Public T_PER_4 As Decimal = 0
    Public T_AMT_4 As Decimal = 0
    Public T_PER_5 As Decimal = 0
    Public T_AMT_5 As Decimal = 0
    Public T_PER_6 As Decimal = 0
    Public T_AMT_6 As Decimal = 0
    Public T_AL_HEAD1 As String = String.Empty
    Public T_AL_HEAD2 As String = String.Empty
    Public T_SGC As String = String.Empty
    Public T_SEND_ENTNO As Int32 = 0
    Public T_T_ADD As Decimal = 0
    Public T_T_LESS As Decimal = 0
    Public T_PM_1 As String = String.Empty
    Public T_PM_2 As String = String.Empty
    Public T_PM_3 As String = String.Empty
    Public T_PM_4 As String = String.Empty
    Public T_PM_5 As String = String.Empty
    Public T_PM_6 As String = String.Empty
    Public T_PM_7 As String = String.Empty
    Public T_PER_7 As Decimal = 0
    Public T_AMT_7 As Decimal = 0
    Public T_RVRS_CHRG_YN As String = String.Empty
    Public T_RVRS_CHRG_AMT As Decimal = 0
    ' ADDED ON 21/08/2012
    Public T_EXTRA_ADDLESS As Decimal = 0
    Public T_OTH_TR_CODE As Int32 = 0
    Public T_TDS_CODE As Int32 = 0
    ''' <summary>
    ''' Each name here sits beside a code, such as T_TYPE_NAME with T_TY_CODE, and the two are
    ''' stored separately. Setting a code does not update its name.
    ''' </summary>
    Public T_BOOK_NAME As String = String.Empty
    Public T_AC_NAME As String = String.Empty
    Public T_DL_NAME As String = String.Empty
    Public T_BR_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_TRNS_NAME As String = String.Empty
    Public T_TYPE_NAME As String = String.Empty
    ''' <summary>
    ''' The SGST, CGST, IGST and CESS amounts are declared before their rates. Each is stored
    ''' independently, and no amount is computed from its rate here.
    ''' </summary>
    Public T_SGST_AMT As Decimal = 0
    Public T_CGST_AMT As Decimal = 0
    Public T_IGST_AMT As Decimal = 0
    Public T_CESS_AMT As Decimal = 0
    Public T_SGST_PER As Decimal = 0
    Public T_CGST_PER As Decimal = 0
    Public T_IGST_PER As Decimal = 0
    Public T_CESS_PER As Decimal = 0
    Public T_RD_AMT1 As Decimal = 0
    Public T_ADD_AMT1 As Decimal = 0
    Public T_ADD_AMT1_HEAD As String = String.Empty
    Public T_SL_BILLNO As String = String.Empty
    Public T_ORD_NO_NEW As String = String.Empty
    Public T_TDS_PER As Decimal = 0
    Public T_TDS_AMT As Decimal = 0
    Public T_EDU_PER As Decimal = 0
    Public T_EDU_AMT As Decimal = 0
    ''' <summary>
    ''' T_T_TDS_PER and T_T_TDS_AMT are fields distinct from T_TDS_PER and T_TDS_AMT, and nothing
    ''' here relates the two pairs.
    ''' </summary>
    Public T_T_TDS_PER As Decimal = 0
    Public T_T_TDS_AMT As Decimal = 0
    Public T_ON_TDS_AMT As Decimal = 0
    Public T_LAST_YEAR As String = String.Empty
    Public T_XX_ENTNO As Int32 = 0
    Public T_OPEN_CLOSE As String = String.Empty
    Public T_TAXABLE_AMT As Decimal = 0
    Public T_TDS_DATE As String = String.Empty
    Public T_TCS_PER As Decimal = 0
    Public T_TCS_AMT As Decimal = 0
    Public T_ITC_ELIGI As String = String.Empty
    ''' <summary>
    ''' The created and modified times are held as strings, like the dates, so their format is
    ''' whatever the caller stores.
    ''' </summary>
    Public T_CREATED_BY As String = String.Empty
    Public T_CREATED_TIME As String = String.Empty
    Public T_MODIFY_BY As String = String.Empty
    Public T_MODIFY_TIME As String = String.Empty
End Class
End Namespace
