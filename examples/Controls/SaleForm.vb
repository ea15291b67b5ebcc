' Example: a sales screen using the controls as the application's screens do. It shows the window and
' prints what it shows; with --close it closes itself once it has printed.
Imports Js_DataGridView
Imports Js_MaskDate
Imports Js_RadioButton
Imports Js_TextBox

Public Class SaleForm
    Inherits Form

    Private ReadOnly billDate As New Js1_MaskDate() With {.Mask = "00/00/0000", .Location = New Point(90, 10)}
    Private ReadOnly party As New Js1_textbox() With {.Location = New Point(90, 40), .Width = 200}
    Private ReadOnly cash As New Js1_RadioButton() With {.Text = "Cash", .Location = New Point(90, 70)}
    Private ReadOnly credit As New Js1_RadioButton() With {.Text = "Credit", .Location = New Point(200, 70)}
    Private ReadOnly items As New Js1_DataGridView() With {.Location = New Point(10, 100), .Size = New Size(380, 120)}
    Private ReadOnly status As New Label() With {.Location = New Point(10, 230), .Width = 380}
    Private ReadOnly closeWhenShown As Boolean

    Public Shared Sub Main(ByVal args As String())
        Application.Run(New SaleForm(Array.IndexOf(args, "--close") >= 0))
    End Sub

    Public Sub New(ByVal closeWhenShown As Boolean)
        Me.closeWhenShown = closeWhenShown
        Text = "Sale"
        ClientSize = New Size(400, 260)
        ' The accounting year a bill date must fall in.
        Class_chek_date.a_xy_msk("01/04/2024", "31/03/2025")
        party.Required = True
        party.Validation = "^[A-Z][A-Z0-9 .&-]*$"
        AddHandler party.ValidateError, Sub(message) status.Text = "Party: " & message
        items.AllowUserToAddRows = False
        items.Columns.Add(New NoEnterColumn() With {.Name = "Item", .HeaderText = "Item", .Width = 200})
        items.Columns.Add("Metres", "Metres")
        items.Rows.Add("COTTON POPLIN", "120")
        items.Rows.Add("DENIM 12 OZ", "80")
        Controls.AddRange(New Control() {New Label() With {.Text = "Bill date", .Location = New Point(10, 13)}, billDate,
                                         New Label() With {.Text = "Party", .Location = New Point(10, 43)}, party,
                                         cash, credit, items, status})
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        billDate.Text = "15/08/2024"
        cash.Checked = True
        ' The party is left blank: the required box refuses it and the screen says why.
        ValidateChildren()
        Console.WriteLine("Bill date [{0}]: {1}", billDate.Mask, billDate.Text)
        PrintParty()
        Console.WriteLine("Status: " & status.Text)
        For Each r As Js1_RadioButton In {cash, credit}
            Console.WriteLine("{0}: checked {1}, back colour {2}", r.Text, r.Checked, r.BackColor.Name)
        Next
        For Each row As DataGridViewRow In items.Rows
            Console.WriteLine("Row {0}: {1} ({2}), {3} m", row.Index + 1, row.Cells(0).Value, row.Cells(0).GetType().Name, row.Cells(1).Value)
        Next
        ' Once a party is entered the screen passes its checks and can close.
        party.Text = "SHAH TEXTILES"
        Console.WriteLine("Screen valid: {0}", ValidateChildren())
        PrintParty()
        If closeWhenShown Then Close()
    End Sub

    Private Sub PrintParty()
        Console.WriteLine("Party (required, {0}): '{1}', back colour {2}", party.Validation, party.Text, party.BackColor.Name)
    End Sub
End Class
