''' <summary>
''' Grid column whose cell template must be a NoEnterCell or a subclass of it. Setting any other
''' cell type throws InvalidCastException, while Nothing passes the check.
''' </summary>
Public Class NoEnterColumn
    Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New(New NoEnterCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If value IsNot Nothing AndAlso Not GetType(NoEnterCell).IsAssignableFrom(value.[GetType]()) Then
                Throw New InvalidCastException("Must be a NoEnterCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class
