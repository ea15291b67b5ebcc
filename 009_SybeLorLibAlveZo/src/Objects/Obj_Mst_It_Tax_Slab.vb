' Holds one tax slab record: a text code, name and item category, plus SGST, CGST, IGST and cess
' figures as Decimal, all starting empty or zero.
Namespace Objects
    Public Class Obj_Mst_It_Tax_Slab
        Public T_CO_PATH As String
        ''' <summary>
        ''' Unlike most codes in these objects, the slab code is text.
        ''' </summary>
        Public T_SLAB_CODE As String
        Public T_SLAB_NAME As String
        Public T_IT_CAT As String
        Public T_SGST As Decimal
        Public T_CGST As Decimal
        Public T_IGST As Decimal
        Public T_CESS As Decimal

        Sub New()
            T_CO_PATH = String.Empty
            T_SLAB_CODE = String.Empty
            T_SLAB_NAME = String.Empty
            T_IT_CAT = String.Empty
            T_SGST = 0
            T_CGST = 0
            T_IGST = 0
            T_CESS = 0
        End Sub
    End Class
End Namespace
