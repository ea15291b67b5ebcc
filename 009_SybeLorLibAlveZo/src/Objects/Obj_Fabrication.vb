' Plain data holders for one record with T_TDS, T_SUR and T_EDU figures and for two inward
' records. Each class has only public fields with initializers and no constructors or methods, so
' callers read and write the fields directly and nothing validates or derives a value. A new
' object starts with every String set to String.Empty rather than Nothing and every number at
' zero, so an unset field looks the same as a real empty or zero value.
Namespace Objects
    Public Class Obj_T_Tds_Book
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_SRAL_NO As Integer = 0
        Public T_ENT_DATE As String = String.Empty
        Public T_AC_CODE As Integer = 0
        Public T_HD_CODE As Integer = 0
        Public T_AMOUNT As Decimal = 0.0
        ''' <summary>
        ''' The *_P and *_PER fields and the *_A and *_AMT fields are separate stored Decimals, and
        ''' nothing here derives one from another, so whoever fills the object must set each one.
        ''' </summary>
        Public T_TDS_P As Decimal = 0.0
        Public T_SUR_P As Decimal = 0.0
        Public T_EDU_P As Decimal = 0.0
        Public T_TDS_A As Decimal = 0.0
        Public T_SUR_A As Decimal = 0.0
        Public T_EDU_A As Decimal = 0.0
        Public T_TDS_PER As Decimal = 0.0
        Public T_TDS_AMT As Decimal = 0.0
        Public T_CHQ_DDNO As String = String.Empty
        ''' <summary>
        ''' Dates such as T_ENT_DATE, T_PAY_DATE and T_CRT_DT are held as String, so no date format
        ''' is enforced and any text, including empty, is accepted.
        ''' </summary>
        Public T_PAY_DATE As String = String.Empty
        Public T_BSR_CODE As String = String.Empty
        Public T_TRNS_VOU As String = String.Empty
        Public T_TAX_CD As String = String.Empty
        Public T_REMARK_1 As String = String.Empty
        Public T_CRT_DT As String = String.Empty
        Public T_XX_ENT As Integer = 0
        Public T_SP_TYPE As String = String.Empty
        Public T_NCBILL_NO As String = String.Empty
    End Class
    ''' <summary>
    ''' Shares most fields with Obj_I_Emb_Inward but has no common base with it. It carries T_Lot_No
    ''' where that class has T_VouNo, T_CVouNo and T_NcVouNo, and it lacks the created and modified
    ''' fields, so a field added to one class is not added to the other.
    ''' </summary>
    Public Class Obj_I_Digital_Inward
        Public T_Co_Path As String = String.Empty
        Public T_Ent_No As Integer = 0
        Public T_Tr_Code As Integer = 0
        Public T_Lot_No As String = String.Empty
        Public T_ChlnNo As String = String.Empty
        Public T_InwardDate As String = String.Empty
        Public T_Ac_Code As Integer = 0
        Public T_Br_Code As Integer = 0
        Public T_Item_Code As Integer = 0
        Public T_DesignNo As String = String.Empty
        Public T_ColourName As String = String.Empty
        ''' <summary>
        ''' Piece counts are Integer while T_ItCut and T_ItQty are Decimal, so a fractional piece
        ''' count cannot be stored here.
        ''' </summary>
        Public T_ItPcs As Integer = 0
        Public T_ItCut As Decimal = 0.0
        Public T_ItQty As Decimal = 0.0
        Public T_JobRate As Decimal = 0.0
        Public T_Unit_Code As Integer = 0
        ''' <summary>
        ''' T_Jobamount is a stored value and is not computed from T_ItQty or T_JobRate anywhere in
        ''' this class.
        ''' </summary>
        Public T_Jobamount As Decimal = 0.0
        Public T_Remark1 As String = String.Empty
        Public T_Remark2 As String = String.Empty
        Public T_LastYear As String = String.Empty
        Public T_Status As String = String.Empty
        Public T_XX_EntNo As Integer = 0
        Public T_XX_SrNo As Integer = 0
        ''' <summary>
        ''' Name fields are held next to the code fields without any link between them, so changing
        ''' a code here leaves the matching name as it was.
        ''' </summary>
        Public T_BookName As String = String.Empty
        Public T_PartyName As String = String.Empty
        Public T_BrokerName As String = String.Empty
        Public T_ItemName As String = String.Empty
    End Class
    Public Class Obj_I_Emb_Inward
        Public T_Co_Path As String = String.Empty
        Public T_Ent_No As Integer = 0
        Public T_Tr_Code As Integer = 0
        Public T_VouNo As Integer = 0
        Public T_CVouNo As String = String.Empty
        Public T_NcVouNo As String = String.Empty
        Public T_ChlnNo As String = String.Empty
        Public T_InwardDate As String = String.Empty
        Public T_Ac_Code As Integer = 0
        Public T_Br_Code As Integer = 0
        Public T_Item_Code As Integer = 0
        Public T_DesignNo As String = String.Empty
        Public T_ColourName As String = String.Empty
        Public T_ItPcs As Integer = 0
        Public T_ItCut As Decimal = 0.0
        Public T_ItQty As Decimal = 0.0
        Public T_JobRate As Decimal = 0.0
        Public T_Unit_Code As Integer = 0
        Public T_Jobamount As Decimal = 0.0
        Public T_Remark1 As String = String.Empty
        Public T_Remark2 As String = String.Empty
        Public T_LastYear As String = String.Empty
        Public T_Status As String = String.Empty
        Public T_XX_EntNo As Integer = 0
        Public T_XX_SrNo As Integer = 0
        Public T_BookName As String = String.Empty
        Public T_PartyName As String = String.Empty
        Public T_BrokerName As String = String.Empty
        Public T_ItemName As String = String.Empty
        ''' <summary>
        ''' Created and modified values, times included, are plain strings that are filled only by
        ''' whatever code sets them.
        ''' </summary>
        Public T_CREATED_BY As String = String.Empty
        Public T_CREATED_TIME As String = String.Empty
        Public T_MODIFY_BY As String = String.Empty
        Public T_MODIFY_TIME As String = String.Empty

    End Class
End Namespace
