Imports Js_MaskDate

Public Class JsMaskDateTests
    Private Shared Function DateBox() As Js1_MaskDate
        ' The eight digit places take the date as digits only, so typing "15082024" gives
        ' "15/08/2024".
        Return New Js1_MaskDate() With {.Mask = "00/00/0000"}
    End Function

    <Fact>
    Public Sub ADateInsideTheRangeIsAcceptedAndEnterMovesOn()
        Dim d = DateBox(), nextBox As New TextBox()
        Using f = ShowForm(d, nextBox), boxes As New MsgBoxWatcher()
            ' The refusal message in the next test quotes the two dates passed here, so they act
            ' as the accepted range; it is set before the box takes focus.
            Class_chek_date.a_xy_msk("01/04/2024", "31/03/2025")
            Focus(d)
            ' Focus gives the box BlanchedAlmond, and leaving it gives White.
            Assert.Equal(Color.BlanchedAlmond, d.BackColor)
            Type(f, "15082024")
            Press(f, Keys.Enter)
            Assert.Same(nextBox, f.ActiveControl)
            Assert.Equal(Color.White, d.BackColor)
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub ValidatingChecksBlankInvalidOutOfRangeAndFutureDates()
        Dim d = DateBox(), nextBox As New TextBox()
        Using f = ShowForm(d, nextBox), boxes As New MsgBoxWatcher()
            ' The upper bound is set far ahead so that "15/08/2098" falls inside the range yet
            ' after today.
            Class_chek_date.a_xy_msk("01/04/2024", "31/03/2099")
            ' A blank date is let through without a check.
            Focus(d)
            Press(f, Keys.Enter)
            Assert.Same(nextBox, f.ActiveControl)
            Assert.Empty(boxes.Texts)
            ' Not a date: refused with its message, focus held.
            Focus(d)
            ' "31022024" fills every place, but 31 February does not exist.
            Type(f, "31022024")
            Press(f, Keys.Enter)
            Assert.Same(d, f.ActiveControl)
            Assert.Equal("PLz. ..ENTER VALID DATE", boxes.Texts.Single())
            ' Outside the range: refused with the range.
            boxes.Texts.Clear()
            d.Text = "15/08/2023"
            Focus(d)
            Press(f, Keys.Enter)
            Assert.Same(d, f.ActiveControl)
            Assert.Equal("Date x Between :   01/04/2024   To   31/03/2099", boxes.Texts.Single())
            ' In the range but after today: a warning only.
            boxes.Texts.Clear()
            d.Text = "15/08/2098"
            Focus(d)
            Press(f, Keys.Enter)
            ' A future date only warns: focus still moves to the next box.
            Assert.Same(nextBox, f.ActiveControl)
            Assert.StartsWith("Check System Date", boxes.Texts.Single())
        End Using
    End Sub
End Class
