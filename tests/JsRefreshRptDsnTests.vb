Imports CRAXDDRT

Public Class JsRefreshRptDsnTests
    ' A main report with two tables and, in its second section, a subreport with two tables of its own.
    Private Shared Function MainReport(ByRef subRpt As Report) As Report
        Dim rpt As New Report(), sect As New Section()
        subRpt = New Report()
        rpt.Database.Tables.Add("Ledger")
        rpt.Database.Tables.Add("Party")
        subRpt.Database.Tables.Add("Bill")
        subRpt.Database.Tables.Add("BillItem")
        sect.ReportObjects.Add(New SubreportObject("Bills", subRpt))
        ' An empty first section means the subreport is found only by looking past it.
        rpt.Sections.Add(New Section())
        rpt.Sections.Add(sect)
        Return rpt
    End Function

    ''' <summary>
    ''' Checks the four connection properties of every table, that its location was set exactly
    ''' once, and that locations follow the given names in order; the count after the loop catches
    ''' tables that are missing or extra.
    ''' </summary>
    Private Shared Sub AssertPointedAtDsn(ByVal tables As DatabaseTables, ByVal locations As String())
        Dim i As Integer = 0
        For Each t As DatabaseTable In tables
            Assert.Equal("JS_ACC", t.ConnectionProperties.Item("DSN").Value)
            Assert.Equal("sa", t.ConnectionProperties.Item("User ID").Value)
            Assert.Equal("secret", t.ConnectionProperties.Item("Password").Value)
            Assert.Equal("ACC2024", t.ConnectionProperties.Item("Database").Value)
            Assert.Equal(1, t.LocationSets)
            ' Each table keeps its own name as its location.
            Assert.Equal(locations(i), t.Location)
            i += 1
        Next
        Assert.Equal(locations.Length, i)
    End Sub

    <Fact>
    Public Sub ReportAndSubreportTablesArePointedAtTheDsn()
        Dim subRpt As Report = Nothing
        Dim rpt As Report = MainReport(subRpt)
        Js_Refresh_Rpt_Dsn.Js_Refresh_Rpt_Dsn.RefreshReportData(rpt, "JS_ACC", "ACC2024", "sa", "secret", True)
        ' There is exactly one log-on, on the main report, with the ODBC driver file first, then
        ' DSN, database, user and password.
        Assert.Equal({"pdsODbc.dll", "JS_ACC", "ACC2024", "sa", "secret"}, Assert.Single(rpt.Database.LogOnServerCalls))
        ' The subreport is not logged on by itself, even though its tables are repointed.
        Assert.Empty(subRpt.Database.LogOnServerCalls)
        AssertPointedAtDsn(rpt.Database.Tables, {"Ledger", "Party"})
        AssertPointedAtDsn(subRpt.Database.Tables, {"Bill", "BillItem"})
    End Sub

    <Fact>
    Public Sub WithoutSubReportsTheSubreportTablesAreLeftAlone()
        Dim subRpt As Report = Nothing
        Dim rpt As Report = MainReport(subRpt)
        Js_Refresh_Rpt_Dsn.Js_Refresh_Rpt_Dsn.RefreshReportData(rpt, "JS_ACC", "ACC2024", "sa", "secret", False)
        AssertPointedAtDsn(rpt.Database.Tables, {"Ledger", "Party"})
        For Each t As DatabaseTable In subRpt.Database.Tables
            ' A DSN still null and no location set show that the subreport tables were never
            ' touched.
            Assert.Null(t.ConnectionProperties.Item("DSN").Value)
            Assert.Equal(0, t.LocationSets)
        Next
    End Sub
End Class
