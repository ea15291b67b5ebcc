' Field-only classes for cut, job issue and receipt, mill and challan detail records. None of
' these classes references another. A pairing such as Obj_I_Cut_Main with Obj_I_Cut_Detail, or
' Obj_I_Mill_Dt with its header, can only be made by matching values that both classes carry, such
' as T_CO_PATH and T_ENT_NO. Every field is public with a default of String.Empty or zero. No
' totals, balances or amounts are calculated here, so each value is exactly what the caller
' stored.
Namespace Objects
    ''' <summary>
    ''' Each detail row is identified within its entry by T_SR_NO beside T_ENT_NO. Nothing here
    ''' stops two rows from sharing the same pair.
    ''' </summary>
    Public Class Obj_I_Cut_Detail
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_SR_NO As Integer = 0
        Public T_FLT_CODE As Integer = 0
        Public T_ITEM_CODE As Integer = 0
        Public T_IT_CUT As Decimal = 0.0
        Public T_IT_PCS As Integer = 0
        Public T_IT_QTY As Decimal = 0.0
    End Class

    ''' <summary>
    ''' T_TO_PCS and T_TO_QTY are stored totals. They are not summed from any Obj_I_Cut_Detail rows,
    ''' so they stay as set even when the rows change.
    ''' </summary>
    Public Class Obj_I_Cut_Main
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_FLT_CODE As Integer = 0
        Public T_SRAL_NO As Integer = 0
        Public T_ENT_DATE As String = String.Empty
        Public T_AC_CODE As Integer = 0
        Public T_LOT_NO As String = String.Empty
        Public T_TO_PCS As Integer = 0
        Public T_TO_QTY As Decimal = 0.0
        Public T_REMARK_1 As String = String.Empty
        Public T_REMARK_2 As String = String.Empty
        Public T_GP_CODE As Integer = 0
        Public T_J_NAME As String = String.Empty
        Public T_GP_ITEM As String = String.Empty
        Public T_NCBILL_NO As String = String.Empty
        Public T_SR_NO As Integer = 0
        ''' <summary>
        ''' T_CUT_AC_CODE and T_CUT_AC_NAME are independent fields, and setting one does not update
        ''' the other.
        ''' </summary>
        Public T_CUT_AC_CODE As Integer = 0
        Public T_CUT_AC_NAME As String = String.Empty

    End Class

    ''' <summary>
    ''' Has many fields in common with Obj_I_Tran_Inv_Proc_Issue, including the challan, pending and
    ''' balance fields, but has no shared base type. A change to that field set has to be made in
    ''' both classes.
    ''' </summary>
    Public Class Obj_I_Job_Issue
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_TR_CODE As Integer = 0
        Public T_RE_FINISH As String = String.Empty
        ''' <summary>
        ''' T_CHLN_NO is an Integer and T_CCHLN_NO and T_NCCHLN_NO are strings, so only the string
        ''' forms can hold non-numeric challan text.
        ''' </summary>
        Public T_CHLN_NO As Integer = 0
        Public T_CCHLN_NO As String = String.Empty
        Public T_NCCHLN_NO As String = String.Empty
        Public T_CHLN_DATE As String = String.Empty
        Public T_AC_CODE As Integer = 0
        Public T_PU_CODE As Integer = 0
        Public T_ITEM_CODE As Integer = 0
        Public T_ISS_PCS As Integer = 0
        Public T_ISS_QTY As Decimal = 0.0
        Public T_PU_RATE As Decimal = 0.0
        Public T_PU_AMOUNT As Decimal = 0.0
        Public T_LOT_NO As String = String.Empty
        Public T_REMARK_1 As String = String.Empty
        Public T_REMARK_2 As String = String.Empty
        Public T_REMARK_3 As String = String.Empty
        Public T_REMARK_B As String = String.Empty
        Public T_PU_BILLNO As String = String.Empty
        Public T_PU_ENTNO As Integer = 0
        Public T_PENDING As String = String.Empty
        Public T_LAST_YEAR As String = String.Empty
        Public T_REC_PCS As Integer = 0
        Public T_REC_QTY As Decimal = 0.0
        ''' <summary>
        ''' T_BAL_PCS, T_BAL_QTY and T_BAL_KGS are stored like the issue and receive fields and are
        ''' not computed from them. A caller that changes T_ISS_* or T_REC_* must set these as well.
        ''' </summary>
        Public T_BAL_PCS As Integer = 0
        Public T_BAL_QTY As Decimal = 0.0
        Public T_FLT_CODE As Integer = 0
        Public T_JOB_RATE As Decimal = 0.0
        Public T_BR_CODE As Integer = 0
        Public T_JOB_CARDNO As String = String.Empty
        Public T_HSN_CODE As String = String.Empty
        Public T_ISS_KGS As Decimal = 0.0
        Public T_REC_KGS As Decimal = 0.0
        Public T_BAL_KGS As Decimal = 0.0
        Public T_REF_NO As String = String.Empty
        Public T_InwardLinkNo As String = String.Empty
        ''' <summary>
        ''' Unlike the other string fields, this one is declared String but initialized with the
        ''' Integer 0. A new object therefore holds the text "0" instead of an empty string, and an
        ''' emptiness check on a fresh object returns false.
        ''' </summary>
        Public T_PU_SRAL_NO As String = 0
        Public T_LR_NO As String = String.Empty
        Public T_BALE_NO As String = String.Empty
        Public T_TRNS_CODE As Integer = 0
        ''' <summary>
        ''' Display names sit next to their codes (T_AC_CODE, T_PU_CODE, T_ITEM_CODE, T_BR_CODE,
        ''' T_TRNS_CODE), and nothing here keeps each pair in agreement.
        ''' </summary>
        Public T_AC_NAME As String = String.Empty
        Public T_PU_NAME As String = String.Empty
        Public T_ITEM_NAME As String = String.Empty
        Public T_BR_NAME As String = String.Empty
        Public T_TRNS_NAME As String = String.Empty
        Public T_XX_ENTNO As Integer = 0
        Public T_IT_CUT As Decimal = 0.0
        Public T_NO_SR As Integer = 0
        Public T_JOB_NUM As Integer = 0
        ''' <summary>
        ''' Audit values are plain strings, so no time format or ordering is enforced.
        ''' </summary>
        Public T_CREATED_BY As String = String.Empty
        Public T_CREATED_TIME As String = String.Empty
        Public T_MODIFY_BY As String = String.Empty
        Public T_MODIFY_TIME As String = String.Empty
    End Class

    ''' <summary>
    ''' Line rows keyed by T_ENT_NO and T_SR_NO. Sent, received, short, plain and cons quantities
    ''' are all separate Decimals, and the matching piece counts are Integers.
    ''' </summary>
    Public Class Obj_I_Job_It
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_SR_NO As Integer = 0
        Public T_TR_CODE As Integer = 0
        Public T_SRAL_NO As Integer = 0
        Public T_ITEM_CODE As Integer = 0
        Public T_IT_PCS As Integer = 0
        Public T_SND_QTY As Decimal = 0.0
        Public T_SND_QTY_TP As Decimal = 0.0
        Public T_REC_QTY As Decimal = 0.0
        Public T_SH_TG As Decimal = 0.0
        Public T_IT_RATE As Decimal = 0.0
        ''' <summary>
        ''' T_IT_AMOUNT is stored and is not derived from T_IT_RATE, T_RATE_PER or any quantity
        ''' here.
        ''' </summary>
        Public T_IT_AMOUNT As Decimal = 0.0
        Public T_CP As String = String.Empty
        Public T_GP_CODE As Integer = 0
        Public T_GP_CUT As Decimal = 0.0
        Public T_GP_PCS As Integer = 0
        Public T_GP_TP As Integer = 0
        Public T_LOTNO As String = String.Empty
        Public T_SGC As String = String.Empty
        Public T_SND_ENTNO As Integer = 0
        Public T_FLT_CODE As Integer = 0
        Public T_RATE_PER As Decimal = 0.0
        ''' <summary>
        ''' Short, plain and cons figures are separate fields, so nothing checks that they add up to
        ''' T_SND_QTY or T_REC_QTY.
        ''' </summary>
        Public T_SHORT_PCS As Integer = 0
        Public T_SHORT_QTY As Decimal = 0.0
        Public T_PLAIN_PCS As Integer = 0
        Public T_PLAIN_QTY As Decimal = 0.0
        Public T_CONS_PCS As Integer = 0
        Public T_CONS_QTY As Decimal = 0.0
        Public T_CUT_PEND As String = String.Empty
    End Class

    ''' <summary>
    ''' Bill-level figures are stored as given, with no calculation between them.
    ''' </summary>
    Public Class Obj_I_Job_Rec
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_TR_CODE As Integer = 0
        Public T_SRAL_NO As Integer = 0
        Public T_NCBILL_NO As String = String.Empty
        Public T_BILL_DATE As String = String.Empty
        Public T_AC_CODE As Integer = 0
        Public T_TO_PCS As Integer = 0
        Public T_TO_SND_QTY As Decimal = 0.0
        Public T_TO_REC_QTY As Decimal = 0.0
        Public T_SUB_TOT As Decimal = 0.0
        ''' <summary>
        ''' T_SUB_TOT, T_NET_TOT and T_ROUND_OFF are stored separately and no code here derives one
        ''' from another.
        ''' </summary>
        Public T_NET_TOT As Decimal = 0.0
        Public T_ROUND_OFF As Decimal = 0.0
        ''' <summary>
        ''' Each *_PER field is paired with an *_AMT field, and both are set by the caller.
        ''' </summary>
        Public T_PER_1 As Decimal = 0.0
        Public T_AMT_1 As Decimal = 0.0
        Public T_PER_2 As Decimal = 0.0
        Public T_AMT_2 As Decimal = 0.0
        Public T_TDS_PER As Decimal = 0.0
        Public T_TDS_AMT As Decimal = 0.0
        Public T_EDU_PER As Decimal = 0.0
        Public T_EDU_AMT As Decimal = 0.0
        Public T_REMARK_1 As String = String.Empty
        Public T_REMARK_2 As String = String.Empty
        Public T_ADD_CB As Decimal = 0.0
        Public T_SGC As String = String.Empty
        Public T_FLT_CODE As Integer = 0
        Public T_BR_CODE As Integer = 0
    End Class
    ''' <summary>
    ''' Issue detail row keyed by T_ENT_NO and T_NO_SR, with its own pieces, quantity, kilograms and
    ''' T_DTL_PU_RATE.
    ''' </summary>
    Public Class Obj_I_Mill_Ch_Dtl
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_NO_SR As Integer = 0
        Public T_ISS_DTL_PCS As Integer = 0
        Public T_ISS_DTL_QTY As Decimal = 0.0
        Public T_ISS_DTL_KGS As Decimal = 0.0
        Public T_DTL_PU_RATE As Decimal = 0.0
        Public T_XX_ENTNO As Integer = 0
    End Class
    ''' <summary>
    ''' Holds one T_QTY per T_ENT_NO, T_TR_CODE, T_SR_NO and T_NO_SR combination. Uniqueness of that
    ''' combination is not enforced here.
    ''' </summary>
    Public Class Obj_I_Slch_Dt
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_TR_CODE As Integer = 0
        Public T_SR_NO As Integer = 0
        Public T_NO_SR As Integer = 0
        Public T_QTY As Decimal = 0.0
        Public T_REMARK_1 As String = String.Empty
    End Class
    ''' <summary>
    ''' Carries T_FINISH_CODE and T_FINISH_ITEM in addition to T_ITEM_CODE and T_ITEM_NAME, so both
    ''' a source item and a finish item can be recorded on one issue.
    ''' </summary>
    Public Class Obj_I_Tran_Inv_Proc_Issue
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_TR_CODE As Integer = 0
        Public T_RE_FINISH As String = String.Empty
        Public T_CHLN_NO As Integer = 0
        Public T_CCHLN_NO As String = String.Empty
        Public T_NCCHLN_NO As String = String.Empty
        Public T_CHLN_DATE As String = String.Empty
        Public T_AC_CODE As Integer = 0
        Public T_PU_CODE As Integer = 0
        Public T_ITEM_CODE As Integer = 0
        Public T_FINISH_CODE As Integer = 0
        Public T_ISS_PCS As Integer = 0
        Public T_ISS_QTY As Decimal = 0.0
        Public T_PU_RATE As Decimal = 0.0
        Public T_PU_AMOUNT As Decimal = 0.0
        Public T_LOT_NO As String = String.Empty
        Public T_REMARK_1 As String = String.Empty
        Public T_REMARK_2 As String = String.Empty
        Public T_PU_BILLNO As String = String.Empty
        Public T_PU_ENTNO As Integer = 0
        Public T_PENDING As String = String.Empty
        Public T_LAST_YEAR As String = String.Empty
        Public T_REC_PCS As Integer = 0
        Public T_REC_QTY As Decimal = 0.0
        Public T_BAL_PCS As Integer = 0
        Public T_BAL_QTY As Decimal = 0.0
        Public T_FLT_CODE As Integer = 0
        Public T_AC_NAME As String = String.Empty
        Public T_PU_NAME As String = String.Empty
        Public T_ITEM_NAME As String = String.Empty
        Public T_FINISH_ITEM As String = String.Empty
        Public T_XX_ENTNO As Integer = 0
        ''' <summary>
        ''' T_SINGLE_MULTI is free text, so no set of allowed values is checked here.
        ''' </summary>
        Public T_SINGLE_MULTI As String = String.Empty
        Public T_ISS_KGS As Decimal = 0.0
        Public T_REC_KGS As Decimal = 0.0
        Public T_BAL_KGS As Decimal = 0.0
        Public T_MASTER_NAME As String = String.Empty
        Public T_TRANSPORT As String = String.Empty
        Public T_LR_NO As String = String.Empty
        Public T_MARKA_NO As String = String.Empty
        Public T_JOB_RATE As Decimal = 0.0
        ''' <summary>
        ''' T_RF_SRAL_NO and T_RF_SR_NO are plain integers and T_LINK_MIT_UNQ_ID is a string, and
        ''' none of them is checked against another record here.
        ''' </summary>
        Public T_RF_SRAL_NO As Integer = 0
        Public T_RF_SR_NO As Integer = 0
        Public T_LINK_MIT_UNQ_ID As String = String.Empty
        Public T_JOB_NUM As Integer = 0
        Public T_BR_CODE As Integer = 0
        Public T_BR_NAME As String = String.Empty
        Public T_CREATED_BY As String = String.Empty
        Public T_CREATED_TIME As String = String.Empty
        Public T_MODIFY_BY As String = String.Empty
        Public T_MODIFY_TIME As String = String.Empty

    End Class
    ''' <summary>
    ''' Minimal row with only pieces and quantity under T_ENT_NO and T_SR_NO.
    ''' </summary>
    Public Class Obj_I_Mill_Dt
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_SR_NO As Integer = 0
        Public T_IT_PCS As Integer = 0
        Public T_IT_QTY As Decimal = 0.0
    End Class
End Namespace
