' Text box that rewrites an Enter keydown as Tab before the base class preprocesses it, so focus
' moves on. Typed characters are also shown in uppercase.
Imports System.Windows.Forms
Public Class NoEnterTB
    Inherits TextBox

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_CHAR As Integer = &H102

    ' Overriding PreProcessMessage is all you need to force behavior.
    Public Overrides Function PreProcessMessage(ByRef msg As Message) As Boolean
        Dim keyPressed As Keys = CType(msg.WParam.ToInt32() And &HFFFF, Keys)

        If (msg.Msg = WM_KEYDOWN AndAlso keyPressed = Keys.Enter) Then
            ' Only WParam changes, so the base preprocessing then treats the message as a Tab
            ' keydown.
            msg.WParam = CType(CInt(Keys.Tab), System.IntPtr)
        End If
        Return MyBase.PreProcessMessage(msg)
    End Function

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        ' Replacing KeyChar changes the character actually inserted.
        e.KeyChar = UCase(e.KeyChar)
    End Sub
End Class
