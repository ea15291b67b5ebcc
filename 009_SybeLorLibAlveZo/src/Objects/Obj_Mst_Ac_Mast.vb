' Holds one full account record as public fields: Integer codes, Decimal amounts and rates, and
' text for names, addresses, dates and flags. The constructor gives every field a starting value
' of empty text or zero, so a new object is a blank record. The class does no lookups or
' calculations. Each code and its matching name, such as T_ST_CODE and T_ST_NAME, is a separate
' member that the caller must keep in step.
Namespace Objects

Public Class Obj_Mst_Ac_Mast
    Public T_CO_PATH As String
    Public T_GRAC_CODE As Integer
    Public T_AC_CODE As Integer
    Public T_AC_NAME As String
    Public T_ADD_1 As String
    Public T_ADD_2 As String
    Public T_ADD_3 As String
    Public T_ST_CODE As Integer
    Public T_DIST As String
    Public T_STATE As String
    Public T_PHONE_O As String
    Public T_PHONE_R As String
    Public T_MOBILE As String
    Public T_CST_NO As String
    Public T_GST_NO As String
    Public T_PAN_NO As String
    ''' <summary>
    ''' Amounts and balances are Decimal, so adding entries such as 0.10 and 0.20 gives exactly
    ''' 0.30, without the binary rounding a Double would bring.
    ''' </summary>
    Public T_DR_AMT As Decimal
    Public T_CR_AMT As Decimal
    ''' <summary>
    ''' Each balance (T_OP_BAL, T_CL_BAL and T_AGCY_OP_BAL) has a companion text member ending in
    ''' DRCR. The number and the text are independent fields, and a fresh object holds zero with
    ''' empty text.
    ''' </summary>
    Public T_OP_BAL As Decimal
    Public T_OP_DRCR As String
    Public T_CL_BAL As Decimal
    Public T_CL_DRCR As String
    ''' <summary>
    ''' T_BOOK_YN, T_VIEW_LOG and T_CH_STATUS are Integer here, while Obj_Acg_Mast declares
    ''' T_CH_STATUS as Boolean, so copying between the two needs a conversion.
    ''' </summary>
    Public T_BOOK_YN As Integer
    Public T_BOOK_CD As Integer
    Public T_ROW_FINISH As String
    Public T_VIEW_LOG As Integer
    Public T_PAGE_NO As Integer
    Public T_CH_STATUS As Integer
    Public T_ABWML_TYPE As String
    ''' <summary>
    ''' The _PER members are Decimal, so a value such as 2.5 is held exactly; T_DUE_DAYS is the only
    ''' whole-number value in this group.
    ''' </summary>
    Public T_DHARA_PER As Decimal
    Public T_INT_PER As Decimal
    Public T_DUE_DAYS As Integer
    Public T_MIN_LVL As Decimal
    Public T_MAX_LVL As Decimal
    Public T_BR_CODE As Integer
    Public T_TRNS_CODE As Integer
    Public T_CAPITAL As Decimal
    Public T_MN_UND As String
    Public T_MN_CODE As Integer
    Public T_HEAD1 As String
    Public T_HEAD2 As String
    Public T_HEAD3 As String
    Public T_INCLUD_TAX As String
    Public T_DTL_SMRY As String
    Public T_TAX_RETAIL As String
    Public T_FADD_1 As String
    Public T_FADD_2 As String
    Public T_FST_NAME As String
    Public T_FDIST As String
    Public T_FSTATE As String
    Public T_FPHONE As String
    Public T_FMOBILE As String
    Public T_EMAIL As String
    Public T_WEBSITE As String
    Public T_TT_SALE As Decimal
    Public T_TDS_PER As Decimal
    Public T_EDU_PER As Decimal
    Public T_SUR_PER As Decimal
    Public T_ADD_PER As Decimal
    Public T_AC_ID As String
    Public T_TIK_UN As Integer
    Public T_AC_ALIAS As String
    Public T_IDX_CD As Integer
    Public T_CONTACT_PERSON As String
    Public T_AC_BANK_1 As String
    Public T_AC_BANK_2 As String
    Public T_AC_NO_1 As String
    Public T_AC_NO_2 As String
    Public T_BRK_COMMI As Decimal
    Public T_STATE_CODE As Integer
    Public T_NW_GST_NO As String
    Public T_TY_CODE As Integer
    Public T_TCS_PER As Decimal
    ''' <summary>
    ''' T_CREATE_DATE is text rather than a Date, so date arithmetic or sorting on it needs parsing
    ''' first.
    ''' </summary>
    Public T_CREATE_DATE As String
    Public T_CO_CODE As Integer
    Public T_SALESMN_CODE As Integer
    Public T_AREA_CODE As Integer
    Public T_E_COMM As Integer
    Public T_AGCY_OP_BAL As Decimal
    Public T_AGCY_OP_DRCR As String
    Public T_AC_STATUS As String
    Public T_AC_STATUS_NOTE As String
    Public T_REMARK_1 As String
    Public T_HSN_CODE As String
    Public T_MSME_NO As String
    Public T_MSME_TYPE As String

    ''' <summary>
    ''' The text members from here down share prefixes with Integer codes declared above, for
    ''' example T_ST_NAME with T_ST_CODE and T_TRNS_NAME with T_TRNS_CODE. Nothing in the class
    ''' derives one from the other, so both must be set.
    ''' </summary>
    Public T_GRAC_HEAD As String
    Public T_ST_NAME As String
    Public T_TRNS_NAME As String
    Public T_BROKER_NAME As String
    Public T_MN_NAME As String
    Public T_BOOK As String

    Public T_ADHAR_NO As String
    Public T_TY_NAME As String
    Public T_EWAY_PASS As String
    Public T_SALESMN_NAME As String
    Public T_AREA_NAME As String
    Sub New()
        T_CO_PATH = String.Empty
        T_GRAC_CODE = 0
        T_AC_CODE = 0
        T_AC_NAME = String.Empty
        T_ADD_1 = String.Empty
        T_ADD_2 = String.Empty
        T_ADD_3 = String.Empty
        T_ST_CODE = 0
        T_DIST = String.Empty
        T_STATE = String.Empty
        T_PHONE_O = String.Empty
        T_PHONE_R = String.Empty
        T_MOBILE = String.Empty
        T_CST_NO = String.Empty
        T_GST_NO = String.Empty
        T_PAN_NO = String.Empty
        T_DR_AMT = 0.00
        T_CR_AMT = 0.00
        T_OP_BAL = 0.00
        T_OP_DRCR = String.Empty
        T_CL_BAL = 0.00
        T_CL_DRCR = String.Empty
        T_BOOK_YN = 0
        T_BOOK_CD = 0
        T_ROW_FINISH = String.Empty
        T_VIEW_LOG = 0
        T_PAGE_NO = 0
        T_CH_STATUS = 0
        T_ABWML_TYPE = String.Empty
        T_DHARA_PER = 0.00
        T_INT_PER = 0.00
        T_DUE_DAYS = 0
        T_MIN_LVL = 0.00
        T_MAX_LVL = 0.00
        T_BR_CODE = 0
        T_TRNS_CODE = 0
        T_CAPITAL = 0.00
        T_MN_UND = String.Empty
        T_MN_CODE = 0
        T_HEAD1 = String.Empty
        T_HEAD2 = String.Empty
        T_HEAD3 = String.Empty
        T_INCLUD_TAX = String.Empty
        T_DTL_SMRY = String.Empty
        T_TAX_RETAIL = String.Empty
        T_FADD_1 = String.Empty
        T_FADD_2 = String.Empty
        T_FST_NAME = String.Empty
        T_FDIST = String.Empty
        T_FSTATE = String.Empty
        T_FPHONE = String.Empty
        T_FMOBILE = String.Empty
        T_EMAIL = String.Empty
        T_WEBSITE = String.Empty
        T_TT_SALE = 0.00
        T_TDS_PER = 0.00
        T_EDU_PER = 0.00
        T_SUR_PER = 0.00
        T_ADD_PER = 0.00
        T_AC_ID = String.Empty
        T_TIK_UN = 0
        T_AC_ALIAS = String.Empty
        T_IDX_CD = 0
        T_CONTACT_PERSON = String.Empty
        T_STATE_CODE = 0
        T_NW_GST_NO = String.Empty
        T_TY_CODE = 0
        T_TCS_PER = 0.00
        T_CREATE_DATE = String.Empty
        T_CO_CODE = 0
        T_SALESMN_CODE = 0
        T_AREA_CODE = 0
        T_E_COMM = 0
        T_AGCY_OP_BAL = 0.00
        T_AGCY_OP_DRCR = String.Empty
        T_AC_STATUS = String.Empty
        T_AC_STATUS_NOTE = String.Empty
        T_REMARK_1 = String.Empty
        T_HSN_CODE = String.Empty
        T_MSME_NO = String.Empty
        T_MSME_TYPE = String.Empty

        T_GRAC_HEAD = String.Empty
        T_ST_NAME = String.Empty
        T_TRNS_NAME = String.Empty
        T_BROKER_NAME = String.Empty
        T_MN_NAME = String.Empty
        T_BOOK = String.Empty

        ' T_AC_BANK_1, T_AC_BANK_2, T_AC_NO_1, T_AC_NO_2 and T_BRK_COMMI are set here, away from
        ' their declared position. Any String field added to the class needs its own line in this
        ' constructor, or it starts as Nothing instead of empty text.
        T_AC_BANK_1 = String.Empty
        T_AC_BANK_2 = String.Empty
        T_AC_NO_1 = String.Empty
        T_AC_NO_2 = String.Empty
        T_BRK_COMMI = 0.00

        T_ADHAR_NO = String.Empty

        T_TY_NAME = String.Empty
        T_EWAY_PASS = String.Empty
        T_SALESMN_NAME = String.Empty
        T_AREA_NAME = String.Empty

    End Sub
End Class
End Namespace
