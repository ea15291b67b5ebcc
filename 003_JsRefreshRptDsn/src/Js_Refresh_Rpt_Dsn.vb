' Re-points a Crystal Reports runtime report at an ODBC data source. It logs the report on to the
' server, then writes the DSN, user, password and database into the connection properties of each
' table. When SubRpt is True, it repeats the same table loop for every subreport found in the
' report's sections. The My namespace part holds the settings class, whose shared default instance
' is synchronized and, in Windows Forms projects, is saved on application shutdown.
Option Strict Off
Option Explicit On
Imports CRAXDDRT
Imports System
Imports CrystalDecisions.Shared
Public Class Js_Refresh_Rpt_Dsn
    ''' <summary>
    ''' Nothing is returned; the report object passed in is changed in place, including any
    ''' subreports when SubRpt is True.
    ''' </summary>
    Public Shared Sub RefreshReportData(ByRef ViewRpt As CRAXDDRT.Report, ByVal JDsnName As String, ByVal JDb_Name As String, ByVal J_User_Id As String, ByVal J_User_Pass As String, Optional ByVal SubRpt As Boolean = False)
        ' Logs on once at report level, passing the ODBC driver library name, before the per-table
        ' properties are set.
        ViewRpt.Database.LogOnServer("pdsODbc.dll", JDsnName, JDb_Name, J_User_Id, J_User_Pass)

        Dim J_ConnPrpty As CRAXDDRT.ConnectionProperty
        Dim J_DbTable As CRAXDDRT.DatabaseTable
        ' One-based index into Tables, kept in step with the For Each loop so that the second
        ' table visited is Item(2).
        Dim Counter As Integer = 1
        Dim reportObject As Object
        Dim Sect As CRAXDDRT.Section
        For Each J_DbTable In ViewRpt.Database.Tables
            ' Replaces the loop variable with the item at Counter; for a three-table report
            ' Counter runs 1, 2, 3 and each table is fetched by index.
            J_DbTable = ViewRpt.Database.Tables.Item(Counter)
            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("DSN")
            J_ConnPrpty.Value = JDsnName
            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("User ID")
            J_ConnPrpty.Value = J_User_Id
            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("Password")
            J_ConnPrpty.Value = J_User_Pass
            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("Database")
            J_ConnPrpty.Value = JDb_Name

            Dim loc As String
            loc = J_DbTable.Location
            ' Assigns the unchanged Location back so that the table's Location setter runs after
            ' its connection properties have been changed.
            J_DbTable.Location = loc
            Counter = Counter + 1
        Next

        If SubRpt = True Then
            Dim VwRpt As CRAXDDRT.Report
            For Each Sect In ViewRpt.Sections
                For Each reportObject In Sect.ReportObjects
                    ' Kind is read by late binding, which Option Strict Off allows, since
                    ' reportObject is typed Object.
                    If reportObject.Kind = ReportObjectKind.SubreportObject Then
                        ' Restarts the table index at 1 for each subreport's own Tables
                        ' collection.
                        Counter = 1
                        ' Opens the subreport by name, then applies the same four properties and
                        ' Location rewrite as the main report.
                        VwRpt = ViewRpt.OpenSubreport(CStr(reportObject.SubreportName))
                        For Each J_DbTable In VwRpt.Database.Tables
                            J_DbTable = VwRpt.Database.Tables.Item(Counter)
                            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("DSN")
                            J_ConnPrpty.Value = JDsnName
                            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("User ID")
                            J_ConnPrpty.Value = J_User_Id
                            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("Password")
                            J_ConnPrpty.Value = J_User_Pass
                            J_ConnPrpty = J_DbTable.ConnectionProperties.Item("Database")
                            J_ConnPrpty.Value = JDb_Name

                            Dim loc As String
                            loc = J_DbTable.Location
                            J_DbTable.Location = loc
                            Counter = Counter + 1
                        Next
                    End If
                Next
            Next


        End If


    End Sub

End Class
Namespace My

    Partial Friend Class MyApplication
    End Class

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Single shared instance, wrapped by Synchronized so that settings values can be read and
        ''' written from several threads.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Saves only when the application is set to save settings on exit.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   ' Checked once outside the lock and again inside it, so the Shutdown handler is
                   ' attached only once even if several threads read Default at the same time.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace
