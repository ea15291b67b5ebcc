Imports System.Reflection

''' <summary>
''' Dismisses each message box that opens on the test's thread while it watches, and keeps its text,
''' so that no test hangs on a MsgBox the library shows. Answer, when set, is the button it presses.
''' </summary>
Public Class MsgBoxWatcher
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.None
    Private WithEvents Tmr As New Timer With {.Interval = 30}

    Public Sub New()
        Tmr.Start()
    End Sub

    Private Sub Tmr_Tick(sender As Object, e As EventArgs) Handles Tmr.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = "MessageBoxForm" Then
                Texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                If Answer = DialogResult.None Then f.Close() Else f.DialogResult = Answer
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tmr.Stop()
        Tmr.Dispose()
    End Sub
End Class
