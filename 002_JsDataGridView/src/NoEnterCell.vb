''' <summary>
''' Cell of a NoEnterColumn: shows its value as text and is edited in a NoEnterEditingControl.
''' </summary>
Public Class NoEnterCell
    Inherits DataGridViewTextBoxCell

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(NoEnterEditingControl)
        End Get
    End Property

    ''' <summary>
    ''' The base is not called: under Mono it puts its own text box editor in place of this one.
    ''' The grid is set on the editor before its text, since Mono sets it only after this call.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        Dim ctl As NoEnterEditingControl = CType(Me.DataGridView.EditingControl, NoEnterEditingControl)
        ctl.EditingControlDataGridView = Me.DataGridView
        ctl.Text = CStr(initialFormattedValue)
    End Sub
End Class
