' Field-only holders for a production fold record and its worker detail rows. The two classes
' share T_CO_PATH and T_ENT_NO values but hold no reference to each other.
Namespace Objects
    Public Class Obj_L_Production
        Public T_CO_PATH As String = String.Empty
        Public T_Ent_No As Integer = 0
        Public T_Tr_Code As Integer = 0
        Public T_MACHINE_NO As String = String.Empty
        Public T_SERIAL_NO As Integer = 0
        Public T_BEAM_NO As Integer = 0
        Public T_TAKA_NO As Integer = 0
        Public T_FOLD_DATE As String = String.Empty
        Public T_FOLD_MTR As Decimal = 0.0
        Public T_WEIGHT As Decimal = 0.0
        Public T_DESIGN As String = String.Empty
        Public T_REMARK_1 As String = String.Empty
    End Class
    Public Class Obj_L_Production_Detail
        Public T_CO_PATH As String = String.Empty
        Public T_ENT_NO As Integer = 0
        Public T_SR_NO As Integer = 0
        Public T_WORKER_CODE As Integer = 0
        Public T_IT_QTY As Decimal = 0.0
        Public T_IT_RATE As Decimal = 0.0
        ''' <summary>
        ''' T_IT_AMT is stored beside T_IT_QTY and T_IT_RATE and is not computed from them here.
        ''' </summary>
        Public T_IT_AMT As Decimal = 0.0



    End Class
End Namespace
