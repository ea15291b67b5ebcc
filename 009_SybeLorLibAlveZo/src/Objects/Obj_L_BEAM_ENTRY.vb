' Field-only holder for one beam record covering its warp and install dates, machine, maker and
' spreader, yarn and weight figures, and produced and balance metres. It has no methods, so
' figures such as T_BAL_MTRS or T_WGT_QTY_100 are stored values, not calculations. Strings default
' to String.Empty and numbers default to zero.
Namespace Objects
    Public Class Obj_L_BEAM_ENTRY
        Public T_CO_PATH As String = String.Empty
        Public T_Ent_No As Integer = 0
        Public T_Tr_Code As Integer = 0
        ''' <summary>
        ''' T_BEAM_NO is a String here but an Integer in Obj_L_Production, so a beam number passed
        ''' between the two needs conversion. A non-numeric value cannot be carried over.
        ''' </summary>
        Public T_BEAM_NO As String = String.Empty
        Public T_WARP_DATE As String = String.Empty
        Public T_BEAM_QTY As Decimal = 0.0
        Public T_IT_QTY As Decimal = 0.0
        Public T_IT_PCS As Integer = 0
        Public T_MACHINE_NO As String = String.Empty
        Public T_SHTG_PER As Decimal = 0.0
        Public T_BEAM_POSITION As String = String.Empty
        Public T_MAKER_RATE As Decimal = 0.0
        Public T_SPREADER_RATE As Decimal = 0.0
        Public T_PRODUCE_MTRS As Decimal = 0.0
        Public T_PRODUCE_WT As Decimal = 0.0
        Public T_BAL_MTRS As Decimal = 0.0
        Public T_REMARK As String = String.Empty
        ''' <summary>
        ''' Denier, length, ends, reed, width and pick fields are Integer, so they hold whole
        ''' numbers only, while the weights and rates are Decimal.
        ''' </summary>
        Public T_DENIER As Integer = 0
        Public T_LENTH As Integer = 0
        Public T_ENDS As Integer = 0
        Public T_REED As Integer = 0
        Public T_OIL_WEIGHT As Decimal = 0.0
        Public T_B_WEIGHT As Decimal = 0.0
        Public T_WEFT_DENIER As Integer = 0
        Public T_WIDTH_INCH As Integer = 0
        Public T_PICK_INCH As Integer = 0
        Public T_WEFT_WGT As Decimal = 0.0
        Public T_WEFT_QTY As Decimal = 0.0
        Public T_WGT_TAKA As Decimal = 0.0
        Public T_WGT_QTY_100 As Decimal = 0.0
        Public T_ITEM_CODE As Integer = 0
        Public T_MAKER_CODE As Integer = 0
        Public T_SPREADER_CODE As Integer = 0
        Public T_ITEM_NAME As String = String.Empty
        Public T_MAKER_NAME As String = String.Empty
        Public T_SPREADER_NAME As String = String.Empty
        ''' <summary>
        ''' All three dates are strings, so no date format is enforced.
        ''' </summary>
        Public T_INSTALL_DATE As String = String.Empty
        Public T_SPREADER_DATE As String = String.Empty
        Public T_COMP_DATE As String = String.Empty
    End Class
End Namespace
