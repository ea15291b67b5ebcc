Imports System.IO
Imports System.Threading

''' <summary>
''' Runs the built DallaZo.exe as it is used: installed under a one-letter folder, its "drive", and
''' started with mono under the test's X display, with the stand-ins of stubs/ first on the PATH,
''' and driven with xdotool. A message box's text is copied with Ctrl+C, as on Windows, before OK.
''' </summary>
<Collection("DallaZo")>
Public Class DallaZoTests
    Implements IDisposable

    ''' <summary>
    ''' The drive is the first letter from D to Z with no root folder, so the test never writes into
    ''' an existing one. /C is handled apart, as the update source.
    ''' </summary>
    Private ReadOnly Drive As String = "/" & "DEFGHIJKLMNOPQRSTUVWXYZ".First(Function(c) Not Directory.Exists("/" & c)) & "/"
    Private ReadOnly Exe As String = Drive & "JSMACCOUNT_A/Exe/DallaZo.exe"
    ''' <summary>
    ''' The program is expected to copy the update from this fixed path, so it cannot be moved under
    ''' the test's drive.
    ''' </summary>
    Private Const Jupdate As String = "/C/jupdate/"
    Private Const Reports As String = Jupdate & "reports/3_acc/Evraro_WinSoft/Evraro_WinSoft/"
    ''' <summary>
    ''' Dispose removes all of /C only when the test created it; otherwise it removes just jupdate.
    ''' </summary>
    Private ReadOnly MadeC As Boolean = Not Directory.Exists("/C")
    ''' <summary>
    ''' App is the process last started, and Main is the window id of its main form as xdotool
    ''' reports it.
    ''' </summary>
    Private App As Process, Main As String

    Public Sub New()
        ' Jupdate is deleted in Dispose, so a folder already there would be lost.
        Assert.False(Directory.Exists(Jupdate), Jupdate & " is in the way")
        ' This writes the "new" update files plus several account folders: jsmaccount_c (lower
        ' case, without ExeFiles), and JSMACC, JSMACCOUNT_V7 and Other, which the listing test
        ' expects not to see.
        For Each f In {Jupdate & "Exe/Evraro.exe", Jupdate & "Exe/Js.dll", Jupdate & "Exe/Help/Index.txt", Reports & "Sales.rpt", Reports & "Stock.rpt", Drive & "jsmaccount_c/Data.mdb", Drive & "JSMACC/x", Drive & "JSMACCOUNT_V7/x", Drive & "Other/x"}
            Put(f, "new")
        Next
        ' JSMACCOUNT_B holds ExeFiles with an old exe and an old Sales report, which the update
        ' must overwrite.
        Put(Drive & "JSMACCOUNT_B/ExeFiles/EvraroExe/Exe/Evraro.exe", "old")
        Put(Drive & "JSMACCOUNT_B/ExeFiles/Reports/Sales.rpt", "old")
        Directory.CreateDirectory(Path.GetDirectoryName(Exe))
        ' The DallaZo assembly is copied under the drive so it runs from where an installed copy
        ' would.
        File.Copy(GetType(DallaZo.Form_Update).Assembly.Location, Exe)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Any program still running is killed before the folders it may hold open are deleted.
        If App IsNot Nothing AndAlso Not App.HasExited Then App.Kill()
        Directory.Delete(Drive, True)
        Directory.Delete(If(MadeC, "/C", Jupdate), True)
    End Sub

    <Fact>
    Public Sub FormUpdateListsTheAccountFoldersAndShowsUpdateOnlyForThePassword()
        Start("", "DallaZo")
        ' The folder control's window name is its current text. Its id is kept so the text can be
        ' read after each key.
        Dim folder = X("search --name ^JSMACCOUNT")
        X("key Return")
        Thread.Sleep(300)
        ' A SortedSet drops repeats and sorts the names, so five readings cover the three folders
        ' whatever Down does at the list's end.
        Dim names As New SortedSet(Of String) From {X("getwindowname " & folder)}
        For i = 1 To 4
            X("key Down")
            Thread.Sleep(200)
            names.Add(X("getwindowname " & folder))
        Next
        Assert.Equal({"JSMACCOUNT_A", "JSMACCOUNT_B", "jsmaccount_c"}, names.ToArray())
        ' Return, then the wrong password, then Return.
        X("key Return") : X("type wrong") : X("key Return")
        Assert.Equal("Check Pass", Box())
        ' Empty output means no visible Update button exists.
        Assert.Equal("", X("search --onlyvisible --name ^&Update$"))
        ' After a message box, Mono takes keys again once a control is clicked.
        X("mousemove --window " & folder & " 20 10 click 1")
        ' The selection replaces whatever the password box holds with the right password. WaitFor
        ' throws TimeoutException if Update never appears.
        X("key Return End shift+Home") : X("type changeme") : X("key Return")
        WaitFor(Function() X("search --onlyvisible --name ^&Update$"))
    End Sub

    <Fact>
    Public Sub FormUpdateBacksUpAndCopiesTheUpdateIntoExeFiles()
        Update("JSMACCOUNT_B")
        Dim root = Drive & "JSMACCOUNT_B/ExeFiles/"
        ' ZLastUpdate is expected to hold two files whose names, after their first two characters,
        ' are "exe" and "reports".
        Assert.Equal({"exe", "reports"}, Directory.GetFiles(root & "ZLastUpdate").Select(Function(f) Path.GetFileName(f).Substring(2)).OrderBy(Function(f) f).ToArray())
        ' The old files are overwritten and the new ones added, under EvraroExe/Exe and Reports.
        For Each f In {"EvraroExe/Exe/Evraro.exe", "EvraroExe/Exe/Js.dll", "EvraroExe/Exe/Help/Index.txt", "Reports/Sales.rpt", "Reports/Stock.rpt"}
            Assert.Equal("new", File.ReadAllText(root & f))
        Next
    End Sub

    <Fact>
    Public Sub FormUpdateCopiesIntoAFolderWithoutExeFilesItself()
        Update("jsmaccount_c")
        For Each f In {"Evraro.exe", "Js.dll", "Help/Index.txt", "Sales.rpt", "Stock.rpt"}
            Assert.Equal("new", File.ReadAllText(Drive & "jsmaccount_c/" & f))
        Next
        ' No ExeFiles folder is created when the account folder lacked one.
        Assert.False(Directory.Exists(Drive & "jsmaccount_c/ExeFiles"))
    End Sub

    <Fact>
    Public Sub FormUpdateNewCopiesTheUpdateIntoItsOwnFolder()
        ' The "new" argument opens the form captioned "Evraro UpdateNew", which updates the folder
        ' the exe sits in, JSMACCOUNT_A.
        Start("new", "Evraro UpdateNew")
        X("key Return")
        X("mousemove --window " & WaitFor(Function() X("search --onlyvisible --name ^&Update$")) & " 20 10 click 1")
        Assert.Equal("SucessFully Updated", Box())
        For Each f In {"Evraro.exe", "Js.dll", "Help/Index.txt", "Sales.rpt", "Stock.rpt"}
            Assert.Equal("new", File.ReadAllText(Drive & "JSMACCOUNT_A/" & f))
        Next
    End Sub

    <Fact>
    Public Sub UpdateRefusesAnEmptyDriveAndAQuoteInAName()
        ' The folder really exists, so the refusal comes from the name check and not from a
        ' missing folder.
        Directory.CreateDirectory(Drive & "JSMACCOUNT_""Q")
        Start("", "DallaZo")
        ' In the xdotool argument string, \" becomes a literal quote, so JSMACCOUNT_"Q is what
        ' gets typed.
        X("key Return End shift+Home") : X("type JSMACCOUNT_\""Q") : X("key Return") : X("type changeme") : X("key Return")
        WaitFor(Function() X("search --onlyvisible --name ^&Update$"))
        ' Space presses the focused Update button.
        X("key space")
        Assert.Equal("Invalid Folder Name", Box())
        ' The program is killed and awaited, so the next Start finds only one main window.
        App.Kill()
        App.WaitForExit()
        Start("", "DallaZo")
        ' Return twice keeps the folder as shown.
        X("key Return Return") : X("type changeme") : X("key Return")
        WaitFor(Function() X("search --onlyvisible --name ^&Update$"))
        ' Back to the drive, emptied; Alt+U clicks Update without leaving it (its Leave lists the drive).
        X("key shift+Tab shift+Tab shift+Tab End shift+Home BackSpace alt+u")
        Assert.Equal("Select Drive", Box())
        ' No Stock.rpt exists anywhere under the drive, so nothing was copied.
        Assert.Empty(Directory.GetFiles(Drive, "Stock.rpt", SearchOption.AllDirectories))
    End Sub

    ''' <summary>Updates the folder through Form_Update, as a user does.</summary>
    Private Sub Update(folder As String)
        Start("", "DallaZo")
        ' The password is typed in capitals here, while the other tests use lower case; both are
        ' expected to open Update.
        X("key Return End shift+Home") : X("type " & folder) : X("key Return") : X("type CHANGEME") : X("key Return")
        X("mousemove --window " & WaitFor(Function() X("search --onlyvisible --name ^&Update$")) & " 20 10 click 1")
        ' The first box shows the backup command line. winrar is found first in the stubs folder
        ' on PATH.
        Assert.StartsWith("winrar a ", Box())
        Assert.Equal("SucessFully Updated", Box())
        ' After success the program is expected to close itself within 10 seconds.
        Assert.True(App.WaitForExit(10000))
    End Sub

    ''' <summary>Starts the installed program with the argument, and gives the keyboard to its window.</summary>
    Private Sub Start(arg As String, caption As String)
        ' Environment variables can only be set when UseShellExecute is False.
        Dim psi As New ProcessStartInfo("mono", $"""{Exe}"" {arg}") With {.UseShellExecute = False}
        ' The stubs folder lies three levels above the test output folder. It goes first on PATH
        ' so its programs win over installed ones.
        psi.EnvironmentVariables("PATH") = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../stubs")) & ":" & psi.EnvironmentVariables("PATH")
        ' MONO_IOMAP=all lets Mono resolve Windows-style paths with backslashes and mixed case.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        App = Process.Start(psi)
        ' This waits for the top-level window whose name equals the caption exactly.
        Main = WaitFor(Function() X($"search --onlyvisible --maxdepth 1 --name ""^{caption}$"""))
        X("windowfocus --sync " & Main)
    End Sub

    ''' <summary>Copies the text of the message box that opens, presses its OK and returns the text.</summary>
    Private Function Box() As String
        ' The box is a top-level "DallaZo" window other than Main. While only Main exists,
        ' FirstOrDefault gives Nothing, which VB compares equal to "", so WaitFor keeps trying.
        Dim w = WaitFor(Function() X("search --onlyvisible --maxdepth 1 --name ^DallaZo$").Split(ChrW(10)).FirstOrDefault(Function(i) i <> Main))
        X("windowfocus --sync " & w & " key ctrl+c")
        Thread.Sleep(300)
        ' The clipboard can fill after the key press, so this polls until text arrives.
        Dim text = WaitFor(Function() Clipboard.GetText())
        X("mousemove --window " & X("search --onlyvisible --name ^OK$") & " 10 10 click 1")
        ' Waiting until the box is gone keeps the next Box call from finding the same window.
        WaitFor(Function() If(X("search --onlyvisible --maxdepth 1 --name ^DallaZo$").Contains(w), "", "closed"))
        ' Copied box text is a ruler, the caption, a ruler, then the message, so element 3 is the
        ' message.
        Return text.Split(ChrW(10))(3).Trim()
    End Function

    Private Shared Function X(args As String) As String
        ' Output is read fully before WaitForExit, so a full pipe cannot block xdotool.
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim out = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            ' Trimming makes a command with no output return "", which WaitFor takes as not yet.
            Return out.Trim()
        End Using
    End Function

    Private Shared Function WaitFor(f As Func(Of String)) As String
        ' 100 tries at 200 ms each give about 20 seconds plus the time f takes.
        For i = 1 To 100
            Dim r = f()
            If r <> "" Then Return r
            Thread.Sleep(200)
        Next
        Throw New TimeoutException()
    End Function

    Private Shared Sub Put(file As String, text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
    End Sub
End Class

''' <summary>
''' All tests share one X display, the clipboard and /C/jupdate, so the collection runs them one at
''' a time and never beside other collections.
''' </summary>
<CollectionDefinition("DallaZo", DisableParallelization:=True)>
Public Class DallaZoCollection
End Class
