''' <summary>
''' A password-gated form that copies update files from fixed folders under C:\jupdate into an
''' application folder picked on a chosen drive, by running xcopy. On load it preselects the drive
''' and folder the running executable sits in. The update button stays hidden until the pass is
''' confirmed in the password box. Leaving the drive box refills the folder list, and leaving the
''' folder box rechecks whether that folder has an ExeFiles subfolder, which sets Chk_PenDrive.
''' </summary>
Public Class Form_UpdateNew

    Private Sub btn_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter moves the user through drive, folder and password in that order.
    ''' </summary>
    Private Sub cbo_drive_list_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbo_drive_list.KeyDown
        If e.KeyCode = Keys.Enter Then
            Cbo_ApplicationFolder.Focus()
        End If
    End Sub

    Private Sub Cbo_ApplicationFolder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cbo_ApplicationFolder.KeyDown
        If e.KeyCode = Keys.Enter Then
            txt_password.Focus()
        End If
    End Sub

    Private Sub cbo_drive_list_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_drive_list.Leave
        GetDirectoryInSelectedDrive(cbo_drive_list.Text)
    End Sub

    Private Sub Form_UpdateNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim FileDrive As String
        Dim PDrive As String
        Dim ExePath As String = ""
        Dim Folder As String = ""
        Dim ListDrives() As String
        ListDrives = System.IO.Directory.GetLogicalDrives()
        For Each FileDrive In ListDrives
            cbo_drive_list.Items.Add(FileDrive)
        Next
        cbo_drive_list.Text = "D:\"
        ' The drive comes from the first three characters of the executable path. The folder is
        ' what follows, minus its last 15 characters. For example, with "D:\Accts\ABCDEFGHIJ.exe"
        ' the drive is "D:\" and "Accts\ABCDEFGHIJ.exe" loses its last 15 characters to leave
        ' "Accts". A remainder shorter than 15 characters makes Substring throw.
        ExePath = System.Windows.Forms.Application.ExecutablePath.Substring(0, 3)
        Folder = System.Windows.Forms.Application.ExecutablePath.Substring(3, System.Windows.Forms.Application.ExecutablePath.Length - 3)
        Folder = Folder.Substring(0, Folder.Length - 15)
        PDrive = ExePath
        cbo_drive_list.Text = PDrive
        ' The folder list is rebuilt first, so the folder text set next is the one that stays.
        GetDirectoryInSelectedDrive(cbo_drive_list.Text)
        Cbo_ApplicationFolder.Text = Folder

        GetDirectoryDATA(cbo_drive_list.Text.Trim, Cbo_ApplicationFolder.Text.Trim)
        ' The pass is prefilled, but the update button stays hidden until Enter is pressed in the
        ' password box.
        txt_password.Text = "LRL007"
        txt_password.Select()
        btn_Update.Visible = False

    End Sub

    Private Sub btn_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Update.Click
        ' The button is disabled during the copy to block a second click. It is re-enabled on
        ' every path that leaves the form open.
        btn_Update.Enabled = False
        Try
            Dim PDrive As String = cbo_drive_list.Text.Trim
            Dim PApp As String = Cbo_ApplicationFolder.Text.Trim
            If PDrive = "" Then
                MsgBox("Select Drive")
                btn_Update.Enabled = True
                Exit Sub
            End If
            If Chk_PenDrive.Checked = False Then
                ' Shell waits for xcopy to finish because its last argument is True. /s copies
                ' subfolders, /a copies only files with the archive attribute, and /Y overwrites
                ' without prompting. The target is the drive text, which ends in "\", joined to
                ' the folder and quoted so paths with spaces work.
                Shell("xcopy /s /a " & "C:\jupdate\Exe\*.* " & """" & PDrive & PApp & """" & " /Y", vbNormalFocus, True)
                Shell("xcopy /s /a " & "C:\jupdate\reports\3_acc\Evraro_WinSoft\Evraro_WinSoft\*.* " & """" & PDrive & PApp & """" & " /Y", vbNormalFocus, True)
            Else
                Shell("xcopy /s /a " & "C:\jupdate\Exe\*.* " & """" & PDrive & PApp & """" & " /Y", vbNormalFocus, True)
                Shell("xcopy /s /a " & "C:\jupdate\reports\3_acc\Evraro_WinSoft\Evraro_WinSoft\*.* " & """" & PDrive & PApp & """" & " /Y", vbNormalFocus, True)
            End If

            MsgBox("SucessFully Updated")
            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
            btn_Update.Enabled = True
        End Try

    End Sub

    Private Sub txt_password_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_password.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The typed text is uppercased, so the match ignores case.
            If txt_password.Text.ToUpper = "LRL007" Then
                btn_Update.Visible = True
                btn_Update.Focus()
            Else
                MsgBox("Check Pass")
            End If
        End If
    End Sub

    Private Sub GetDirectoryInSelectedDrive(ByVal PDrive As String)
        Dim di As New System.IO.DirectoryInfo(PDrive)
        ' If the drive cannot be read, the error is shown before the list is cleared, so the old
        ' folder list stays.
        Dim aryDi As System.IO.DirectoryInfo()
        Try
            aryDi = di.GetDirectories()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim dra As System.IO.DirectoryInfo
        Cbo_ApplicationFolder.Items.Clear()
        For Each dra In aryDi

            Try
                ' The length check keeps Substring(0, 10) from throwing on short names.
                If dra.Name.Length >= 10 Then
                    If dra.Name.Substring(0, 10).ToUpper = "JSMACCOUNT" Then
                        If dra.Name.ToUpper <> "JSMACCOUNT_V7" Then
                            Cbo_ApplicationFolder.Items.Add(dra.Name)
                        End If

                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next

        ' Selecting the first entry fills the folder text, so the later calls that read it get a
        ' real folder.
        If Cbo_ApplicationFolder.Items.Count >= 1 Then
            Cbo_ApplicationFolder.SelectedIndex = 0
        End If
    End Sub

    Private Sub Cbo_ApplicationFolder_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo_ApplicationFolder.Leave
        GetDirectoryDATA(cbo_drive_list.Text.Trim, Cbo_ApplicationFolder.Text.Trim)
    End Sub

    Private Sub GetDirectoryDATA(ByVal PDrive As String, ByVal PFolder As String)
        Dim PCDrive As String
        ' The path is built from the drive box text rather than the PDrive argument.
        PCDrive = cbo_drive_list.Text + PFolder
        Dim di As New System.IO.DirectoryInfo(PCDrive)

        ' The flag starts set and is cleared only if the folder has a subfolder matching
        ' "ExeFiles".
        Chk_PenDrive.Checked = True
        Chk_PenDrive.BackColor = Color.Yellow
        ' A missing or unreadable application folder leaves the flag set.
        Dim aryDi As System.IO.DirectoryInfo()
        Try
            aryDi = di.GetDirectories("ExeFiles")
        Catch ex As Exception
            Exit Sub
        End Try

        Dim dra As System.IO.DirectoryInfo
        For Each dra In aryDi
            Chk_PenDrive.Checked = False
            Chk_PenDrive.BackColor = Color.Transparent

        Next
    End Sub

End Class
