' After an edit ends and the grid's default Enter handling moves down one row, the selection is
' sent to the next column instead. CellEndEdit records the edited cell, and the next
' SelectionChanged consumes that record and then clears it.
Imports System.Windows.Forms
Imports System.ComponentModel
Public Class NoEnterComboBoxColumn
    Inherits DataGridView

    ''' <summary>
    ''' Holds the last edited cell until the next keyboard-driven selection change, so a move after
    ''' an edit can be told apart from other moves.
    ''' </summary>
    Private celWasEndEdit As DataGridViewCell

    Private _EnterMoveNext As Boolean = True
    <DefaultValue(True)> _
    Public Property OnEnterKeyMoveNext() As Boolean
        Get
            Return _EnterMoveNext
        End Get
        Set(ByVal value As Boolean)
            _EnterMoveNext = value
        End Set
    End Property

    Private Sub DataGridView_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Me.CellEndEdit
        celWasEndEdit = Me(e.ColumnIndex, e.RowIndex)
    End Sub

    Private Sub DataGridView_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SelectionChanged
        ' Mouse-driven selection changes are left alone, so a click is never redirected.
        If _EnterMoveNext AndAlso Control.MouseButtons = MouseButtons.None Then
            If celWasEndEdit IsNot Nothing AndAlso CurrentCell IsNot Nothing Then
                ' Redirects only when the move went exactly one row down in the same column.
                If CurrentCell.RowIndex = celWasEndEdit.RowIndex + 1 AndAlso _
                     CurrentCell.ColumnIndex = celWasEndEdit.ColumnIndex Then

                    Dim ciAt1 As Integer
                    Dim riAt1 As Integer

                    ' Example: with 4 columns, an edit at (3, 2) followed by a move to (3, 3) goes
                    ' to (0, 3), the start of the new row.
                    If celWasEndEdit.ColumnIndex < ColumnCount - 1 Then
                        ciAt1 = celWasEndEdit.ColumnIndex + 1
                        riAt1 = celWasEndEdit.RowIndex
                    Else
                        ciAt1 = 0
                        riAt1 = CurrentCell.RowIndex
                    End If
                    CurrentCell = Me(ciAt1, riAt1)
                End If
            End If
            ' Cleared even when no redirect happened, so a stale edit is never reused later.
            celWasEndEdit = Nothing
        End If
    End Sub
End Class
