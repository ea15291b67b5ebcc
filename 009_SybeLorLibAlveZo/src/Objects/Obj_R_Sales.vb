' Carries one sales entry header: book and entry type, entry and bill numbers, several
' account-type codes, piece, quantity and weight totals, and the add, less, TDS, GST, taxable and
' TCS amounts. T_NCBILL_NO, T_NCCHLN_NO, T_LR_NO and T_BILL_DATE are held as text.
Namespace Objects
    Public Class Obj_R_Sales

        Public T_UNQ_ENTNO As Integer
        Public T_BOOK As String
        Public T_ENTRY_TYPE As String
        Public T_CO_PATH As String
        Public T_ENT_NO As Integer
        Public T_TR_CODE As Integer
        Public T_NCBILL_NO As String
        Public T_BILL_DATE As String
        Public T_SRAL_NO As Integer
        Public T_NCCHLN_NO As String
        Public T_DL_CODE As Integer
        Public T_AC_CODE As Integer
        Public T_BR_CODE As Integer
        Public T_TRNS_CODE As Integer
        Public T_ST_CODE As Integer
        Public T_TY_CODE As Integer
        Public T_HASTE As String
        Public T_TO_PCS As Integer
        Public T_TO_QTY As Decimal
        Public T_TO_KGS As Decimal

        ''' <summary>
        ''' Totals, amounts and the GST percentage are Decimal, so sums avoid binary floating-point
        ''' rounding.
        ''' </summary>
        Public T_NET_TOT As Decimal
        Public T_LR_NO As String
        Public T_T_ADD As Decimal
        Public T_T_LESS As Decimal
        Public T_ON_TDS_AMT As Decimal
        Public T_T_TDS_AMT As Decimal

        Public T_SGST_AMT As Decimal
        Public T_CGST_AMT As Decimal
        Public T_IGST_AMT As Decimal
        Public T_TOT_GST_PER As Decimal
        Public T_TAXABLE_AMT As Decimal
        Public T_TCS_AMT As Decimal


        ''' <summary>
        ''' All thirty-two fields get an explicit starting value, so the strings begin as
        ''' String.Empty rather than Nothing.
        ''' </summary>
        Public Sub New()
            T_UNQ_ENTNO = 0
            T_BOOK = String.Empty
            T_ENTRY_TYPE = String.Empty
            T_CO_PATH = String.Empty
            T_ENT_NO = 0
            T_TR_CODE = 0
            T_NCBILL_NO = String.Empty
            T_BILL_DATE = String.Empty
            T_SRAL_NO = 0
            T_NCCHLN_NO = String.Empty
            T_DL_CODE = 0
            T_AC_CODE = 0
            T_BR_CODE = 0
            T_TRNS_CODE = 0
            T_ST_CODE = 0
            T_TY_CODE = 0
            T_HASTE = String.Empty
            T_TO_PCS = 0
            T_TO_QTY = 0
            T_TO_KGS = 0
            T_NET_TOT = 0
            T_LR_NO = String.Empty
            T_T_ADD = 0
            T_T_LESS = 0
            T_ON_TDS_AMT = 0
            T_T_TDS_AMT = 0
            T_SGST_AMT = 0
            T_CGST_AMT = 0
            T_IGST_AMT = 0
            T_TOT_GST_PER = 0
            T_TAXABLE_AMT = 0
            T_TCS_AMT = 0
        End Sub

    End Class

End Namespace
