Imports System.Data
Imports System.Linq
Imports Js_DataGridView
Imports SybeLor.LibAlveZo.BusinessLogic

''' <summary>Part 009's common business functions through the SQL Server stand-in: lists, checks and lookups.</summary>
Public Class ComFunctionTests
    Implements IDisposable
    ' Dismisses every message box a test makes; a box that the test did not read and clear fails it.
    Private ReadOnly boxes As New MsgBoxWatcher()

    ''' <summary>
    ''' The watcher is disposed before the assertion runs, so it is released even when the assertion
    ''' throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        Assert.Empty(boxes.Texts)
    End Sub

    ' A receipt's lines with the receipt's date and book, as a screen hands the adjustment checks their source.
    Private Const CashLines As String = "(SELECT R.*, M.REC_DATE, M.BOOK FROM T_CASH_RPD R JOIN VW_T_CASH_MN M ON M.CO_PATH = R.CO_PATH AND M.ENT_NO = R.ENT_NO) V"
    ''' <summary>
    ''' This is the agency form of the receipt-line source. It carries the receipt's SRAL_NO instead
    ''' of a book, which is why the agency message shows Sral No 11, taken from receipt 2 and not
    ''' from its line.
    ''' </summary>
    Private Const AgencyLines As String = "(SELECT R.*, M.REC_DATE, M.SRAL_NO FROM T_AGENCY_CASH_RPD R JOIN T_AGENCY_CASH_MN M ON M.CO_PATH = R.CO_PATH AND M.ENT_NO = R.ENT_NO) V"

    ''' <summary>Company T9CF: colours 1-3 (colour 4 is another company's), books 9011-9013, accounts, a receipt adjusting bill 5.</summary>
    Private Shared Function Setup() As BLogic_Com_Function
        ' Db.UseCompany picks the company the business code filters on. The deletes clear both
        ' T9CF and T9ZY, so every run starts from the same rows whatever an earlier run left
        ' behind.
        Db.UseCompany("T9CF")
        For Each t In {"MST_COLOUR", "MST_AC_MAST", "MST_STATION", "T_CASH_MN", "T_CASH_RPD", "T_SL_RETU", "T_JV_GST_BILL", "T_TRANDATA", "T_AGENCY_CASH_MN", "T_AGENCY_CASH_RPD", "T_AGENCY_TRANDATA", "I_JOB_IT"}
            Db.Execute("DELETE FROM " & t & " WHERE CO_PATH IN ('T9CF', 'T9ZY')")
        Next
        ' MST_BOOK_MN has no CO_PATH column, so its test rows are cleared by the code range
        ' 9010-9019 that this class keeps for itself.
        Db.Execute("DELETE FROM MST_BOOK_MN WHERE BOOK_CODE BETWEEN 9010 AND 9019")
        ' Colour 4 under T9ZY checks the company filter: no T9CF combo or list may show it, and
        ' code 4 is still free for T9CF's duplicate check.
        Seed("INSERT INTO MST_COLOUR (CO_PATH, COLOUR_CODE, COLOUR_NAME, NOTE1) VALUES (@p0, @p1, @p2, @p3)",
             {"T9CF", 1, "RED", "dark"}, {"T9CF", 2, "BLUE", "sky"}, {"T9CF", 3, "GREEN", "leaf"}, {"T9ZY", 4, "BLACK", "ink"})
        Seed("INSERT INTO MST_BOOK_MN (BOOK_CODE, BOOK_NAME) VALUES (@p0, @p1)", {9011, "SALES BOOK"}, {9012, "CASH BOOK"}, {9013, "BANK BOOK"})
        Db.Execute("INSERT INTO MST_STATION (CO_PATH, ST_CODE, ST_NAME) VALUES ('T9CF', 1, 'SURAT')")
        ' Account 20 opens at 1000 DR and account 21 at 400 CR, with station 1. The address and
        ' closing-balance test builds on these values.
        Seed("INSERT INTO MST_AC_MAST (CO_PATH, AC_CODE, AC_NAME, ADD_1, ADD_2, ST_CODE, PHONE_O, MOBILE, OP_BAL, OP_DRCR) VALUES ('T9CF', @p0, @p1, @p2, @p3, 1, @p4, @p5, @p6, @p7)",
             {10, "CASH", "", "", "", "", 0, "DR"}, {20, "PARTY A", "Ring Road", "Market 4", "0261-2", "98250", 1000, "DR"}, {21, "PARTY B", "", "", "", "", 400, "CR"})
        ' Bill 5 of type 1SL debits account 20 with 500 on 10 May and stays pending (P). Entry 1
        ' of type 1CB credits the same account with 200 on 11 May.
        Seed("INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, AC_CODE, DR_AMOUNT, CR_AMOUNT, ENT_DATE, PEND) VALUES ('T9CF', @p0, @p1, 0, @p2, @p3, @p4, @p5, @p6)",
             {"1SL", 5, 20, 500, 0, New Date(2024, 5, 10), "P"}, {"1CB", 1, 20, 0, 200, New Date(2024, 5, 11), "C"})
        Db.Execute("INSERT INTO T_CASH_MN (CO_PATH, ENT_NO, TR_CODE, REC_DATE) VALUES ('T9CF', 1, 10, @p0)", New Date(2024, 5, 19))
        Seed("INSERT INTO T_CASH_RPD (CO_PATH, ENT_NO, NO_SR, XX_ENT, SP_TYPE, NEW, ADJUST, TOT_DISC, SRAL_NO, STATUS, BILL_DATE) VALUES ('T9CF', 1, @p0, 5, '1SL', @p1, @p2, @p3, 7, 'X', @p4)",
             {1, "N", 100, 10, New Date(2024, 5, 10)}, {2, "O", 50, 0, New Date(2024, 5, 10)})
        ' Bill 5 has two returns: entry 3 is new and worth 30, entry 4 is old and worth 99. Only
        ' the new one is counted and reported.
        Seed("INSERT INTO T_SL_RETU (CO_PATH, ENT_NO, XX_ENT, OLD_NEW, NET_TOT, SRAL_NO, BILL_DATE) VALUES ('T9CF', @p0, 5, @p1, @p2, 4, @p3)",
             {3, "N", 30, New Date(2024, 5, 12)}, {4, "O", 99, New Date(2024, 5, 13)})
        ' A journal adjusts 20 of bill 5, the third part of the 190 total.
        Db.Execute("INSERT INTO T_JV_GST_BILL (CO_PATH, ENT_NO, SP_TYPE, XX_ENT, NEW, ADJUST) VALUES ('T9CF', 6, '1SL', 5, 'N', 20)")
        ' Agency receipt 2 is dated 20 May, ten days after the bill, and carries Sral No 11.
        Db.Execute("INSERT INTO T_AGENCY_CASH_MN (CO_PATH, ENT_NO, SRAL_NO, REC_DATE) VALUES ('T9CF', 2, 11, @p0)", New Date(2024, 5, 20))
        Db.Execute("INSERT INTO T_AGENCY_CASH_RPD (CO_PATH, ENT_NO, NO_SR, XX_ENT, SP_TYPE, NEW, ADJUST, BILL_DATE) VALUES ('T9CF', 2, 1, 5, '1SL', 'N', 80, @p0)", New Date(2024, 5, 10))
        ' The agency status of bill 5 is C, and the agency lookup message shows that status.
        Db.Execute("INSERT INTO T_AGENCY_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, PEND) VALUES ('T9CF', '1SL', 5, 0, 'C')")
        ' The job item sent under entry 8 is what the job-work lookup finds: Sral No 3, 12 pieces,
        ' quantity 110.5, CP P.
        Db.Execute("INSERT INTO I_JOB_IT (CO_PATH, ENT_NO, SR_NO, SND_ENTNO, SRAL_NO, IT_PCS, REC_QTY, CP) VALUES ('T9CF', 1, 1, 8, 3, 12, 110.5, 'P')")
        Return New BLogic_Com_Function()
    End Function

    Private Shared Sub Seed(sql As String, ParamArray rows As Object()())
        For Each r In rows
            Db.Execute(sql, r)
        Next
    End Sub

    ''' <summary>
    ''' This reads the control's bound DataTable in row order through its DisplayMember. The
    ''' expected arrays therefore check the order the fill method queried, not any sorting done by
    ''' the control.
    ''' </summary>
    Private Shared Function Shown(c As ListControl) As String()
        Return CType(c.DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(c.DisplayMember))).ToArray()
    End Function

    <Fact>
    Public Sub CombosAndListsShowTheRowsAsAsked()
        Dim com = Setup(), rep As New BLogic_Com_Reports_Function()
        Dim cbo As New ComboBox(), cboOrd As New ComboBox(), cboBook As New ComboBox(), lst As New ListBox(), lstBook As New ListBox()
        Dim lv As New ListView() With {.View = View.Details}, lvBook As New ListView() With {.View = View.Details}
        Using f = ShowForm(cbo, cboOrd, cboBook, lst, lstBook, lv, lvBook)
            ' FillCbo is expected to order by the display column, giving BLUE, GREEN, RED, and to
            ' leave out T9ZY's colour 4.
            com.FillCbo(cbo, "MST_COLOUR", "COLOUR_CODE", "COLOUR_NAME")
            Assert.Equal({"BLUE", "GREEN", "RED"}, Shown(cbo))
            ' After that sort, index 2 is RED, whose value member COLOUR_CODE is 1.
            cbo.SelectedIndex = 2
            Assert.Equal(1, CInt(cbo.SelectedValue))
            ' The order and filter arguments replace the default: codes below 3, highest first,
            ' give BLUE (2) and then RED (1).
            com.FillCbo_OrderBy(cboOrd, "MST_COLOUR", "COLOUR_CODE", "COLOUR_NAME", "COLOUR_CODE DESC", "COLOUR_CODE < 3")
            Assert.Equal({"BLUE", "RED"}, Shown(cboOrd))
            com.FillCbo_Without_CoPath(cboBook, "MST_BOOK_MN", "BOOK_CODE", "BOOK_NAME", "BOOK_CODE BETWEEN 9010 AND 9019")
            Assert.Equal({"BANK BOOK", "CASH BOOK", "SALES BOOK"}, Shown(cboBook))
            ' The fifth argument orders by code, so the names follow codes 1, 2, 3: RED, BLUE,
            ' GREEN.
            com.Fill_ListView(lst, "MST_COLOUR", "COLOUR_CODE", "COLOUR_NAME", "COLOUR_CODE")
            Assert.Equal({"RED", "BLUE", "GREEN"}, Shown(lst))
            com.Fill_ListView_Without_CoPath(lstBook, "MST_BOOK_MN", "BOOK_CODE", "BOOK_NAME", "BOOK_CODE", "BOOK_CODE BETWEEN 9010 AND 9019")
            Assert.Equal({"SALES BOOK", "CASH BOOK", "BANK BOOK"}, Shown(lstBook))
            ' The items are bound rows, so GetItemText goes through the display member to reach
            ' the book name.
            Assert.Equal("SALES BOOK", lstBook.GetItemText(lstBook.Items(0)))
            ' Each expected item shows the name column as the item text, then code and note as
            ' subitems, with rows sorted by name. "NULL" sits in the place where the other calls
            ' pass a filter.
            rep.DataSet_To_ListView(lv, "MST_COLOUR", "COLOUR_CODE,COLOUR_NAME,NOTE1", "COLOUR_NAME", "COLOUR_CODE", "COLOUR_NAME", "NULL", "NOTE1")
            Assert.Equal({"BLUE|2|sky", "GREEN|3|leaf", "RED|1|dark"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray())
            rep.DataSet_To_ListView_Without_CoPath(lvBook, "MST_BOOK_MN", "BOOK_CODE,BOOK_NAME", "BOOK_NAME", "BOOK_CODE", "BOOK_CODE DESC", "BOOK_CODE BETWEEN 9010 AND 9019")
            Assert.Equal({"BANK BOOK", "CASH BOOK", "SALES BOOK"}, lvBook.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
            ' The same list is refilled with a filter that matches no book. Expecting it empty
            ' means the earlier three items must be cleared first.
            rep.DataSet_To_ListView_Without_CoPath(lvBook, "MST_BOOK_MN", "BOOK_CODE,BOOK_NAME", "BOOK_NAME", "BOOK_CODE", "BOOK_CODE DESC", "BOOK_CODE = 9020")
            Assert.Empty(lvBook.Items)
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateChecksRefuseEmptyAndUsedValuesOfTheCompany()
        Dim com = Setup(), dup = "Duplicate value not allowed"
        ' An empty value is refused and the box says "Empty value not allowed".
        Assert.False(com.SearchID_One_Column("MST_COLOUR", "COLOUR_CODE", 1, "", ""))
        ' Code 2 is in use by T9CF. With "YES" and the column list, the box names the row it
        ' found: "Duplicate value not allowed BLUE".
        Assert.False(com.SearchID_One_Column("MST_COLOUR", "COLOUR_CODE", 1, "2", "", "NULL", "NUMERIC", "YES", "COLOUR_CODE,COLOUR_NAME"))
        ' With mode 2 and the old value equal to the new one, a row keeps its own code.
        Assert.True(com.SearchID_One_Column("MST_COLOUR", "COLOUR_CODE", 2, "2", "2"))
        ' Code 4 exists only under T9ZY, so it is free for T9CF.
        Assert.True(com.SearchID_One_Column("MST_COLOUR", "COLOUR_CODE", 1, "4", ""))
        ' The box adds two line feeds, eight spaces and "At Code 1", built from the label "Code "
        ' and the COLOUR_CODE of the row named RED.
        Assert.False(com.SearchID_MultiColumn("MST_COLOUR", 1, "COLOUR_NAME", "RED", "", "NULL", "YES", "COLOUR_CODE", "Code "))
        ' A single blank counts as empty and is refused. The final box list has no entry for this
        ' call, so with "NO" it is expected to stay silent.
        Assert.False(com.SearchID_MultiColumn("MST_COLOUR", 1, "COLOUR_NAME", " ", "", "NULL", "NO"))
        Assert.True(com.SearchID_MultiColumn("MST_COLOUR", 2, "COLOUR_NAME", "RED", "RED", "NULL", "YES", "COLOUR_CODE"))
        ' The pair RED/dark is taken by colour 1. RED/light is free, and editing colour 2 with its
        ' own old pair passes.
        Assert.False(com.SearchID_Two_Column("MST_COLOUR", "COLOUR_NAME", "NOTE1", 1, "RED", "dark", "", ""))
        Assert.True(com.SearchID_Two_Column("MST_COLOUR", "COLOUR_NAME", "NOTE1", 1, "RED", "light", "", ""))
        Assert.True(com.SearchID_Two_Column("MST_COLOUR", "COLOUR_NAME", "NOTE1", 2, "RED", "dark", "RED", "dark"))
        ' An empty first value is refused even though the second value is given.
        Assert.False(com.SearchID_Two_Column("MST_COLOUR", "COLOUR_NAME", "NOTE1", 1, "", "dark", "", ""))
        ' There are six refusals but five boxes, in call order; the silent one is the "NO" call.
        Assert.Equal({"Empty value not allowed", dup & " BLUE", dup & vbLf & vbLf & Space(8) & "At Code 1", dup, "Empty value not allowed"}, boxes.Texts)
        boxes.Texts.Clear()
    End Sub

    <Fact>
    Public Sub BillLookupsTellWhereABillWasAdjusted()
        Dim com = Setup()
        ' 100 - 10 and 50 received, 30 returned, 20 adjusted in a journal; the old return does not count.
        ' Without a return book, the 30 returned is left out.
        Assert.Equal(190D, com.GetOs_Amt_ForBook(5, "1SL", "T_SL_RETU"))
        ' Without the return the total is 90 + 50 + 20 = 160. The receipt line marked O still
        ' counts here, whereas the old return never does.
        Assert.Equal(160D, com.GetOs_Amt_ForBook(5, "1SL"))
        Assert.False(com.SearchID_Cash_Bank(CashLines, "*", 5, "1SL", "N", "Adjusted"))
        Dim passed = ""
        Assert.False(com.SearchID_Cash_Bank(CashLines, "*", 5, "1SL", "N", "Adjusted", passed))
        Assert.Equal("Adjusted  Rs. 100.00 | Sral No 7  |  Date. 19/05/2024  | Status. P  |  Book. CASH | Total Day 9 | ", passed)
        ' Bill 6 has no receipt lines, so the check passes.
        Assert.True(com.SearchID_Cash_Bank(CashLines, "*", 6, "1SL", "N", "Adjusted"))
        ' The new agency books keep their postings, and so the bill's status, in T_AGENCY_TRANDATA.
        Dim agency = ""
        ' The values come from several tables: 80 from the agency line, Sral No 11 from receipt 2,
        ' Status C from T_AGENCY_TRANDATA, and Total Day 10 from 20 May minus 10 May.
        Assert.False(com.SearchID_Agency_Cash_Bank(AgencyLines, "*", 5, "1SL", "N", "Agency", "NEWAGENCY", agency))
        Assert.Equal("Agency  Rs. 80.00 | Sral No 11  |  Date. 20/05/2024  | Status. C | Total Day 10 | ", agency)
        ' Only the new return 3 is reported: Rs. 30, Sral No 4, dated 12 May. The old return of 99
        ' is skipped.
        Assert.False(com.SearchID_Return_Goods("T_SL_RETU", "net_tot,sral_no,bill_date", 5, "N", "Returned"))
        Assert.False(com.SearchID_JobWork_Reciept("I_JOB_IT", "sral_no,it_pcs,rec_qty,cp", 8, "Received"))
        ' No item was sent under entry 9, so the check passes without a box.
        Assert.True(com.SearchID_Mill_Reciept("I_JOB_IT", "sral_no,it_pcs,rec_qty,cp", 9, "Received"))
        ' Three boxes appear in call order: the cash check without a string, the return check and
        ' the job-work check. Calls that fill a string and checks that pass add none. The cash box
        ' shows Status C where the filled string showed P.
        Assert.Equal({"Adjusted  Rs. 100.00 | Sral No 7  |  Date. 19/05/2024  | Status. C  |  Book. CASH | Total Day 9 | ",
                      "Returned  Rs. 30.00 | Sral No 4  |  Date. 12/05/2024 00:00:00",
                      "Received  SralNo 3 | RecPcs 12.00  |  RecQty 110.500  | Status. P"}, boxes.Texts)
        boxes.Texts.Clear()
    End Sub

    <Fact>
    Public Sub AddressAndClosingBalanceOfAnAccount()
        Dim com = Setup()
        ' Each address column is expected on its own line, with the station name SURAT in the
        ' third place, and phone and mobile joined by a comma.
        Assert.Equal("Ring Road" & vbCrLf & "Market 4" & vbCrLf & "SURAT" & vbCrLf & "0261-2,98250", com.GetData_Address("VW_AC_MAST", "add_1,add_2,st_name,phone_o,mobile", "ac_code = 20"))
        ' The balance of account 20 is 1000 opening + 500 bill - 200 credit = 1300.
        Assert.Equal(1300D, CDec(com.Get_Closing_Balance(20)))
        ' A CR opening with no postings comes back negative.
        Assert.Equal(-400D, CDec(com.Get_Closing_Balance(21)))
        ' As of 10 May: the opening 1000 and that day's 500, not the 200 of 11 May.
        Assert.Equal(1500D, CDec(com.Get_Closing_Balance(20, "05/10/2024")))
    End Sub

    <Fact>
    Public Sub CheckedItemsBecomeInLists()
        ' This test seeds nothing; the helpers only read the controls passed to them.
        Dim rep As New BLogic_Com_Reports_Function(), s As Object = Nothing, s2 As Object = Nothing
        Dim lv As New ListView() With {.CheckBoxes = True}
        ' Each array becomes an item: the code as its text and the name as subitem 1.
        For Each it In {({"A1", "Alpha"}), ({"B2", "O'Brien"}), ({"C3", "Gamma"})}
            lv.Items.Add(New ListViewItem(it))
        Next
        ' With nothing checked, each helper gives its own empty form: "[999999]", "('')" and "Not
        ' In ('*9x')".
        rep.Set_ListView_To_String(lv, s)
        Assert.Equal("[999999]", s)
        rep.GetListView_To_String_Without_CoPath(lv, s)
        Assert.Equal("('')", s)
        Assert.Equal("Not In ('*9x')", rep.GetListView_To_String_TrueOnly(lv)(0))
        lv.Items(0).Checked = True
        lv.Items(1).Checked = True
        ' Subitem 1 of the checked items is comma-joined in brackets, with the apostrophe left
        ' unescaped.
        rep.Set_ListView_To_String(lv, s)
        Assert.Equal("[Alpha,O'Brien]", s)
        ' The second output stays as empty parentheses.
        rep.Set_ListView_To_String_1(lv, s, s2)
        Assert.Equal({"(Alpha,O'Brien)", "()"}, {s, s2})
        ' With column 1, each name is quoted and its apostrophe doubled, so O'Brien becomes
        ' 'O''Brien'.
        rep.Set_ListView_To_String_Without_CoPath(lv, s, s2, 1)
        Assert.Equal("('Alpha','O''Brien')", s)
        ' The _False form collects the first column of the unchecked items only.
        rep.Set_ListView_To_String_Without_CoPath_False(lv, s)
        Assert.Equal("('C3')", s)
        ' This returns a one-element array and also sets s to the checked codes.
        Assert.Equal({"('A1','B2')"}, rep.GetListView_To_String_Without_CoPath(lv, s))
        Assert.Equal("('A1','B2')", s)
        ' TrueFalse excludes the unchecked items, while TrueOnly includes the checked ones.
        Assert.Equal("Not In ('C3')", rep.GetListView_To_String_TrueFalse(lv)(0))
        Assert.Equal("In ('A1','B2')", rep.GetListView_To_String_TrueOnly(lv)(0))
        ' With no new-row line at the end of the grid, only the three added rows are read.
        Dim g As New Js1_DataGridView() With {.AllowUserToAddRows = False}
        g.Columns.Add(New DataGridViewCheckBoxColumn())
        g.Columns.Add("NAME", "NAME")
        g.Rows.Add(True, "O'Brien")
        g.Rows.Add(False, "Gamma")
        g.Rows.Add(True, "Alpha")
        ' Rows whose check cell is True give their NAME in row order, quoted with the apostrophe
        ' doubled.
        rep.Set_GridView_To_String_Without_CoPath(g, s)
        Assert.Equal("('O''Brien','Alpha')", s)
    End Sub

    <Fact>
    Public Sub PrintDirectPrintsTheGivenReport()
        ' Declared as Object, so the calls bind late. The report counts its own PrintOut calls,
        ' and exactly one is expected.
        Dim rpt As Object = New CRAXDDRT.Report()
        Call New BLogic_Com_Reports_Function().Prn_Viewer_9_PrintDirect(rpt)
        Assert.Equal(1, rpt.PrintOutCalls)
    End Sub
End Class
