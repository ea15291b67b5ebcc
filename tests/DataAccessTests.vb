Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports Js_DataGridView
Imports SybeLor.LibAlveZo
Imports SybeLor.LibAlveZo.BusinessLogic

''' <summary>Part 009's data access through the SQL Server stand-in: main, setting and new-company databases.</summary>
Public Class DataAccessTests
    Implements IDisposable
    ' Dismisses every message box a test makes; a box that the test did not read and clear fails it.
    Private ReadOnly boxes As New MsgBoxWatcher()

    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        Assert.Empty(boxes.Texts)
    End Sub

    ''' <summary>Company T9DA with areas 1-3 (and area 50 of another company) and books 9001-9003 shared by all.</summary>
    Private Shared Function Setup() As BLogic_Com_Function
        ' Company T9DA owns areas 1-3; area 50 belongs to T9ZZ so filtering by company can be
        ' checked.
        Db.UseCompany("T9DA")
        Db.Execute("DELETE FROM MST_AREA WHERE CO_PATH IN ('T9DA', 'T9ZZ')")
        Db.Execute("DELETE FROM MST_BOOK_MN WHERE BOOK_CODE BETWEEN 9000 AND 9009")
        ' NOTE1 holds 7, x and 12 for the last-record check.
        Seed("INSERT INTO MST_AREA (CO_PATH, AREA_CODE, AREA_NAME, NOTE1) VALUES (@p0, @p1, @p2, @p3)",
             {"T9DA", 1, "NORTH", "7"}, {"T9DA", 2, "EAST", "x"}, {"T9DA", 3, "SOUTH", "12"}, {"T9ZZ", 50, "WEST", "99"})
        Seed("INSERT INTO MST_BOOK_MN (BOOK_CODE, BOOK_NAME) VALUES (@p0, @p1)", {9001, "SALES BOOK"}, {9002, "CASH BOOK"}, {9003, "BANK BOOK"})
        Return New BLogic_Com_Function()
    End Function

    Private Shared Sub Seed(sql As String, ParamArray rows As Object()())
        For Each r In rows
            Db.Execute(sql, r)
        Next
    End Sub

    ''' <summary>One statement on another catalog of the stand-in (setting or new-company database).</summary>
    Private Shared Sub RunOn(catalog As String, sql As String, ParamArray values As Object())
        ' The connection string is built for the named catalog, and the values bind in order to
        ' @p0, @p1 and so on.
        Using cn As New SqlConnection(Db.ConnectionString(catalog)), cmd As New SqlCommand(sql, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function Col(t As DataTable, name As String) As String()
        Return t.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(name))).ToArray()
    End Function

    <Fact>
    Public Sub ReadersSeeOnlyTheCurrentCompanysRows()
        Dim com = Setup(), da As New DataAccess()
        ' Only T9DA's three areas are returned, in code order.
        Assert.Equal({"NORTH", "EAST", "SOUTH"}, Col(da.GetAllRecords("MST_AREA"), "AREA_NAME"))
        Assert.Equal({"EAST"}, Col(da.GetRecordsByKeyValue("MST_AREA", "AREA_CODE", "2"), "AREA_NAME"))
        ' Area 50 exists but belongs to T9ZZ, so no rows are found.
        Assert.Equal(0, da.GetRecordsByKeyValue("MST_AREA", "AREA_CODE", "50").Rows.Count)
        ' Both the maximum code and the count are 3 for T9DA's areas 1-3.
        Assert.Equal(3, da.GetMaxID("MST_AREA", "AREA_CODE"))
        Assert.Equal(3, da.GetCountID("MST_AREA", "AREA_CODE"))
        ' Text that is not a number counts 0, and 12 beats 7 as a number.
        Assert.Equal(12, com.GetLastRecord_Query("MST_AREA", "NOTE1", "AREA_CODE < 10"))
        ' The result is a one-row table with a column named max_col.
        Assert.Equal(3, CInt(com.GetLastRecord("MST_AREA", "AREA_CODE").Rows(0)("max_col")))
        ' Only the two listed columns come back, sorted by name, and the filter drops NORTH.
        Dim byCol = com.GetData_ByColumn("MST_AREA", "AREA_CODE,AREA_NAME", "AREA_NAME", "AREA_CODE <> 1")
        Assert.Equal({"EAST", "SOUTH"}, Col(byCol, "AREA_NAME"))
        Assert.Equal(2, byCol.Columns.Count)
        Assert.Equal({"SOUTH"}, Col(com.GetData("MST_AREA", "AREA_NAME LIKE 'S%'"), "AREA_NAME"))
        ' No rows, but every column, including NOTE2 that no row fills.
        Dim schema = com.Get_Schema_Table("MST_AREA")
        Assert.Equal(0, schema.Rows.Count)
        Assert.True(schema.Columns.Contains("NOTE2"))
        ' Here the filter names CO_PATH itself, and the table inside the DataSet is called
        ' MST_AREA.
        Assert.Equal({"EAST", "SOUTH"}, Col(com.GetData_ByDataSet("MST_AREA", "CO_PATH = 'T9DA' AND AREA_CODE > 1").Tables("MST_AREA"), "AREA_NAME"))
        ' T9ZZ's area 50 also matches >= 2 but is not returned, so the company filter is expected
        ' to be added beside the given condition.
        Assert.Equal({"EAST", "SOUTH"}, Col(com.GetData_ByExecuteNonQuery_ByWhere(Nothing, "SELECT AREA_NAME FROM MST_AREA", "AREA_CODE >= 2"), "AREA_NAME"))
        ' The statement runs as written, so another company's rows can be read.
        Assert.Equal({"WEST"}, Col(com.GetData_ByExecuteNonQuery_WithOut_ByWhere(Nothing, "SELECT AREA_NAME FROM MST_AREA WHERE CO_PATH = 'T9ZZ'"), "AREA_NAME"))
        Assert.Equal({"WEST"}, Col(com.GetDataSet("SELECT AREA_NAME FROM MST_AREA WHERE CO_PATH = 'T9ZZ'").Tables(0), "AREA_NAME"))
        ' A failing query gives Nothing and one box that names the table.
        Assert.Null(com.GetDataSet("SELECT * FROM T9_NO_SUCH_TABLE"))
        Assert.Contains("T9_NO_SUCH_TABLE", Assert.Single(boxes.Texts))
        boxes.Texts.Clear()
    End Sub

    <Fact>
    Public Sub UpdatesWriteNewAndChangedRows()
        Dim com = Setup()
        Dim dt = com.GetData("MST_AREA", "AREA_CODE > 0")
        ' The primary key is what lets Rows.Find look a row up by code.
        com.Primary_Key_Set_To_DataTable(dt, "AREA_CODE")
        dt.Rows.Find(2)("AREA_NAME") = "EAST ZONE"
        ' The values fill the columns in order: CO_PATH, AREA_CODE, AREA_NAME.
        dt.Rows.Add("T9DA", 4, "CENTRAL")
        ' One call writes both the changed row 2 and the added row 4.
        com.Set_DataTable_Update("MST_AREA", dt)
        Assert.Equal("EAST ZONE", Db.Scalar("SELECT AREA_NAME FROM MST_AREA WHERE CO_PATH = 'T9DA' AND AREA_CODE = 2"))
        Assert.Equal("CENTRAL", Db.Scalar("SELECT AREA_NAME FROM MST_AREA WHERE CO_PATH = 'T9DA' AND AREA_CODE = 4"))
        Dim ds = com.GetData_ByDataSet("MST_AREA", "CO_PATH = 'T9DA' AND AREA_CODE = 1")
        ds.Tables(0).Rows(0)("NOTE2") = "HQ"
        ds.Tables(0).Rows.Add("T9DA", 5, "COAST")
        com.Set_DataSet_Update("MST_AREA", ds)
        Assert.Equal("HQ", Db.Scalar("SELECT NOTE2 FROM MST_AREA WHERE CO_PATH = 'T9DA' AND AREA_CODE = 1"))
        Assert.Equal("COAST", Db.Scalar("SELECT AREA_NAME FROM MST_AREA WHERE CO_PATH = 'T9DA' AND AREA_CODE = 5"))
        ' A new row under a code in use is refused: the error is shown and nothing changes.
        Dim dup = com.Get_Schema_Table("MST_AREA")
        ' The schema table has no rows, so this is an insert, and code 1 is already in use.
        dup.Rows.Add("T9DA", 1, "DUPLICATE")
        com.Set_DataTable_Update("MST_AREA", dup)
        Assert.Single(boxes.Texts)
        boxes.Texts.Clear()
        Assert.Equal("NORTH", Db.Scalar("SELECT AREA_NAME FROM MST_AREA WHERE CO_PATH = 'T9DA' AND AREA_CODE = 1"))
        ' Statements run between BeginTransaction and CommitTransaction are all kept.
        Dim da As New DataAccess()
        da.BeginTransaction()
        ' Each update reports one row affected.
        Assert.Equal(1, da.ExecuteNonQuery("UPDATE MST_AREA SET NOTE2 = 'T' WHERE CO_PATH = 'T9DA' AND AREA_CODE = 1", Nothing))
        Assert.Equal(1, da.ExecuteNonQuery("UPDATE MST_AREA SET NOTE2 = 'T' WHERE CO_PATH = 'T9DA' AND AREA_CODE = 2", Nothing))
        da.CommitTransaction()
        Assert.Equal(2, CInt(Db.Scalar("SELECT COUNT(*) FROM MST_AREA WHERE CO_PATH = 'T9DA' AND NOTE2 = 'T'")))
    End Sub

    <Fact>
    Public Sub DeletesDropsAndStatementsReportTheirCounts()
        Dim com = Setup()
        Assert.Equal(3, com.Execute_Query_Only("UPDATE MST_AREA SET NOTE2 = 'Z' WHERE CO_PATH = 'T9DA'"))
        ' A failing statement gives 0, and the later Assert.Empty shows it raises no box.
        Assert.Equal(0, com.Execute_Query_Only("UPDATE T9_NO_SUCH_TABLE SET A = 1"))
        ' The result pairs the row count with the error text, which is empty on success.
        Assert.Equal({"1", ""}, com.Execute_Query_Only_WithMsgError("DELETE FROM MST_AREA WHERE CO_PATH = 'T9ZZ'"))
        Dim err = com.Execute_Query_Only_WithMsgError("UPDATE T9_NO_SUCH_TABLE SET A = 1")
        Assert.Equal("0", err(0))
        Assert.Contains("T9_NO_SUCH_TABLE", err(1))
        Assert.Empty(boxes.Texts)
        ' Deleting with the default argument shows "Record deleted".
        Assert.Equal(1, com.DelData("MST_AREA", "AREA_CODE = 3"))
        ' Nothing deleted is always told, even when no message was asked for.
        Assert.Equal(0, com.DelData("MST_AREA", "AREA_CODE = 3", False))
        ' A deletion that succeeds with False shows no box.
        Assert.Equal(1, com.DelData("MST_AREA", "AREA_CODE = 2", False))
        Assert.Equal({"Record deleted", "Record not deleted"}, boxes.Texts)
        boxes.Texts.Clear()
        ' Areas 3 and 2 are deleted, so only area 1 is left.
        Assert.Equal(1, CInt(Db.Scalar("SELECT COUNT(*) FROM MST_AREA WHERE CO_PATH = 'T9DA'")))
        Db.Execute("CREATE TABLE T9_SCRATCH (A int)")
        ' True asks for the message, which reads "Record deleted" here too.
        Assert.NotEqual(0, com.Drop_Table("T9_SCRATCH", True))
        Assert.Equal({"Record deleted"}, boxes.Texts)
        boxes.Texts.Clear()
        ' The table is gone, so dropping it again fails and counts 0.
        Assert.Equal(0, com.Drop_TableQuery("T9_SCRATCH"))
    End Sub

    <Fact>
    Public Sub StoredProceduresFillTheGridAndGiveTheScalar()
        Dim com = Setup()
        ' The code names no procedure of its own: the screens pass theirs, so the test makes two.
        Db.Execute("CREATE PROCEDURE T9_AREAS @FROM_CODE int AS SELECT AREA_CODE, AREA_NAME, NOTE1, NOTE2 FROM MST_AREA WHERE CO_PATH = 'T9DA' AND AREA_CODE >= @FROM_CODE ORDER BY AREA_CODE")
        Db.Execute("CREATE PROCEDURE T9_AREA_COUNT @CO_PATH varchar(100) AS SELECT COUNT(*) FROM MST_AREA WHERE CO_PATH = @CO_PATH")
        Dim g As DataGridView = New Js1_DataGridView() With {.AllowUserToAddRows = False}
        Using f = ShowForm(g)
            ' The procedure name goes where a table name would, with empty strings for the other
            ' arguments. From code 2 the procedure returns EAST and SOUTH.
            com.Fill_GridView(g, "T9_AREAS", "", "", "", "", {New SqlParameter("@FROM_CODE", 2)})
            Assert.Equal({"EAST", "SOUTH"}, g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
            Assert.Equal(250, g.Columns(1).Width)
            Assert.False(g.Columns(0).ReadOnly)
            Assert.True(g.Columns(3).ReadOnly)
        End Using
        ' The procedure's single value, the count of T9DA's three areas, is returned.
        Assert.Equal(3, com.Execute_Query_Parameter("T9_AREA_COUNT", New SqlParameter() {New SqlParameter("@CO_PATH", "T9DA")}))
    End Sub

    <Fact>
    Public Sub SettingDatabaseRowsAreWrittenReadAndLayTheScreenOut()
        Dim com = Setup()
        ' Setting rows live in the evraro_set catalog, so RunOn clears them there.
        RunOn("evraro_set", "DELETE FROM STP_SETTING WHERE FILE_NAME = 'T9_FORM'")
        Dim ds = com.GetData_ByDataSet_Stp_Setting_DataBase("STP_SETTING", "FILE_NAME = 'T9_FORM'")
        ' The values follow the table's column order. PARTY is Y, width 200, align L; AMOUNT is N,
        ' width 90, align R, and sorts first by DISP_IDX.
        ds.Tables("STP_SETTING").Rows.Add("T9_FORM", "PARTY", "Party name", "Y", 1, 1, 200, 1, "L")
        ds.Tables("STP_SETTING").Rows.Add("T9_FORM", "AMOUNT", "Amount", "N", 0, 0, 90, 0, "R")
        com.Set_DataSet_Update_Stp_Setting_DataBase("STP_SETTING", ds)
        ' Both rows are widened by 10, so PARTY goes 200→210 and AMOUNT 90→100.
        Assert.Equal(2, com.Execute_Query_Only_SettingDataBase("UPDATE STP_SETTING SET DISP_WIDTH = DISP_WIDTH + 10 WHERE FILE_NAME = 'T9_FORM'"))
        Dim rows = com.GetData_ByColumn_Stp_Setting_DataBase("STP_SETTING", "*", "DISP_IDX", "FILE_NAME = 'T9_FORM'")
        Assert.Equal({"AMOUNT", "PARTY"}, Col(rows, "COL_NAME"))
        Assert.Equal({"AMOUNT"}, Col(com.GetData_ByExecuteNonQuery_Stp_Setting_DataBase_WithOut_ByWhere("SELECT COL_NAME FROM STP_SETTING WHERE FILE_NAME = 'T9_FORM' AND YES_NO = 'N'"), "COL_NAME"))
        Assert.Equal(2, com.GetDataSet_Setting("SELECT * FROM STP_SETTING WHERE FILE_NAME = 'T9_FORM'").Tables(0).Rows.Count)
        ' The _WithMsgError form gives "0" plus the error text and no box. The plain form returns
        ' 0 and shows one box, unlike the main database's Execute_Query_Only, which stays silent.
        Dim err = com.Execute_Query_Only_WithMsgError_SettingDataBase("UPDATE STP_SETTING SET T9_NO_COLUMN = 1")
        Assert.Equal("0", err(0))
        Assert.Contains("T9_NO_COLUMN", err(1))
        Assert.Equal(0, com.Execute_Query_Only_SettingDataBase("UPDATE STP_SETTING SET T9_NO_COLUMN = 1"))
        Assert.Contains("T9_NO_COLUMN", Assert.Single(boxes.Texts))
        boxes.Texts.Clear()

        ' Rows are sorted by DISP_IDX, so AMOUNT comes first.
        Dim amount As DataRow = rows.Rows(0), party As DataRow = rows.Rows(1)
        Dim txtParty As New TextBox(), lblParty As New Label(), txtAmount As New TextBox(), lblAmount As New Label()
        Dim g As New DataGridView() With {.ColumnCount = 3}
        Using f = ShowForm(txtParty, lblParty, txtAmount, lblAmount, g)
            ' The Y row shows its text box with the caption as label text and TabStop off. The N
            ' row hides both controls and keeps TabStop on.
            com.Enable_Disable_TextBox(txtParty, lblParty, party)
            com.Enable_Disable_TextBox(txtAmount, lblAmount, amount)
            Assert.Equal("Party name", lblParty.Text)
            Assert.True(txtParty.Visible)
            Assert.False(txtParty.TabStop)
            Assert.False(txtAmount.Visible)
            Assert.False(lblAmount.Visible)
            Assert.True(txtAmount.TabStop)
            Dim c0 = g.Columns(0), c1 = g.Columns(1), c2 = g.Columns(2)
            com.Enable_Disable_DataGridView_Column(c0, party)
            ' The width of 210 comes from the update made above.
            Assert.Equal(210, c0.Width)
            Assert.Equal("Party name", c0.HeaderText)
            Assert.True(c0.Visible)
            ' The column takes its name from COL_NAME and width 100; R gives TopRight alignment
            ' and N hides it.
            com.Set_DataGridView_Column_Enable_Disable(c2, amount)
            Assert.Equal("AMOUNT", c2.Name)
            Assert.Equal(100, c2.Width)
            Assert.Equal(DataGridViewContentAlignment.TopRight, c2.DefaultCellStyle.Alignment)
            Assert.False(c2.Visible)
            ' L gives TopLeft alignment.
            com.Set_DataGridView_Column_Enable_Disable(c1, party)
            Assert.Equal(DataGridViewContentAlignment.TopLeft, c1.DefaultCellStyle.Alignment)
        End Using
    End Sub

    <Fact>
    Public Sub SharedTablesAreReadCheckedAndDeletedWithoutTheCompany()
        Setup()
        ' q confines every call to this class's books 9000-9009, since MST_BOOK_MN has no company
        ' column.
        Dim cw As New BLogic_Com_Without_Copath(), q = "BOOK_CODE BETWEEN 9000 AND 9009"
        Assert.Equal({"BANK BOOK", "CASH BOOK", "SALES BOOK"}, Col(cw.GetData_ByColumn_Without_CoPath("MST_BOOK_MN", "BOOK_CODE,BOOK_NAME", "BOOK_NAME", q), "BOOK_NAME"))
        ' 9003 is the highest code within q.
        Assert.Equal(9003, cw.GetLastRecord_Without_Copath_Query("MST_BOOK_MN", "BOOK_CODE", q))
        Assert.Equal({"CASH BOOK"}, Col(New DataAccess_Without_Copath().GetRecordsByKeyValue_Without_CoPath("MST_BOOK_MN", "BOOK_CODE", "9002"), "BOOK_NAME"))
        ' A single blank counts as empty and is refused.
        Assert.False(cw.SearchID_Without_Copath_One_Column("MST_BOOK_MN", "BOOK_CODE", 1, " ", ""))
        Assert.False(cw.SearchID_Without_Copath_One_Column("MST_BOOK_MN", "BOOK_CODE", 1, "9002", ""))
        Assert.True(cw.SearchID_Without_Copath_One_Column("MST_BOOK_MN", "BOOK_CODE", 2, "9002", "9002"))
        Assert.True(cw.SearchID_Without_Copath_One_Column("MST_BOOK_MN", "BOOK_CODE", 1, "9004", ""))
        ' For the name column, the filter q and "TEXT" are passed.
        Assert.False(cw.SearchID_Without_Copath_One_Column("MST_BOOK_MN", "BOOK_NAME", 1, "CASH BOOK", "", q, "TEXT"))
        Assert.True(cw.SearchID_Without_Copath_One_Column("MST_BOOK_MN", "BOOK_NAME", 2, "CASH BOOK", "CASH BOOK", q, "TEXT"))
        Assert.Equal(1, cw.DelData_Without_CoPath("MST_BOOK_MN", "BOOK_CODE = 9003"))
        ' With False and no row deleted, no box appears, unlike the main class's DelData, which
        ' always reports nothing deleted.
        Assert.Equal(0, cw.DelData_Without_CoPath_And_NoMsg("MST_BOOK_MN", "BOOK_CODE = 9003", False))
        ' Four boxes come from the blank, the two duplicates and the first delete.
        Assert.Equal({"Empty value not allowed", "Duplicate value not allowed", "Duplicate value not allowed", "Record deleted"}, boxes.Texts)
        boxes.Texts.Clear()
        ' Books 9001 and 9002 remain.
        Assert.Equal(2, CInt(Db.Scalar("SELECT COUNT(*) FROM MST_BOOK_MN WHERE " & q)))
    End Sub

    <Fact>
    Public Sub NewCompanyTemplateIsReadFromItsOwnDatabase()
        Setup()
        ' Template rows live in the evraro_nw_comp catalog.
        RunOn("evraro_nw_comp", "DELETE FROM MST_UNIT WHERE CO_PATH = 'T9NW'")
        RunOn("evraro_nw_comp", "INSERT INTO MST_UNIT (CO_PATH, UNIT_CODE, UNIT_NAME) VALUES ('T9NW', 1, 'MTR')")
        RunOn("evraro_nw_comp", "INSERT INTO MST_UNIT (CO_PATH, UNIT_CODE, UNIT_NAME) VALUES ('T9NW', 2, 'KGS')")
        Dim nc As New BLogic_Com_NewCompany()
        ' The units come back sorted by name.
        Assert.Equal({"KGS", "MTR"}, Col(nc.GetData_ByColumn_NewCompany("MST_UNIT", "UNIT_CODE,UNIT_NAME", "UNIT_NAME", "CO_PATH = 'T9NW'"), "UNIT_NAME"))
        Assert.Equal({"KGS"}, Col(nc.GetData_DataSet_ByColumn_NewCompany("MST_UNIT", "CO_PATH = 'T9NW' AND UNIT_CODE = 2").Tables("MST_UNIT"), "UNIT_NAME"))
        ' The main database holds no T9NW rows, so the reads above came from the new-company
        ' catalog.
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM MST_UNIT WHERE CO_PATH = 'T9NW'")))
    End Sub
End Class
