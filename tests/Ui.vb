Imports System.Reflection

' Forms are driven on one thread at a time, so test classes do not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives controls as a user would under Xvfb, where SendKeys does nothing: each key goes through
''' pre-processing and then the focused control's window procedure, as the message loop delivers it.
''' </summary>
Public Module Ui
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_CHAR As Integer = &H102

    ''' <summary>A shown form holding the controls, in a day-first culture as the code expects.</summary>
    Public Function ShowForm(ParamArray controls As Control()) As Form
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Dim f As New Form()
        Dim y As Integer = 0
        For Each c In controls
            c.Top = y
            y += c.Height + 4
            f.Controls.Add(c)
        Next
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Gives the control the focus, as a click or Tab would.</summary>
    Public Sub Focus(c As Control)
        c.Focus()
        Application.DoEvents()
    End Sub

    ''' <summary>Presses and releases one key on the control that has the focus in the form.</summary>
    Public Sub Press(f As Form, key As Keys)
        Dim c = Focused(f)
        Deliver(c, Message.Create(c.Handle, WM_KEYDOWN, New IntPtr(key), IntPtr.Zero))
        If key = Keys.Enter Then Deliver(Focused(f), Message.Create(Focused(f).Handle, WM_CHAR, New IntPtr(13), IntPtr.Zero))
        c = Focused(f)
        Deliver(c, Message.Create(c.Handle, WM_KEYUP, New IntPtr(key), IntPtr.Zero))
        Application.DoEvents()
    End Sub

    ''' <summary>Types the text, one character at a time, into the control that has the focus.</summary>
    Public Sub Type(f As Form, text As String)
        For Each ch In text
            Dim c = Focused(f)
            Deliver(c, Message.Create(c.Handle, WM_CHAR, New IntPtr(AscW(ch)), IntPtr.Zero))
        Next
        Application.DoEvents()
    End Sub

    Public Function Focused(parent As Control) As Control
        For Each c As Control In parent.Controls
            If c.Focused Then Return c
            If c.ContainsFocus Then Return Focused(c)
        Next
        Return parent
    End Function

    Private Sub Deliver(c As Control, m As Message)
        If c.PreProcessControlMessage(m) = PreProcessControlState.MessageProcessed Then Return
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {m})
    End Sub
End Module
