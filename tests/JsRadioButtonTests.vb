Imports Js_RadioButton

Public Class JsRadioButtonTests
    <Fact>
    Public Sub FocusColoursTheButtonAndTypedCharactersAreUpperCased()
        Dim r As New Js1_RadioButton(), other As New Js1_RadioButton()
        Dim seen As Char
        ' The test's handler runs after the button has upper-cased the key, so seen holds the
        ' changed character.
        AddHandler r.KeyPress, Sub(s, e) seen = e.KeyChar
        Using f = ShowForm(r, other)
            ' A button that is neither focused nor checked shows black on white.
            Assert.Equal(Color.White, other.BackColor)
            Assert.Equal(Color.Black, other.ForeColor)
            Focus(r)
            Assert.Equal(Color.Blue, r.BackColor)
            Assert.Equal(Color.White, r.ForeColor)
            Type(f, "k")
            Assert.Equal("K"c, seen)
        End Using
    End Sub

    <Fact>
    Public Sub LeavingFocusKeepsACheckedButtonBlueAndResetsAnUncheckedOne()
        Dim checkedOne As New Js1_RadioButton(), uncheckedOne As New Js1_RadioButton(), sink As New TextBox()
        Using f = ShowForm(checkedOne, uncheckedOne, sink)
            ' Checking alone, without focus, turns the button blue.
            checkedOne.Checked = True
            Assert.Equal(Color.Blue, checkedOne.BackColor)
            Focus(checkedOne)
            ' Moving focus to the text box makes the checked button lose focus; its colours must
            ' stay white text on blue.
            Focus(sink)
            Assert.Equal(Color.Blue, checkedOne.BackColor)
            Assert.Equal(Color.White, checkedOne.ForeColor)
            Focus(uncheckedOne)
            Focus(sink)
            Assert.Equal(Color.White, uncheckedOne.BackColor)
            Assert.Equal(Color.Black, uncheckedOne.ForeColor)
            ' Checking the other button of the group gives the one that lost its check the unchecked look.
            uncheckedOne.Checked = True
            ' Back and fore colours of both buttons, in that order: the newly checked one is blue,
            ' and the other is back to black on white.
            Assert.Equal({Color.White, Color.Black, Color.Blue, Color.White},
                         {checkedOne.BackColor, checkedOne.ForeColor, uncheckedOne.BackColor, uncheckedOne.ForeColor})
        End Using
    End Sub
End Class
