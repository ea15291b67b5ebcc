Imports Js_TextBox

Public Class JsTextBoxTests
    <Fact>
    Public Sub TypedTextIsUpperCasedWithoutQuotesAndEnterMovesOn()
        Dim a As New Js1_textbox(), b As New Js1_textbox()
        Using f = ShowForm(a, b)
            Focus(a)
            Assert.Equal(Color.BlanchedAlmond, a.BackColor)
            Type(f, "ab'c")
            Assert.Equal("ABC", a.Text)
            Press(f, Keys.Enter)
            Assert.True(b.Focused)
            Assert.Equal(Color.White, a.BackColor)
        End Using
    End Sub
End Class
