' Holds size and colour records in two classes with the same layout of company path, numeric code
' and name, each starting empty or zero.
Namespace Objects
    Public Class Obj_Mst_Size
        Public T_CO_PATH As String
        Public T_SIZE_CODE As Integer
        Public T_SIZE_NAME As String


        Public Sub New()

            T_CO_PATH = String.Empty
            T_SIZE_CODE = 0
            T_SIZE_NAME = String.Empty

        End Sub

    End Class
    ''' <summary>
    ''' Same layout as Obj_Mst_Size, with colour fields.
    ''' </summary>
    Public Class Obj_Mst_Colour
        Public T_CO_PATH As String
        Public T_COLOUR_CODE As Integer
        Public T_COLOUR_NAME As String


        Public Sub New()

            T_CO_PATH = String.Empty
            T_COLOUR_CODE = 0
            T_COLOUR_NAME = String.Empty

        End Sub

    End Class
End Namespace
