Imports System.Data.SqlClient
Imports EltaNex.EltaNex

''' <summary>
''' EltaNex's jobs on the database, through the SQL Server stand-in, in company T8 (T8X stands for another company).
''' Shared tables (MST_ACG_MAST, J_LOGIN_DT, the test's own J_COMPANY codes) use keys 8000-8999.
''' </summary>
Public Class EltaNexDbTests
    Implements IDisposable

    ''' <summary>
    ''' Each test ends by comparing Boxes.Texts with the message texts its EltaNex calls should have
    ''' shown. Dispose releases it after each test.
    ''' </summary>
    Private ReadOnly Boxes As New MsgBoxWatcher()

    ''' <summary>Areas, stations, transports, accounts, and receipts 3 (bill 21) and 4 (bill 23) in book 5.</summary>
    Public Sub New()
        ' UseCompany points EltaNex's connection strings at the test server, adds company T8 to
        ' J_COMPANY if it is missing and runs Co_Set_Field for it. Every EltaNex call below
        ' therefore filters on T8 unless a test sets ccc_co_path itself.
        Db.UseCompany("T8")
        ' Rows are cleared only for this class's company paths, so other test classes' rows
        ' survive. 'T8''CO' is the SQL literal for T8'CO, the quoted path that the Co_Set_Field
        ' test adds rows for.
        For Each t In {"MST_AREA", "MST_STATION", "MST_TR_PORT", "MST_AC_MAST", "MST_TYPE", "T_CASH_MN", "T_CASH_RPD"}
            Db.Execute("DELETE FROM " & t & " WHERE CO_PATH IN ('T8', 'T8X', 'T8''CO')")
        Next
        ' Tables without CO_PATH are cleared by the reserved 8000-8999 codes, so a rerun can
        ' insert the same keys again.
        Db.Execute("DELETE FROM MST_ACG_MAST WHERE GRAC_CODE BETWEEN 8000 AND 8999")
        Db.Execute("DELETE FROM J_LOGIN_DT WHERE USER_CODE BETWEEN 8000 AND 8999")
        ' Only the two companies this class adds are removed; T8 stays, because UseCompany has
        ' just chosen it.
        Db.Execute("DELETE FROM J_COMPANY WHERE CO_PATH IN ('T8''CO', 'T8ZZ')")
        ' T8 gets area codes 1, 2 and 4, with 3 left free. WEST exists only in T8X, so the name
        ' searches below must treat it as free in T8.
        Rows("INSERT INTO MST_AREA (CO_PATH, AREA_CODE, AREA_NAME) VALUES (@p0, @p1, @p2)",
             {"T8", 1, "NORTH"}, {"T8", 2, "EAST"}, {"T8", 4, "SOUTH"}, {"T8X", 9, "WEST"})
        Rows("INSERT INTO MST_STATION (CO_PATH, ST_CODE, ST_NAME) VALUES ('T8', @p0, @p1)", {1, "SURAT"}, {2, "MUMBAI"})
        Rows("INSERT INTO MST_TR_PORT (CO_PATH, TRNS_CODE, TRNS_NAME) VALUES ('T8', @p0, @p1)", {1, "VRL LOGISTICS"}, {2, "PATEL ROADWAYS"})
        ' Account groups 8001 and 8002 supply the group heads shown in the address test: 8001 for
        ' RAMESH, 8002 for CASH BOOK and MEHTA.
        Rows("INSERT INTO MST_ACG_MAST (GRAC_CODE, GRAC_HEAD) VALUES (@p0, @p1)", {8001, "SUNDRY DEBTORS"}, {8002, "SUNDRY CREDITORS"})
        ' Account 11 has a trailing space in ADD_1, broker 12 (BR_CODE) and transport 2. The
        ' address tests use it to check trimming and lookups. Account 12 has a zero balance and
        ' limit, a CR balance and no broker.
        Rows("INSERT INTO MST_AC_MAST (CO_PATH, AC_CODE, AC_NAME, ADD_1, ADD_2, ST_CODE, PHONE_O, CL_BAL, CL_DRCR, MAX_LVL, BR_CODE, GRAC_CODE, TRNS_CODE) " &
             "VALUES ('T8', @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)",
             {5, "CASH BOOK", "", "", 1, "", 0D, "DR", 0D, 0, 8002, 0},
             {11, "RAMESH SILK MILLS", "PLOT 4, GIDC ", "SACHIN", 1, "0261-2400100", 12500.5D, "DR", 50000D, 12, 8001, 2},
             {12, "MEHTA BROKERS", "RING ROAD", "TEXTILE MARKET", 2, "022-5550000", 0D, "CR", 0D, 0, 8002, 1})
        ' Entries 3 and 4 are book 5 (TR_CODE 5) receipts from party 11, with serials 12 and 7.
        ' Entry 6 has the text serial A3, which is not a number. Entry 9 belongs to T8X, so only
        ' the unfiltered next-number call sees it.
        Rows("INSERT INTO T_CASH_MN (CO_PATH, ENT_NO, SRAL_NO, CSRAL_NO, TR_CODE, AC_CODE, REC_DATE) VALUES (@p0, @p1, @p2, @p3, @p4, 11, @p5)",
             {"T8", 3, 12, "12", 5, New Date(2024, 5, 10)}, {"T8", 4, 7, "7", 5, New Date(2024, 5, 12)},
             {"T8", 6, 1, "A3", 5, New Date(2024, 5, 15)}, {"T8X", 9, 40, "40", 5, New Date(2024, 5, 20)})
        ' Each row ties an entry to bill XX_ENT: entry 3 adjusts bill 21 by 1500 with status P,
        ' and entry 4 adjusts bill 23 by 800 with status F. Bill 22 is adjusted only by T8X's
        ' entry 9.
        Rows("INSERT INTO T_CASH_RPD (CO_PATH, ENT_NO, NO_SR, SP_TYPE, XX_ENT, ADJUST, STATUS) VALUES (@p0, @p1, 1, 'S', @p2, @p3, @p4)",
             {"T8", 3, 21, 1500D, "P"}, {"T8", 4, 23, 800D, "F"}, {"T8X", 9, 22, 100D, "P"})
        ' The rights per user are: 8001 may add, edit and find but not delete; 8002 may only
        ' delete; 8003 has a NULL delete flag. User 8999 gets no row at all.
        Rows("INSERT INTO J_LOGIN_DT (USER_CODE, MN_ADD, MN_DEL, MN_EDIT, MN_FIND) VALUES (@p0, @p1, @p2, @p3, @p4)",
             {8001, 1, 0, 1, 1}, {8002, 0, 1, 0, 0}, {8003, 1, DBNull.Value, 1, 1})
        ' Clearing here makes each test's message checks count only what is shown after setup.
        Boxes.Texts.Clear()
    End Sub

    ''' <summary>
    ''' xUnit makes a new instance for each test and disposes it afterwards, so setup and this
    ''' cleanup run once per test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
    End Sub

    Private Shared Sub Rows(sql As String, ParamArray values As Object()())
        For Each v In values
            Db.Execute(sql, v)
        Next
    End Sub

    <Fact>
    Public Sub CoSetFieldSetsTheCompanyAndThePrintTerms()
        ' T8'CO has a quote in its path and spaces around its name, to check trimming and quoting.
        ' T8ZZ is a second company that Co_Set_Field must not pick.
        Rows("INSERT INTO J_COMPANY (CO_CODE, CO_PATH, CO_NAME, CO_ADD_1, CO_ADD_2, CO_CITY, CO_WORK, CO_TYPE, CO_PHONE_1, CO_PHONE_2, CO_MOBILE_1, " &
             "FROM_DATE, TO_DATE, CO_GST_NO, CO_CST_NO, CO_PAN_NO, CO_SLTAX_NO) VALUES (@p0, @p1, @p2, @p3, 'NEAR MARKET', @p4, 'WEAVING', 'TRADING', " &
             "'0261-111', '0261-222', '98250', @p5, @p6, @p7, 'CST1', 'AAAPL', 'SLT9')",
             {8001, "T8'CO", " LAXMI TEXTILES ", "A-12 RING ROAD", "SURAT", New Date(2025, 4, 1), New Date(2026, 3, 31), "24AAA"},
             {8002, "T8ZZ", "OTHER MILLS", "X", "MUMBAI", New Date(2023, 4, 1), New Date(2024, 3, 31), "27BBB"})
        ' With this row, T8'CO's highest area code is 3, so the next is 4. Under T8's filter the
        ' codes 1, 2 and 4 would give 5 instead.
        Db.Execute("INSERT INTO MST_AREA (CO_PATH, AREA_CODE, AREA_NAME) VALUES ('T8''CO', 3, 'CENTRAL')")
        ' Sales terms are lines 1-7, the signatures 11-14: lines 8-10 are not read.
        Using cn As New SqlConnection(Db.ConnectionString("evraro_set"))
            cn.Open()
            ' STP_FUNCTION lives in the settings database (evraro_set), hence the separate
            ' connection. Old SALES and SL_CHALLAN rows go first so that a rerun does not repeat
            ' line numbers.
            Call New SqlCommand("DELETE FROM STP_FUNCTION WHERE FILE_NAME IN ('SALES', 'SL_CHALLAN')", cn).ExecuteNonQuery()
            For Each row In Enumerable.Range(1, 14).Select(Function(i) {"SALES", i, "S" & i}).Concat(Enumerable.Range(1, 3).Select(Function(i) {"SL_CHALLAN", i, "C" & i}))
                Dim cmd As New SqlCommand("INSERT INTO STP_FUNCTION (FILE_NAME, LINE_NO, NOTE1) VALUES (@f, @l, @n)", cn)
                cmd.Parameters.AddWithValue("@f", row(0))
                cmd.Parameters.AddWithValue("@l", row(1))
                cmd.Parameters.AddWithValue("@n", row(2))
                cmd.ExecuteNonQuery()
            Next
        End Using
        ' The spaces and the quote check that Co_Set_Field trims the path before its lookup and
        ' doubles the quote inside ccc_co_query.
        ccc_co_path = " T8'CO "
        Co_Set_Field()
        ' The name comes back trimmed, and the three phone columns are joined with no separator.
        ' ccc_co_head is "Shree" although no inserted column holds that text.
        Assert.Equal({"T8'CO", "Shree", "LAXMI TEXTILES", "A-12 RING ROAD", "NEAR MARKET", "SURAT", "WEAVING", "TRADING", "0261-1110261-22298250",
                      "24AAA", "CST1", "AAAPL", "SLT9", "CO_PATH = 'T8''CO'"},
                     {ccc_co_path, ccc_co_head, ccc_co_name, ccc_co_add1, ccc_co_add2, ccc_co_city, ccc_co_work, ccc_co_type, ccc_co_phone,
                      ccc_co_gst, ccc_co_cst, ccc_co_pan, ccc_co_tan, ccc_co_query})
        ' The code and year dates come from the T8'CO row (8001), not from T8ZZ's.
        Assert.Equal(8001, ccc_co_code)
        Assert.Equal({#4/1/2025#, #3/31/2026#}, {ccc_co_year1, ccc_co_year2})
        Assert.Equal({"S1", "S2", "S3", "S4", "S5", "S6", "S7", "S11", "S12", "S13", "S14", "C1", "C2", "C3"},
                     {prn_terms1, prn_terms2, prn_terms3, prn_terms4, prn_terms5, prn_terms6, prn_terms7,
                      ccc_shree_head1, ccc_rec_sign, ccc_chek_by, ccc_sign1, prn_chln_terms1, prn_chln_terms2, prn_chln_terms3})
        ' None of the inserted rows supplies this group filter; Co_Set_Field sets it to this fixed
        ' text.
        Assert.Equal("(grac_code in (16,38,35,42) or grac_code>52)", cond_prt_qry)
        ' The company filter selects this company's rows alone.
        Assert.Equal(4L, Js_GetNextId("MST_AREA", "AREA_CODE"))
        ' Every lookup here finds its row, so Co_Set_Field shows no message.
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>
    ''' Eight buttons go on a shown form in the order new, edit, delete, find, first, last,
    ''' previous, next. In WinForms, Visible reads False for a control whose parent is not shown, so
    ''' the form is needed. The array of Visible values is built before the form is disposed.
    ''' </summary>
    Private Shared Function ButtonsShownFor(user As Integer) As Boolean()
        Dim buttons = Enumerable.Range(0, 8).Select(Function(i) New Button()).ToArray()
        Using f = ShowForm(buttons)
            Login_Set(user, buttons(0), buttons(1), buttons(2), buttons(3), buttons(4), buttons(5), buttons(6), buttons(7))
            Return buttons.Select(Function(b) b.Visible).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub LoginSetHidesTheButtonsTheUserMayNotUse()
        ' New, edit, delete, then find with first, last, previous and next.
        Assert.Equal({True, True, False, True, True, True, True, True}, ButtonsShownFor(8001))
        ' User 8002 holds only the delete right, so the delete button alone stays shown.
        Assert.Equal({False, False, True, False, False, False, False, False}, ButtonsShownFor(8002))
        ' An empty flag, or no rights row at all, gives no right.
        Assert.Equal({True, True, False, True, True, True, True, True}, ButtonsShownFor(8003))
        ' User 8999 has no J_LOGIN_DT row, so all eight buttons hide.
        Assert.Equal({False, False, False, False, False, False, False, False}, ButtonsShownFor(8999))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub SearchIdFormsRefuseTakenAndEmptyValues()
        ' Mode 1 is a new row; other modes leave the edited row's own value (md_text) out.
        Assert.Equal({False, True, True, False, False},
                     {SearchID("MST_AREA", "AREA_NAME", "", 1, "north", ""), SearchID("MST_AREA", "AREA_NAME", "", 1, "WEST", ""),
                      SearchID("MST_AREA", "AREA_NAME", "", 2, "EAST", "EAST"), SearchID("MST_AREA", "AREA_NAME", "", 2, "SOUTH", "EAST"),
                      SearchID("MST_AREA", "AREA_NAME", "", 1, "", "")})
        ' The extra filter AREA_CODE < 4 leaves SOUTH (code 4) out, so SOUTH counts as free. NORTH
        ' (code 1) is refused unless it is the edited row's own value.
        Assert.Equal({False, True, False, True, False},
                     {SearchID_ByQry("MST_AREA", "AREA_NAME", "", 1, "NORTH", "", "AREA_CODE < 4"),
                      SearchID_ByQry("MST_AREA", "AREA_NAME", "", 1, "SOUTH", "", "AREA_CODE < 4"),
                      SearchID_ByQry("MST_AREA", "AREA_NAME", "", 2, "EAST", "NORTH", "AREA_CODE < 4"),
                      SearchID_ByQry("MST_AREA", "AREA_NAME", "", 2, "NORTH", "NORTH", "AREA_CODE < 4"),
                      SearchID_ByQry("MST_AREA", "AREA_NAME", "", 2, "", "NORTH", "AREA_CODE < 4")})
        ' taken is the whole where clause for the duplicate lookup, with the company path written
        ' in by hand.
        Dim taken = "CO_PATH = 'T8' AND AREA_NAME = 'EAST'"
        ' The same arguments refuse EAST in mode 1 and accept it in mode 2. So the extra clause,
        ' which leaves out code 2, takes effect only when editing.
        Assert.Equal({False, True, False},
                     {Co_searchID("MST_AREA", "AREA_NAME", taken, " AND AREA_CODE <> 2", "", 1, "EAST"),
                      Co_searchID("MST_AREA", "AREA_NAME", taken, " AND AREA_CODE <> 2", "", 2, "EAST"),
                      Co_searchID("MST_AREA", "AREA_NAME", taken, "", "", 1, "")})
        ' Each refusal shows one message, in call order, and the eight texts line up with the
        ' eight False results above. The first SearchID call refuses "north" as NORTH, so the name
        ' check ignores case.
        Const Dup = "Duplicate value not allowed", Empty = "Empty value not allowed"
        Assert.Equal({Dup, Dup, Empty, Dup, Dup, Empty, Dup, Empty}, Boxes.Texts)
    End Sub

    <Fact>
    Public Sub ChkDelRcPayRefusesABillThatAReceiptAdjusts()
        ' T8 entries adjust bills 21 and 23, so both deletes are refused. Each refusal lists the
        ' adjusting receipt. The last argument ("Rec ", "Pay ") starts the amount and date labels.
        Assert.False(Chk_Del_Rc_Pay("T_CASH_RPD", "ENT_NO, ADJUST, STATUS", "SP_TYPE = 'S' AND XX_ENT = 21", "Rec "))
        Assert.False(Chk_Del_Rc_Pay("T_CASH_RPD", "ENT_NO, ADJUST, STATUS", "SP_TYPE = 'S' AND XX_ENT = 23", "Pay "))
        ' Bill 22 is adjusted in the other company only.
        Assert.True(Chk_Del_Rc_Pay("T_CASH_RPD", "ENT_NO, ADJUST, STATUS", "SP_TYPE = 'S' AND XX_ENT = 22", "Rec "))
        ' The adjusted amount has two decimals, and the date is in the en-GB form set by
        ' UseCompany. V.No is the entry's SRAL_NO (12, 7). Book is the name of account TR_CODE 5.
        ' Bill 22 shows no message.
        Assert.Equal({"| Rec Amt : 1500.00  |  Rec Date : 10/05/2024  |  Status : P  |  V.No : 12  |  Book : CASH BOOK",
                      "| Pay Amt : 800.00  |  Pay Date : 12/05/2024  |  Status : F  |  V.No : 7  |  Book : CASH BOOK"}, Boxes.Texts)
    End Sub

    <Fact>
    Public Sub NextNumbersAreTheHighestPlusOne()
        ' T8 has entries 3, 4 and 6, so the next is 7. MST_TYPE has no T8 rows, so its next code
        ' is 1.
        Assert.Equal({7L, 1L}, {Js_GetNextId("T_CASH_MN", "ENT_NO"), Js_GetNextId("MST_TYPE", "MST_CODE")})
        ' Without the company filter the other company's entry 9 counts too.
        Dim top = CLng(Db.Scalar("SELECT MAX(ENT_NO) FROM T_CASH_MN"))
        ' T8X's entry 9 guarantees at least 9, and other classes' rows may raise it further, hence
        ' the comparison rather than a fixed value.
        Assert.True(top >= 9)
        Assert.Equal(top + 1, Js_Co_GetNextId("T_CASH_MN", "ENT_NO"))
        ' Book 5 holds SRAL_NO 12, 7 and 1, so the highest plus one is 13. Book 6 holds none,
        ' which gives 1.
        Assert.Equal({13L, 1L}, {GetNext_EntNo("T_CASH_MN", "SRAL_NO", "TR_CODE = 5"), GetNext_EntNo("T_CASH_MN", "SRAL_NO", "TR_CODE = 6")})
        ' Text numbers count by value ("12" over "7"); "A3" is no number.
        Assert.Equal({13L, 1L}, {GetNext_CHR_TO_INT("T_CASH_MN", "CSRAL_NO", "TR_CODE = 5"), GetNext_CHR_TO_INT("T_CASH_MN", "CSRAL_NO", "TR_CODE = 6")})
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>The items as the combo shows them.</summary>
    Private Shared Function Shown(cbo As ComboBox) As String()
        ' GetItemText applies the combo's DisplayMember, so the names are returned rather than the
        ' bound item objects.
        Return cbo.Items.Cast(Of Object).Select(Function(i) cbo.GetItemText(i)).ToArray()
    End Function

    <Fact>
    Public Sub ComboBoxesAreFilledFromTheQuery()
        ' transports starts hidden so the test can show that FindCboBox makes it visible.
        Dim areas As New ComboBox(), transports As New ComboBox() With {.Visible = False}
        Using f = ShowForm(areas, transports)
            ' AREA_NAME is shown and AREA_CODE is the value, in the query's name order.
            FillCboBox("SELECT AREA_CODE, AREA_NAME FROM MST_AREA WHERE CO_PATH = 'T8' ORDER BY AREA_NAME", "AREA", "AREA_NAME", "AREA_CODE",
                       areas, Nothing, Nothing, New SqlConnection(All_sSQL_Strg))
            Assert.Equal({"EAST", "NORTH", "SOUTH"}, Shown(areas))
            ' In the order EAST, NORTH, SOUTH, index 1 is NORTH, whose value is code 1.
            areas.SelectedIndex = 1
            Assert.Equal("NORTH", areas.Text)
            Assert.Equal(1, CInt(areas.SelectedValue))
            ' No connection is passed here, unlike FillCboBox.
            FindCboBox(transports, "SELECT TRNS_CODE, TRNS_NAME FROM MST_TR_PORT WHERE CO_PATH = 'T8' ORDER BY TRNS_NAME", "TRNS", "TRNS_NAME", "TRNS_CODE")
            Assert.True(transports.Visible)
            Assert.Equal({"PATEL ROADWAYS", "VRL LOGISTICS"}, Shown(transports))
        End Using
    End Sub

    <Fact>
    Public Sub AddressesAreShownFromTheAccountRows()
        ' The query ends in "AC_CODE = ", so appending an account code selects that account.
        Const Party = "SELECT * FROM VW_AC_MAST WHERE CO_PATH = 'T8' AND AC_CODE = "
        Dim shown As New Label(), full As New Label(), bname As New ComboBox(), trns As New ComboBox(), city As New ComboBox(), adrs As New Label()
        Using f = ShowForm(shown, full, bname, trns, city, adrs)
            ' The block joins, by line breaks: ADD_1 as stored (trailing space kept), ADD_2, the
            ' station name from ST_CODE, the office phone, the closing balance with two decimals
            ' and DR/CR, the max limit, the broker's name from BR_CODE and the group head from
            ' GRAC_CODE.
            Disp_Address(Party & "11", "VW_AC_MAST", shown, full, "T")
            Dim ramesh = String.Join(vbCrLf, "PLOT 4, GIDC ", "SACHIN", "SURAT", "0261-2400100", "Closing Bal :  12500.50 DR", "Max Limit   :  50000.00",
                                     "MEHTA BROKERS", "SUNDRY DEBTORS")
            Assert.Equal({ramesh, ramesh}, {shown.Text, full.Text})
            ' Only "T" copies the address to the shown label; any name serves for the query's table.
            Disp_Address(Party & "12", "ACCOUNT", shown, full, "F")
            ' Account 12 has BR_CODE 0, which matches no account, so its broker line is empty.
            Assert.Equal({ramesh, String.Join(vbCrLf, "RING ROAD", "TEXTILE MARKET", "MUMBAI", "022-5550000", "Closing Bal :  0.00 CR",
                                                "Max Limit   :  0.00", "", "SUNDRY CREDITORS")}, {shown.Text, full.Text})
            ' Mode 1 fills broker, transport and city from the party. The two-line address trims
            ' ADD_1's trailing space and appends the city after " , ".
            Disp_Sele_By_Prt(Party & "11", "VW_AC_MAST", bname, trns, city, adrs, 1)
            Assert.Equal({"MEHTA BROKERS", "PATEL ROADWAYS", "SURAT", "PLOT 4, GIDC" & vbCrLf & "SACHIN , SURAT"}, {bname.Text, trns.Text, city.Text, adrs.Text})
            ' Without the button's click only the address changes; an unknown party changes nothing.
            Disp_Sele_By_Prt(Party & "12", "VW_AC_MAST", bname, trns, city, adrs, 0)
            ' Account 99 does not exist, so this call leaves every box as the mode-0 call set it.
            Disp_Sele_By_Prt(Party & "99", "VW_AC_MAST", bname, trns, city, adrs, 1)
            Assert.Equal({"MEHTA BROKERS", "PATEL ROADWAYS", "SURAT", "RING ROAD" & vbCrLf & "TEXTILE MARKET , MUMBAI"}, {bname.Text, trns.Text, city.Text, adrs.Text})
        End Using
        Assert.Empty(Boxes.Texts)
    End Sub
End Class
