' Backs up an application's executable and report folders on a chosen drive with winrar, then
' copies fresh files from a fixed local update folder over them with xcopy. On load, the form
' fills the drive list, picks the drive the program runs from, and lists candidate application
' folders on it. Leaving the folder box checks for an ExeFiles subfolder, which sets the pen-drive
' checkbox and so decides where xcopy writes. Enter moves focus from drive to folder to password.
' The update button appears only after the right password is entered.
Imports System.IO
Public Class Form_Update


  Private Sub btn_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.Click
    Me.Close()
  End Sub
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
    GetDirectoryInSelectedDrive(Me.cbo_drive_list.Text)
  End Sub

  Private Sub Form_Update_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    For Each d As String In System.IO.Directory.GetLogicalDrives
      cbo_drive_list.Items.Add(d)
    Next d
    cbo_drive_list.Text = "D:\"
    ' Takes the drive root from the executable path, e.g. "C:\App\x.exe" gives "C:\".
    Dim ExeDrive As String = System.Windows.Forms.Application.ExecutablePath.Substring(0, 3)
    cbo_drive_list.Text = ExeDrive
    GetDirectoryInSelectedDrive(Me.cbo_drive_list.Text)
    ' Stays hidden until the password handler shows it.
    btn_Update.Visible = False
  End Sub

  Private Sub btn_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Update.Click
    ' Disabled to block repeat clicks; the Finally block enables it again, even after the early
    ' Exit Sub returns.
    btn_Update.Enabled = False
    Try

      Dim DriveName As String = Me.cbo_drive_list.Text.Trim
      Dim DriveFolder As String = Me.Cbo_ApplicationFolder.Text.Trim
      Dim ExeFile As String
      Dim ReportFile As String


      If DriveName = "" Then
        MsgBox("Select Drive")
        Exit Sub
      End If
      ' Every path is wrapped in double quotes in the Shell command lines, so a quote inside the
      ' text would split the argument.
      If DriveName.Contains("""") OrElse DriveFolder.Contains("""") Then
        MsgBox("Invalid Folder Name")
        Exit Sub
      End If
      ' The prefix is the first two characters of the culture-formatted date with any slash removed,
      ' e.g. "07exe" on the 7th with a day-first format. The name repeats, and WinRAR's "a" adds to
      ' an archive that already exists.
      ExeFile = Now.Date.ToString.Substring(0, 2).Replace("/", "") + "exe"
      ReportFile = Now.Date.ToString.Substring(0, 2).Replace("/", "") + "reports"

      MsgBox("winrar a " & ExeFile & " " & DriveName & DriveFolder & "\ExeFiles\Exe\*.*")

      ' With Wait set to True, Shell blocks until winrar exits, so the old files are archived
      ' before xcopy overwrites them. The drive text must end in a backslash, e.g. "D:\" &
      ' "JSMACCOUNT1" gives "D:\JSMACCOUNT1\ExeFiles\...".
      Shell("winrar a """ & DriveName & DriveFolder & "\ExeFiles\ZLastUpdate\" & ExeFile & """ """ & DriveName & DriveFolder & "\ExeFiles\EvraroExe\Exe\*.*""", AppWinStyle.NormalFocus, True)
      Shell("winrar a """ & DriveName & DriveFolder & "\ExeFiles\ZLastUpdate\" & ReportFile & """ """ & DriveName & DriveFolder & "\ExeFiles\Reports""", AppWinStyle.NormalFocus, True)
      ' Unchecked means GetDirectoryDATA found ExeFiles, so files go into its subfolders; checked
      ' sends both sets into the folder root.
      If Chk_PenDrive.Checked = False Then
        Shell("xcopy /s /a C:\jupdate\Exe\*.* """ & DriveName & DriveFolder & "\ExeFiles\EvraroExe\Exe""", AppWinStyle.NormalFocus, True)
        Shell("xcopy /s /a C:\jupdate\reports\3_acc\Evraro_WinSoft\Evraro_WinSoft\*.* """ & DriveName & DriveFolder & "\ExeFiles\Reports""", AppWinStyle.NormalFocus, True)
      Else
        Shell("xcopy /s /a C:\jupdate\Exe\*.* """ & DriveName & DriveFolder & """", AppWinStyle.NormalFocus, True)
        Shell("xcopy /s /a C:\jupdate\reports\3_acc\Evraro_WinSoft\Evraro_WinSoft\*.* """ & DriveName & DriveFolder & """", AppWinStyle.NormalFocus, True)
      End If

      MsgBox("SucessFully Updated")
      Me.Close()

    Catch ex As Exception
      MsgBox(ex.Message)
    Finally
      btn_Update.Enabled = True
    End Try

  End Sub

  Private Sub txt_password_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_password.KeyDown
    If e.KeyCode = Keys.Enter Then
      ' The entry is upper-cased before it is compared with an all-caps constant, so case does not
      ' matter.
      If txt_password.Text.ToUpper = "CHANGEME" Then
        btn_Update.Visible = True
        btn_Update.Focus()
      Else
        MsgBox("Check Pass")
      End If
    End If
  End Sub
  ''' <summary>
  ''' Lists drive subfolders whose names start with the ten-letter prefix in any case, leaving out
  ''' one excluded name. If the drive cannot be read, the old list stays, because Clear runs only
  ''' after reading succeeds.
  ''' </summary>
  Private Sub GetDirectoryInSelectedDrive(ByVal PDrive As String)
    Dim arrinf() As System.IO.DirectoryInfo
    Try
      Dim DirInfo As New System.IO.DirectoryInfo(PDrive)
      arrinf = DirInfo.GetDirectories()
    Catch ex As Exception
      MsgBox(ex.Message)
      Exit Sub
    End Try
    Dim arrinf1 As System.IO.DirectoryInfo
    Cbo_ApplicationFolder.Items.Clear()
    For Each arrinf1 In arrinf
      Try
        ' Skipping shorter names keeps Substring(0, 10) from throwing.
        If Not arrinf1.Name.Length < 10 Then
          If arrinf1.Name.Substring(0, 10).ToUpper = "JSMACCOUNT" Then
            If Not arrinf1.Name.ToUpper = "JSMACCOUNT_V7" Then
              Cbo_ApplicationFolder.Items.Add(arrinf1.Name)
            End If
          End If
        End If
      Catch ex As Exception
        MsgBox(ex.Message)
      End Try
    Next
    ' Selecting the first match gives the folder box a value for its Leave handler.
    If Cbo_ApplicationFolder.Items.Count >= 1 Then
      Cbo_ApplicationFolder.SelectedIndex = 0
    End If
  End Sub

  Private Sub Cbo_ApplicationFolder_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo_ApplicationFolder.Leave
    GetDirectoryDATA(Me.cbo_drive_list.Text.Trim, Me.Cbo_ApplicationFolder.Text.Trim)
  End Sub

  Private Sub GetDirectoryDATA(ByVal PDrive As String, ByVal PFolder As String)
    Try
      Dim DirInfo As New System.IO.DirectoryInfo(cbo_drive_list.Text + PFolder)
      Chk_PenDrive.Checked = True
      Chk_PenDrive.BackColor = Color.Yellow
      For Each d As System.IO.DirectoryInfo In DirInfo.GetDirectories("ExeFiles")
        Chk_PenDrive.Checked = False
        Chk_PenDrive.BackColor = Color.Transparent
      Next
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
End Class
