' Text editing control for grid cells, built on NoEnterTB so Enter acts as Tab and typed letters
' become uppercase. The grid drives it through IDataGridViewEditingControl. It assigns the owning
' grid and row index, pushes string values and the cell style, and reads the text back. Every text
' change marks the control as changed and flags the current cell dirty.
Imports System.Windows.Forms
Friend Class NoEnterEditingControl
    Inherits NoEnterTB
    Implements IDataGridViewEditingControl

    Private dataGridViewControl As DataGridView
    ''' <summary>
    ''' Set to True by OnTextChanged; the grid resets it through EditingControlValueChanged.
    ''' </summary>
    Private valueIsChanged As Boolean = False
    Private rowIndexNum As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Set(ByVal value As Object)
            ' Non-string values are ignored, so the previous text stays in the box.
            If TypeOf value Is [String] Then
                Me.Text = CStr(value)
            End If
        End Set
        Get
            Return Me.Text
        End Get
    End Property

    ''' <summary>
    ''' The context is ignored, and the raw text is returned just as the property getter does.
    ''' </summary>
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    ''' <summary>
    ''' Only the font and colors are copied from the style; alignment and padding are not applied.
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.ForeColor = dataGridViewCellStyle.ForeColor
        Me.BackColor = dataGridViewCellStyle.BackColor
    End Sub

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
        Get
            Return rowIndexNum
        End Get
    End Property

    ''' <summary>
    ''' Returning True for every key keeps arrows, Home, End and similar keys inside the text box
    ''' instead of letting the grid navigate with them.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Return True
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' When selectAll is False, the caret is placed after the last character rather than
        ' selecting the text.
        If selectAll Then Me.SelectAll() Else Me.SelectionStart = Me.Text.Length
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' False tells the grid it does not need to reposition the control when the value
            ' changes.
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Set(ByVal value As DataGridView)
            dataGridViewControl = value
        End Set
        Get
            Return dataGridViewControl
        End Get
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
        Get
            Return valueIsChanged
        End Get
    End Property

    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            ' The editing panel uses this text box's own cursor.
            Return MyBase.Cursor
        End Get
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' Notify the DataGridView that the contents of the cell
        ' have changed.
        valueIsChanged = True
        ' Marking the cell dirty lets the grid pick up the typed text as the new value when
        ' editing ends.
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnTextChanged(e)
    End Sub

End Class
