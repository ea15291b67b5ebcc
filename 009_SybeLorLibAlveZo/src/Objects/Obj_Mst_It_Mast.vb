Namespace Objects

''' <summary>
''' Holds an item with opening and closing pieces, quantity and value in several sets (plain, G_, M_
''' and J_). Pieces are Integer, while quantity, rate and value are Decimal.
''' </summary>
Public Class Obj_Mst_It_Mast
    ''' <summary>
    ''' Every field is public with no property logic or checks, so callers may read and write them
    ''' in any order, and values come back exactly as they were assigned.
    ''' </summary>
    Public T_CO_PATH As String
    Public T_GRIT_CODE As Integer
    Public T_CHR_CODE As String
    Public T_ITEM_CODE As Integer
    Public T_ITEM_NAME As String
    Public T_UNIT_CODE As Integer
    Public T_CUT As Decimal
    Public T_FOLD As Integer
    Public T_MIN_LEVEL As Decimal
    Public T_MAX_LEVEL As Decimal
    ''' <summary>
    ''' Opening and closing figures are stored side by side, and nothing here derives one from the
    ''' other, so any link between them is kept by the code that sets them.
    ''' </summary>
    Public T_OP_PCS As Integer
    Public T_OP_QTY As Decimal
    Public T_OP_VAL As Decimal
    Public T_CL_PCS As Integer
    Public T_CL_QTY As Decimal
    Public T_CL_VAL As Decimal
    Public T_SL_RATE As Decimal
    Public T_MRP As Decimal
    Public T_PU_RATE As Decimal
    Public T_VIEW_LOG As Integer
    ''' <summary>
    ''' The G_, M_ and J_ sets each carry an opening rate but no closing rate; the plain set's
    ''' opening rate is T_OP_RATE, which is declared further down rather than here.
    ''' </summary>
    Public T_G_OP_PCS As Integer
    Public T_G_OP_QTY As Decimal
    Public T_G_OP_RATE As Decimal
    Public T_G_OP_VAL As Decimal
    Public T_G_CL_PCS As Integer
    Public T_G_CL_QTY As Decimal
    Public T_G_CL_VAL As Decimal
    Public T_M_OP_PCS As Integer
    Public T_M_OP_QTY As Decimal
    Public T_M_OP_RATE As Decimal
    Public T_M_OP_VAL As Decimal
    Public T_M_CL_PCS As Integer
    Public T_M_CL_QTY As Decimal
    Public T_M_CL_VAL As Decimal
    Public T_NEGATIVE As Boolean
    Public T_HSN_CODE As String
    Public T_TAX_RATE As Decimal
    Public T_TAX_RATE1 As Decimal
    ''' <summary>
    ''' Kilogram weights exist for the openings of the plain, G_ and M_ sets (T_OP_KGS, T_G_OP_KGS,
    ''' T_M_OP_KGS), but the J_ set has no such field.
    ''' </summary>
    Public T_OP_KGS As Decimal
    Public T_GRIT_NAME As String
    Public T_UNIT_NAME As String
    Public T_J_OP_PCS As Integer
    Public T_J_OP_QTY As Decimal
    Public T_J_OP_RATE As Decimal
    Public T_J_OP_VAL As Decimal
    Public T_J_CL_PCS As Integer
    Public T_J_CL_QTY As Decimal
    Public T_J_CL_VAL As Decimal
    Public T_RATE_PER1 As Decimal
    Public T_RATE_PER2 As Decimal
    Public T_RATE_PER3 As Decimal
    Public T_IT_REMARK_1 As String
    Public T_IT_REMARK_2 As String
    Public T_IT_REMARK_3 As String
    Public T_IT_VALUE_1 As Decimal
    Public T_IT_VALUE_2 As Decimal
    Public T_IT_VALUE_3 As Decimal
    ''' <summary>
    ''' T_IT_TOT_VALUE is not computed from the three values. With values 10, 20 and 30 it stays at
    ''' whatever was last assigned, which is zero after construction, not 60.
    ''' </summary>
    Public T_IT_TOT_VALUE As Decimal
    Public T_OP_RATE As Decimal
    Public T_G_OP_KGS As Decimal
    Public T_M_OP_KGS As Decimal
    Public T_IT_CD As Integer
    ''' <summary>
    ''' The GST percentages are text, while T_TAX_RATE and T_TAX_RATE1 are Decimal. Convert them
    ''' before doing any arithmetic.
    ''' </summary>
    Public T_GST_PER As String
    Public T_EWAY_PROD_NAME As String
    Public T_EWAY_PROD_DESC As String
    Public T_RATE_PROFIT As Decimal
    Public T_SHOW_ALLFORM As String
    Public T_IT_BUNDLE As Integer
    Public T_JOB_RATE As Decimal
    Public T_GST_2ND_PER As String
    ''' <summary>
    ''' The numeric and Boolean fields would start at zero and False anyway. The assignments that
    ''' change the starting state are the String ones, which get String.Empty (or "0") instead of
    ''' Nothing, so they can be read without a null check.
    ''' </summary>
    Sub New()

        T_CO_PATH = String.Empty
        T_GRIT_CODE = 0
        T_CHR_CODE = String.Empty
        T_ITEM_CODE = 0
        T_ITEM_NAME = String.Empty
        T_UNIT_CODE = 0
        T_CUT = 0.00
        T_FOLD = 0
        T_MIN_LEVEL = 0.00
        T_MAX_LEVEL = 0.00
        T_OP_PCS = 0
        T_OP_QTY = 0.00
        T_OP_VAL = 0.00
        T_CL_PCS = 0
        T_CL_QTY = 0.00
        T_CL_VAL = 0.00
        T_SL_RATE = 0.00
        T_MRP = 0.00
        T_PU_RATE = 0.00
        T_VIEW_LOG = 0
        T_G_OP_PCS = 0
        T_G_OP_QTY = 0.00
        T_G_OP_RATE = 0.00
        T_G_OP_VAL = 0.00
        T_G_CL_PCS = 0
        T_G_CL_QTY = 0.00
        T_G_CL_VAL = 0.00
        T_M_OP_PCS = 0
        T_M_OP_QTY = 0.00
        T_M_OP_RATE = 0.00
        ' 0.0 converts to Decimal zero, the same as 0.00.
        T_M_OP_VAL = 0.0
        T_M_CL_PCS = 0
        T_M_CL_QTY = 0.00
        T_M_CL_VAL = 0.00
        T_J_OP_PCS = 0
        T_J_OP_QTY = 0.00
        T_J_OP_RATE = 0.00
        T_J_OP_VAL = 0.00
        T_J_CL_PCS = 0
        T_J_CL_QTY = 0.00
        T_J_CL_VAL = 0.00
        T_NEGATIVE = False
        T_HSN_CODE = String.Empty
        ' Both tax rates start at zero, so arithmetic on them before they are loaded gives zero
        ' tax rather than an error.
        T_TAX_RATE = 0.00
        T_TAX_RATE1 = 0.00
        T_OP_KGS = 0.00
        T_GRIT_NAME = String.Empty
        T_UNIT_NAME = String.Empty
        T_RATE_PER1 = 0.00
        T_RATE_PER2 = 0.00
        T_RATE_PER3 = 0.00
        T_IT_REMARK_1 = String.Empty
        T_IT_REMARK_2 = String.Empty
        T_IT_REMARK_3 = String.Empty
        T_IT_VALUE_1 = 0.00
        T_IT_VALUE_2 = 0.00
        T_IT_VALUE_3 = 0.00
        T_IT_TOT_VALUE = 0.00
        T_OP_RATE = 0.00
        T_G_OP_KGS = 0.00
        T_M_OP_KGS = 0.00
        T_IT_CD = 0
        T_GST_PER = String.Empty
        T_EWAY_PROD_NAME = String.Empty
        T_EWAY_PROD_DESC = String.Empty
        ' The integer literal 0 widens to Decimal zero, so this matches the 0.00 used for the
        ' other Decimal fields.
        T_RATE_PROFIT = 0
        ' The integer 0 converts to the text "0", so this String field does not start as
        ' String.Empty like the others.
        T_SHOW_ALLFORM = 0
        T_IT_BUNDLE = 0
        T_JOB_RATE = 0.00
        ' Like T_GST_PER, this percentage starts empty, so converting it to a number before it is
        ' set fails unless the empty case is handled first.
        T_GST_2ND_PER = String.Empty
    End Sub
End Class
End Namespace
