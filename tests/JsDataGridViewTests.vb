Imports Js_DataGridView

Public Class JsDataGridViewTests
    ''' <summary>A grid of two columns and two empty rows, as a form lays it out.</summary>
    Private Function TwoByTwo(Of T As DataGridView)(g As T, ParamArray cols As DataGridViewColumn()) As T
        ' With user-added rows off, the grid holds exactly the two rows added below and no
        ' trailing new-row line, so row 1 is the last row and Enter there can only wrap.
        g.AllowUserToAddRows = False
        ' With no columns given, two plain text columns are made; given columns are added as they
        ' are, so the grid has as many columns as were passed.
        If cols.Length = 0 Then g.ColumnCount = 2 Else g.Columns.AddRange(cols)
        ' Rows.Add with a count adds that many empty rows in one call.
        g.Rows.Add(2)
        Return g
    End Function

    ''' <summary>
    ''' Reads the current cell as (column, row), so Point(1, 0) means the second column of the first
    ''' row; it needs a current cell and fails when there is none.
    ''' </summary>
    Private Shared Function At(g As DataGridView) As Point
        Return New Point(g.CurrentCell.ColumnIndex, g.CurrentCell.RowIndex)
    End Function

    <Fact>
    Public Sub EnterOnTheGridMovesAcrossThenToTheNextRow()
        ' Starting at (0, 0), one Enter goes to the next column, and the next Enter, from the last
        ' column, goes to column 0 of the next row.
        Dim g = TwoByTwo(New Js1_DataGridView())
        Using f = ShowForm(g)
            Focus(g)
            Press(f, Keys.Enter)
            Assert.Equal(New Point(1, 0), At(g))
            Press(f, Keys.Enter)
            Assert.Equal(New Point(0, 1), At(g))
            ' With no current cell, Enter is left to the grid.
            g.Rows.Clear()
            Press(f, Keys.Enter)
            Assert.Null(g.CurrentCell)
        End Using
    End Sub

    <Fact>
    Public Sub EnterPastTheLastRowWrapsToTheFirst()
        Dim g = TwoByTwo(New Js1_DataGridView())
        Using f = ShowForm(g)
            Focus(g)
            ' The last cell of the last row has no cell to its right or below, and the test
            ' expects Enter to take it back to (0, 0).
            g.CurrentCell = g(1, 1)
            Press(f, Keys.Enter)
            Assert.Equal(New Point(0, 0), At(g))
        End Using
    End Sub

    <Fact>
    Public Sub EditCommittedWithEnterMovesToTheNextColumn()
        ' NoEnterComboBoxColumn is passed as the grid itself, as the DataGridView constraint on
        ' TwoByTwo requires, and it gets the two plain text columns.
        Dim g = TwoByTwo(New NoEnterComboBoxColumn())
        Using f = ShowForm(g)
            Focus(g)
            ' Typing a character into the current cell opens its editor; the single Enter must
            ' then both store "7" and move one column right.
            Type(f, "7")
            Press(f, Keys.Enter)
            Assert.Equal("7", g(0, 0).Value)
            Assert.Equal(New Point(1, 0), At(g))
        End Using
    End Sub

    <Fact>
    Public Sub TextBoxUpperCasesTypingAndEnterMovesOn()
        Dim a As New NoEnterTB(), b As New NoEnterTB()
        Using f = ShowForm(a, b)
            Focus(a)
            ' Lower-case keys come out upper-case in the box's text.
            Type(f, "xy")
            Assert.Equal("XY", a.Text)
            Press(f, Keys.Enter)
            Assert.True(b.Focused)
        End Using
    End Sub

    <Fact>
    Public Sub NoEnterColumnCellsAreEditedUpperCasedAndCommitted()
        Dim g = TwoByTwo(New DataGridView(), New NoEnterColumn(), New NoEnterColumn())
        Using f = ShowForm(g)
            Focus(g)
            Type(f, "ab")
            ' A NoEnterColumn's cell edits through a NoEnterTB, so the column's cells get the same
            ' upper-casing box.
            Assert.IsAssignableFrom(Of NoEnterTB)(g.EditingControl)
            Assert.Equal("AB", g.EditingControl.Text)
            Press(f, Keys.Enter)
            Assert.Equal("AB", g(0, 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub EditorStartsFromTheCellValueAndKeepsIt()
        Dim g = TwoByTwo(New DataGridView(), New NoEnterColumn(), New NoEnterColumn())
        g(0, 0).Value = "X"
        Using f = ShowForm(g)
            Focus(g)
            ' F2 opens the editor without typing, so its text can only come from the cell's stored
            ' value.
            Press(f, Keys.F2)
            Assert.Equal("X", g.EditingControl.Text)
            Press(f, Keys.Enter)
            Assert.Equal("X", g(0, 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub TypingOverAFilledCellReplacesItsText()
        Dim g = TwoByTwo(New DataGridView(), New NoEnterColumn(), New NoEnterColumn())
        g(0, 0).Value = "RAYON"
        Using f = ShowForm(g)
            Focus(g)
            ' The first key replaces the whole text rather than appending to it, so the value is
            ' "SILK" and not "RAYONSILK".
            Type(f, "SILK")
            Press(f, Keys.Enter)
            Assert.Equal("SILK", g(0, 0).Value)
        End Using
    End Sub

    Private Class OwnCell
        Inherits NoEnterCell
    End Class

    <Fact>
    Public Sub CellTemplateTakesNoEnterCellsOnly()
        Dim c As New NoEnterColumn()
        ' A subclass of NoEnterCell is kept as the template as it is.
        c.CellTemplate = New OwnCell()
        Assert.IsType(Of OwnCell)(c.CellTemplate)
        ' Any template that is not a NoEnterCell is refused with InvalidCastException.
        Assert.Throws(Of InvalidCastException)(Sub() c.CellTemplate = New DataGridViewTextBoxCell())
    End Sub
End Class
