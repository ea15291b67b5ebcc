' Example: a sales register report with a bills subreport, pointed at the company's DSN before it is
' shown, then the connection properties that were set on each table. Runs on the Crystal stand-in.
Imports CRAXDDRT

Module Program
    Sub Main()
        Dim bills As New Report()
        bills.Database.Tables.Add("Bill")
        bills.Database.Tables.Add("BillItem")
        Dim register As New Report()
        register.Database.Tables.Add("Ledger")
        register.Database.Tables.Add("Party")
        register.Sections.Add(New Section())
        register.Sections(0).ReportObjects.Add(New SubreportObject("Bills", bills))

        Js_Refresh_Rpt_Dsn.Js_Refresh_Rpt_Dsn.RefreshReportData(register, "JS_ACC", "ACC2024", "sa", "secret", True)

        Console.WriteLine("Logged on: " & String.Join(", ", register.Database.LogOnServerCalls(0)))
        Print("Report", register)
        Print("Subreport Bills", bills)
    End Sub

    Private Sub Print(ByVal name As String, ByVal rpt As Report)
        For Each t As DatabaseTable In rpt.Database.Tables
            Console.Write("{0}, table {1}:", name, t.Location)
            For Each p In {"DSN", "User ID", "Password", "Database"}
                Console.Write(" {0}={1}", p, t.ConnectionProperties.Item(p).Value)
            Next
            Console.WriteLine()
        Next
    End Sub
End Module
