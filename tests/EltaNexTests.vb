Imports EltaNex.EltaNex
Imports Js_TextBox

''' <summary>EltaNex's helpers that need no database: form states, key filters, dates, amounts, grids and lists.</summary>
Public Class EltaNexTests
    ''' <summary>
    ''' Named sets Name because the form-wide helpers tested here pick controls by their names.
    ''' </summary>
    Private Shared Function Named(Of T As {Control, New})(name As String) As T
        Return New T() With {.Name = name}
    End Function

    Private Shared Function Enabled(ParamArray cs As Control()) As Boolean()
        Return cs.Select(Function(c) c.Enabled).ToArray()
    End Function

    <Fact>
    Public Sub ButtonsFollowTheNewSaveAndExitStates()
        ' The names mix cases (btn_New, BTN_EDIT), so the name match ignores case. notButton is a
        ' TextBox named btn_new, and no call below changes it, so only buttons are switched.
        Dim nw = Named(Of Button)("btn_New"), ed = Named(Of Button)("BTN_EDIT"), del = Named(Of Button)("btn_del"),
            ex = Named(Of Button)("btn_exit"), sv = Named(Of Button)("btn_sv"), cn = Named(Of Button)("btn_cn"),
            other = Named(Of Button)("btn_go"), notButton = Named(Of TextBox)("btn_new")
        Using f = ShowForm(nw, ed, del, ex, sv, cn, other, notButton)
            ' BtnNewDisable disables new, edit, delete and exit and leaves save, cancel and other
            ' buttons enabled.
            BtnNewDisable(f)
            Assert.Equal({False, False, False, False, True, True, True, True}, Enabled(nw, ed, del, ex, sv, cn, other, notButton))
            ' BtnNewEnable reverses this, disabling save and cancel.
            BtnNewEnable(f)
            Assert.Equal({True, True, True, True, False, False, True, True}, Enabled(nw, ed, del, ex, sv, cn, other, notButton))
            ' BtnNewExit keeps only new and exit enabled among the buttons, disabling btn_go too.
            BtnNewExit(f)
            Assert.Equal({True, False, False, True, False, False, False, True}, Enabled(nw, ed, del, ex, sv, cn, other, notButton))
        End Using
    End Sub

    <Fact>
    Public Sub TextComboAndCheckBoxesAreDisabledAndEnabledByKind()
        ' js is a Js1_textbox, which TxtDisable switches just like a plain TextBox.
        Dim tb As New TextBox(), js As New Js1_textbox(), cbo As New ComboBox(), chk As New CheckBox(), btn As New Button()
        Using f = ShowForm(tb, js, cbo, chk, btn)
            TxtDisable(f, "F")
            Assert.Equal({False, False, True, True, True}, Enabled(tb, js, cbo, chk, btn))
            ' The flag is read without regard to case: "f" and "F" both disable.
            CboDisable(f, "f")
            ChkDisable(f, "F")
            Assert.Equal({False, False, False, False, True}, Enabled(tb, js, cbo, chk, btn))
            TxtDisable(f, "T")
            CboDisable(f, "T")
            ChkDisable(f, "t")
            Assert.Equal({True, True, True, True, True}, Enabled(tb, js, cbo, chk, btn))
        End Using
    End Sub

    ''' <summary>
    ''' name, pm, cbo and plain go inside a GroupBox, while outside sits directly on the form. ByRef
    ''' hands each control back so the tests can check it.
    ''' </summary>
    Private Shared Function GroupForm(ByRef name As Js1_textbox, ByRef pm As Js1_textbox, ByRef cbo As ComboBox,
                                      ByRef plain As TextBox, ByRef outside As Js1_textbox) As Form
        name = New Js1_textbox() With {.Name = "txt_name", .Text = "RAMESH"}
        pm = New Js1_textbox() With {.Name = "Txt_Pm_1", .Text = "NET 30"}
        cbo = New ComboBox() With {.Name = "cbo_city", .Text = "SURAT"}
        plain = New TextBox() With {.Name = "txt_note", .Text = "note"}
        outside = New Js1_textbox() With {.Name = "txt_code", .Text = "12"}
        Dim grp As New GroupBox() With {.Height = 200}
        grp.Controls.AddRange({name, pm, cbo, plain})
        Return ShowForm(grp, outside)
    End Function

    <Fact>
    Public Sub TxtNullClearsTheGroupsEntriesButKeepsThePaymentTerms()
        Dim name As Js1_textbox = Nothing, pm As Js1_textbox = Nothing, cbo As ComboBox = Nothing, plain As TextBox = Nothing, outside As Js1_textbox = Nothing
        Using f = GroupForm(name, pm, cbo, plain, outside)
            ' TxtNull clears the Js1_textbox and combo inside the group. It keeps Txt_Pm_1, the
            ' plain TextBox and the box outside the group.
            TxtNull(f)
            Assert.Equal({"", "NET 30", "", "note", "12"}, {name.Text, pm.Text, cbo.Text, plain.Text, outside.Text})
        End Using
    End Sub

    <Fact>
    Public Sub TxtDesableGrpSwitchesTheGroupsEntries()
        Dim name As Js1_textbox = Nothing, pm As Js1_textbox = Nothing, cbo As ComboBox = Nothing, plain As TextBox = Nothing, outside As Js1_textbox = Nothing
        Using f = GroupForm(name, pm, cbo, plain, outside)
            ' Only the group's Js1_textbox and combo controls switch, the payment-terms box among
            ' them. The plain TextBox and the outside box stay enabled.
            TxtDesable_Grp(f, "f")
            Assert.Equal({False, False, False, True, True}, Enabled(name, pm, cbo, plain, outside))
            TxtDesable_Grp(f, "T")
            Assert.Equal({True, True, True, True, True}, Enabled(name, pm, cbo, plain, outside))
        End Using
    End Sub

    <Fact>
    Public Sub OnlynumLetsThroughDigitsSignsPointAndBackspace()
        Dim amt As New TextBox(), qty As New TextBox()
        AddHandler amt.KeyPress, Sub(s, e) Onlynum(e, True)
        AddHandler qty.KeyPress, Sub(s, e) Onlynumeric09(e, True)
        Using f = ShowForm(amt, qty)
            Focus(amt)
            ' Onlynum refuses "a" and "x" but lets "+" through. The backspace then removes "+",
            ' leaving -12.5.
            Type(f, "-12a.5+x" & ChrW(8))
            Assert.Equal("-12.5", amt.Text)
            Focus(qty)
            ' Onlynumeric09 also refuses "-" and ".", giving 123. The backspace drops 3, and 9
            ' follows.
            Type(f, "1-2.a3" & ChrW(8) & "9")
            Assert.Equal("129", qty.Text)
        End Using
    End Sub

    ''' <summary>
    ''' en-GB makes dates day first and uses "." as the decimal point.
    ''' </summary>
    Private Shared Sub GbCulture()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
    End Sub

    <Fact>
    Public Sub DatePlusShowsTheDateDaysLater()
        GbCulture()
        Dim d As New MaskedTextBox("00/00/0000")
        ' 30 Dec 2023 plus 5 days is 4 Jan 2024, shown day first. The next call's one day back
        ' from 1 Mar 2024 lands on the leap day.
        DatePlus(#12/30/2023#, 5, d)
        Assert.Equal("04/01/2024", d.Text)
        DatePlus(#3/1/2024#, -1, d)
        Assert.Equal("29/02/2024", d.Text)
    End Sub

    <Fact>
    Public Sub SetDateBritisSwapsDayAndMonth()
        Dim src As New MaskedTextBox("00/00/0000") With {.Text = "29/02/2024"}, dst As New TextBox()
        ' The day-first text in src is written month first into dst.
        Set_Date_Britis(dst, src)
        Assert.Equal("02/29/2024", dst.Text)
        src.Text = "05/11/2023"
        Set_Date_Britis(dst, src)
        Assert.Equal("11/05/2023", dst.Text)
    End Sub

    <Fact>
    Public Sub AmtOfPerGivesThePercentageOfTheAmountAndKeepsItForNoRate()
        GbCulture()
        Dim amt = ""
        ' 12.5% of 2000 is 250. Next, 5% of 99.9 is 4.995, with no rounding. An empty rate leaves
        ' amt as it was.
        Amt_Of_Per(amt, "12.5", "2000")
        Assert.Equal("250", amt)
        Amt_Of_Per(amt, "5", "99.9")
        Assert.Equal("4.995", amt)
        Amt_Of_Per(amt, "", "3000")
        Assert.Equal("4.995", amt)
    End Sub

    <Fact>
    Public Sub SetFormatFormatsTheTextAsANumber()
        GbCulture()
        Dim a = "1234.5", b = "7", c = "abc"
        ' "abc" is no number and comes out as 0.00 in the given format.
        SetFormat(a, "0.00")
        SetFormat(b, "0.000")
        SetFormat(c, "0.00")
        Assert.Equal({"1234.50", "7.000", "0.00"}, {a, b, c})
    End Sub

    <Fact>
    Public Sub DgvRowsRemoveLeavesOnlyTheNewRow()
        Dim g As New DataGridView()
        g.Columns.Add("item", "Item")
        g.Columns.Add("qty", "Qty")
        g.Rows.Add("A", 1)
        g.Rows.Add("B", 2)
        g.Rows.Add("C", 3)
        ' Every data row goes. The grid's default AllowUserToAddRows keeps the new row, so one row
        ' remains.
        Dgv_Rows_Remove(g)
        Assert.Equal(1, g.Rows.Count)
        Assert.True(g.Rows(0).IsNewRow)
    End Sub

    <Fact>
    Public Sub ListViewKeysCheckToggleAllAndNone()
        Dim lv As New ListView() With {.View = View.Details, .CheckBoxes = True, .Height = 100}
        lv.Columns.Add("Party", 100)
        lv.Items.AddRange({New ListViewItem("A"), New ListViewItem("B"), New ListViewItem("C")})
        Dim go = 0
        ' go is shared with the handler through the lambda, which lets the test read the value
        ' Lst_Vw_All_Keydown sets.
        AddHandler lv.KeyDown, Sub(s, e) Lst_Vw_All_Keydown(e, lv, go)
        Dim checkedItems = Function() lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Checked).ToArray()
        Using f = ShowForm(lv)
            Focus(lv)
            ' Enter with nothing selected checks nothing, yet ends the list's turn.
            Press(f, Keys.Enter)
            Assert.Equal({False, False, False}, checkedItems())
            Assert.Equal(2, go)
            lv.Items(1).Selected = True
            ' Left toggles the selected item's check: the first press checks B and the second
            ' unchecks it. F1 then checks all items and F2 clears them all. Enter checks the
            ' selected item.
            Press(f, Keys.Left)
            Assert.Equal({False, True, False}, checkedItems())
            Press(f, Keys.Left)
            Assert.Equal({False, False, False}, checkedItems())
            Press(f, Keys.F1)
            Assert.Equal({True, True, True}, checkedItems())
            Press(f, Keys.F2)
            Assert.Equal({False, False, False}, checkedItems())
            lv.Items(1).Selected = False
            lv.Items(2).Selected = True
            Press(f, Keys.Enter)
            Assert.Equal({False, False, True}, checkedItems())
        End Using
    End Sub

    ''' <summary>
    ''' The reader is returned already on its first row. Each Ed_Txt or Ed_Grd_Col call uses the
    ''' current row and moves on, as the Party then Broker labels show.
    ''' </summary>
    Private Shared Function Layout(ParamArray rows As Object()()) As DataTableReader
        Dim t As New DataTable()
        t.Columns.Add("dispname", GetType(String))
        t.Columns.Add("yes_no", GetType(String))
        t.Columns.Add("disp_width", GetType(Integer))
        t.Columns.Add("disp_idx", GetType(Integer))
        For Each r In rows
            t.Rows.Add(r)
        Next
        Dim rd = t.CreateDataReader()
        rd.Read()
        Return rd
    End Function

    <Fact>
    Public Sub EdTxtLabelsEachBoxFromItsLayoutRowAndHidesTheUnwanted()
        Dim lbl1 As New Label(), txt1 As New TextBox(), lbl2 As New Label(), txt2 As New TextBox()
        ' yes_no decides visibility: "Y" shows the pair and "N" hides both the label and the box.
        Dim rd = Layout({"Party", "Y", 0, 0}, {"Broker", "N", 0, 0})
        Using f = ShowForm(lbl1, txt1, lbl2, txt2)
            Ed_Txt(txt1, lbl1, rd)
            Ed_Txt(txt2, lbl2, rd)
            Assert.Equal({"Party", "Broker"}, {lbl1.Text, lbl2.Text})
            Assert.Equal({True, True, False, False}, {lbl1.Visible, txt1.Visible, lbl2.Visible, txt2.Visible})
        End Using
    End Sub

    <Fact>
    Public Sub EdGrdColSetsEachColumnFromItsLayoutRow()
        ' Laid out as the columns stand before they join the grid: Mono's grid renumbers display indexes its own way.
        Dim cols = {New DataGridViewTextBoxColumn(), New DataGridViewTextBoxColumn(), New DataGridViewTextBoxColumn()}
        ' dispname sets HeaderText, disp_width sets Width, disp_idx sets DisplayIndex, and "N" in
        ' yes_no hides the column.
        Dim rd = Layout({"Item", "Y", 150, 2}, {"Qty", "Y", 60, 0}, {"Rate", "N", 70, 1})
        For Each c In cols
            Ed_Grd_Col(c, rd)
        Next
        Assert.Equal({"Item", "Qty", "Rate"}, cols.Select(Function(c) c.HeaderText))
        Assert.Equal({150, 60, 70}, cols.Select(Function(c) c.Width))
        Assert.Equal({2, 0, 1}, cols.Select(Function(c) c.DisplayIndex))
        Assert.Equal({True, True, False}, cols.Select(Function(c) c.Visible))
    End Sub
End Class
