' Holds one area record with its company path, numeric code and name, all starting empty or zero.
Namespace Objects
    Public Class Obj_Mst_Area
        Public T_CO_PATH As String
        Public T_AREA_CODE As Integer
        Public T_AREA_NAME As String


        Public Sub New()

            T_CO_PATH = String.Empty
            T_AREA_CODE = 0
            T_AREA_NAME = String.Empty

        End Sub

    End Class
End Namespace
