' A masked text box for entering dates that turns Enter into Tab so focus moves on, and tints
' itself while it has focus. On Validating it rejects text that isn't a date, or a date outside
' the range kept in Class_chek_date, and cancelling validation keeps focus in the box.
Imports System.Windows.Forms.MaskedTextBox

Public Class Js1_MaskDate
    Inherits MaskedTextBox
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_CHAR As Integer = &H102

    Public Overrides Function PreProcessMessage(ByRef msg As System.Windows.Forms.Message) As Boolean
        Dim keyCode As Keys = CType(msg.WParam.ToInt32() And &HFFFF, Keys)
        If msg.Msg = WM_KEYDOWN AndAlso keyCode = Keys.Enter Then
            ' Swapping the key for Tab before base processing makes Enter move to the next
            ' control, as Tab would.
            msg.WParam = CType(Keys.Tab, IntPtr)
        End If
        Return MyBase.PreProcessMessage(msg)
    End Function
    Private Sub evraro_MaskBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        'highlight the control that has the focus
        Me.BackColor = Color.BlanchedAlmond
        ' Overwrite mode with the caret at position 0 lets typing replace the mask from its first
        ' character.
        InsertKeyMode = InsertKeyMode.Overwrite
        'reset the masked ctrl start point to 0
        Me.Select(0, 0)
    End Sub
    Private Sub MaskBoxValidator_KeyDown(ByVal sender As Object,
                    ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub
    Private Sub evraro_MaskBox_KeyPress(ByVal sender As Object,
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub
    Private Sub evraro_MaskBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        'return the  control box color to white on leaving the control.
        Me.BackColor = Color.White

    End Sub
    Private Sub evraro_mask_ctrl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ' PadRight(2) keeps Substring from throwing on short text; empty text pads to two spaces,
        ' so a blank entry skips every check and is accepted.
        If Me.Text.PadRight(2).Substring(0, 2) <> Chr(32) & Chr(32) Then
            If Not IsDate(Me.Text) Then
                MsgBox("PLz. ..ENTER VALID DATE", MsgBoxStyle.Critical, "INVALID DATE !!")
                e.Cancel = True
            Else
                ' chk_btwn_date returns True for a date outside the range, which cancels
                ' validation.
                e.Cancel = Class_chek_date.chk_btwn_date(Me.Text)
            End If

        End If
    End Sub
    Public Sub New()
        ' <summary>
        '   instanciate any instance of the masked ctrl
        ' </summary>
        ' <remarks></remarks>

        Me.BackColor = Color.White
        Me.ForeColor = Color.Black
    End Sub

End Class
