' A radio button that shows blue with white text while checked or focused, white with black text
' otherwise, and upper-cases typed characters.
Imports System.Drawing

Public Class Js1_RadioButton
    Inherits System.Windows.Forms.RadioButton

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_CHAR As Integer = &H102
    
Private Sub Js1_RadioButton_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Replacing KeyChar passes the upper-cased character on to later KeyPress processing.
        e.KeyChar = UCase(e.KeyChar)
    End Sub
    Private Sub Js1_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CheckedChanged
        BackColor = If(Checked, Color.Blue, Color.White)
        ForeColor = If(Checked, Color.White, Color.Black)

    End Sub
    
    Private Sub Js1_RadioButton_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Focus always shows the checked colours, even when unchecked.
        BackColor = Color.Blue
        ForeColor = Color.White
    End Sub
    Private Sub Js1_RadioButton_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' Restores the same colours CheckedChanged would pick, undoing the focus highlight.
        If Checked Then
            BackColor = Color.Blue
            ForeColor = Color.White
        Else
            BackColor = Color.White
            ForeColor = Color.Black
        End If
    End Sub
    Public Sub New()
        ' Starts with the unchecked look, since CheckedChanged runs only when Checked changes.
        BackColor = Color.White
        ForeColor = Color.Black
    End Sub
End Class
