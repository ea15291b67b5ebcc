' Holds one dated rate entry for an item; the date is kept as text, and every field starts empty
' or zero.
Namespace Objects
    Public Class Obj_Mst_Rate_Datewise
        Public T_CO_PATH As String
        Public T_DATE As String
        Public T_ENT_NO As Integer
        Public T_ITEM_CODE As Integer
        Public T_IT_RATE As Decimal
        Public Sub New()

            T_CO_PATH = String.Empty
            T_DATE = String.Empty
            T_ENT_NO = 0
            T_ITEM_CODE = 0
            T_IT_RATE = 0
        End Sub
    End Class
End Namespace
