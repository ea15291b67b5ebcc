Imports Js_TextBox

Public Class JsTextBoxTests
    <Fact>
    Public Sub TypedTextIsUpperCasedWithoutQuotesAndEnterMovesOn()
        Dim a As New Js1_textbox(), b As New Js1_textbox()
        Using f = ShowForm(a, b)
            Focus(a)
            Assert.Equal(Color.BlanchedAlmond, a.BackColor)
            ' The apostrophe is dropped and the letters are upper-cased, so "ab'c" becomes "ABC".
            Type(f, "ab'c")
            Assert.Equal("ABC", a.Text)
            Press(f, Keys.Enter)
            Assert.Same(b, f.ActiveControl)
            Assert.Equal(Color.White, a.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ValidatingRaisesTheErrorForAMissingOrInvalidEntry()
        ' The pattern wants two capital letters followed by one or more digits.
        Dim a As New Js1_textbox() With {.Required = True, .Validation = "^[A-Z]{2}[0-9]+$"}, b As New TextBox()
        Dim errors As New List(Of String)
        AddHandler a.ValidateError, Sub(m) errors.Add(m)
        Using f = ShowForm(a, b)
            Focus(a)
            ' Enter on the empty required box keeps focus there and shows the error colours.
            Press(f, Keys.Enter)
            Assert.Same(a, f.ActiveControl)
            Assert.Equal(a.ErrorBackColor, a.BackColor)
            Assert.Equal(a.ErrorForeColor, a.ForeColor)
            ' "1x" is stored as "1X" and fails the pattern, so the second error is raised.
            Type(f, "1x")
            Press(f, Keys.Enter)
            Assert.Same(a, f.ActiveControl)
            Assert.Equal({"Required Field Missing", "Invalid Field Entry"}, errors)
            ' The box is cleared first so the typed text is the whole entry; "gj42" becomes
            ' "GJ42", which matches.
            a.Text = ""
            Type(f, "gj42")
            Press(f, Keys.Enter)
            Assert.Same(b, f.ActiveControl)
            ' A valid entry raises no further error, and the fore colour returns to
            ' ForegroundColor.
            Assert.Equal(2, errors.Count)
            Assert.Equal(a.ForegroundColor, a.ForeColor)
            ' Leave the box filled so that closing the form is not held by Validating.
        End Using
    End Sub
End Class
