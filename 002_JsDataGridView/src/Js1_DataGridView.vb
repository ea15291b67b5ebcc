''' <summary>
''' Makes Enter act as "move to the next cell" instead of the grid's usual move down. The Enter
''' keydown is swallowed, and the cell to the right becomes current, wrapping to the next row and
''' then back to row 0. For example, with 3 columns, cell (2, 4) moves to (0, 5). If that assignment
''' throws, a Tab keystroke is sent instead.
''' </summary>
Public Class Js1_DataGridView
    Inherits DataGridView

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_CHAR As Integer = &H102

    Public Overrides Function PreProcessMessage(ByRef msg As Message) As Boolean

        Dim keyPressed As Keys = CType(msg.WParam.ToInt32() And &HFFFF, Keys)

        If (msg.Msg = WM_KEYDOWN AndAlso keyPressed = Keys.Enter AndAlso Me.CurrentCell IsNot Nothing) Then

            Dim rowIdx As Integer = Me.CurrentCell.RowIndex
            Dim cellIdx As Integer = Me.CurrentCell.ColumnIndex

            cellIdx += 1

            If cellIdx = Me.ColumnCount Then
                cellIdx = 0
                rowIdx += 1

                If rowIdx = Me.RowCount Then
                    rowIdx = 0

                End If
            End If

            Try
                Me.CurrentCell = Me.Item(cellIdx, rowIdx)
            Catch ex As Exception
                SendKeys.Send("{tab}")
            End Try

            ' "Eat" the keypress.
            Return True

        End If

        Return MyBase.PreProcessMessage(msg)

    End Function

End Class
