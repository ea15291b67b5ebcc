Imports System.Data
Imports System.Reflection
Imports Js_DataGridView
Imports SybeLor.LibAlveZo
Imports SybeLor.LibAlveZo.BusinessLogic
Imports SybeLor.LibAlveZo.Objects

''' <summary>
''' 009's masters, company and rate tables through the SQL Server stand-in, in company T10. MST_ACG_MAST and
''' MST_BOOK_MN have no CO_PATH: rows a test adds there are removed again, and fixed codes stay in 10000-10999.
''' </summary>
Public Class MastersTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of the class for every test, so each test has its own watcher,
    ''' and Dispose stops its timer when the test ends.
    ''' </summary>
    Private ReadOnly Boxes As New MsgBoxWatcher()

    Public Sub New()
        Db.UseCompany("T10")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
    End Sub

    ''' <summary>Class, table, key and name columns (the object's fields are T_ and the column), the source
    ''' GetDataObj reads, other fields the screen fills, and whether a name "XYZnnn" forces code nnn.</summary>
    Public Shared Function Masters() As IEnumerable(Of Object())
        ' Cheque openings need three dates filled before they save; the Save helper applies these
        ' pairs ahead of the key and name.
        Const Dates = "T_REC_DATE=01/04/2024;T_CHQ_DATE=02/04/2024;T_RT_DATE=03/04/2024"
        ' Where the sixth field holds "T_CO_PATH=T10", the object is filled with the company; an
        ' empty sixth field fills only the key and name.
        Return {
            New Object() {"Ac_Mast", "MST_AC_MAST", "AC_CODE", "AC_NAME", "VW_AC_MAST", "T_CO_PATH=T10;T_CREATE_DATE=01/04/2024", True},
            New Object() {"Ac_Main_Mast", "MST_AC_MAIN_MAST", "AC_CODE", "AC_NAME", "VW_MST_AC_MAIN_MAST", "T_CO_PATH=T10", False},
            New Object() {"Acg_Mast", "MST_ACG_MAST", "GRAC_CODE", "GRAC_HEAD", "VW_MST_ACG_MAST", "", True},
            New Object() {"Book_Mn", "MST_BOOK_MN", "BOOK_CODE", "BOOK_NAME", "MST_BOOK_MN", "", False},
            New Object() {"Chq_Opening", "MST_CHQ_OPENING", "ENT_NO", "REMARK_1", "VW_MST_CHQ_OPENING", Dates, False},
            New Object() {"Area", "MST_AREA", "AREA_CODE", "AREA_NAME", "MST_AREA", "", True},
            New Object() {"Colour", "MST_COLOUR", "COLOUR_CODE", "COLOUR_NAME", "MST_COLOUR", "", True},
            New Object() {"Size", "MST_SIZE", "SIZE_CODE", "SIZE_NAME", "MST_SIZE", "", True},
            New Object() {"Drawer", "MST_DRAW_BANK", "MST_CODE", "MST_NAME", "MST_DRAW_BANK", "", True},
            New Object() {"Driver", "MST_DRIVER", "MST_CODE", "DRIVER_NM", "MST_DRIVER", "", False},
            New Object() {"Vehicle", "MST_VEHICLE", "MST_CODE", "VEHICLE_NO", "MST_VEHICLE", "", False},
            New Object() {"Godwon", "MST_GODWON", "MST_CODE", "MST_NAME", "MST_GODWON", "", False},
            New Object() {"Type", "MST_TYPE", "MST_CODE", "MST_NAME", "MST_TYPE", "", True},
            New Object() {"Onln_Key", "MST_ONLN_KEY", "MST_CODE", "MST_NAME", "VW_MST_ONLN_KEY", "", False},
            New Object() {"It_Mast", "MST_IT_MAST", "ITEM_CODE", "ITEM_NAME", "VW_MST_IT_MAST", "", True},
            New Object() {"Itg_Mast", "MST_ITG_MAST", "GRIT_CODE", "GRIT_NAME", "MST_ITG_MAST", "", True},
            New Object() {"Mn_Group", "MST_MN_GRP", "MAIN_CODE", "MAIN_NAME", "MST_MN_GRP", "", False},
            New Object() {"It_Tax_Slab", "MST_IT_TAX_SLAB", "SLAB_CODE", "SLAB_NAME", "MST_IT_TAX_SLAB", "", True},
            New Object() {"Station", "MST_STATION", "ST_CODE", "ST_NAME", "MST_STATION", "", True},
            New Object() {"Tr_Port", "MST_TR_PORT", "TRNS_CODE", "TRNS_NAME", "MST_TR_PORT", "", True},
            New Object() {"Unit", "MST_UNIT", "UNIT_CODE", "UNIT_NAME", "MST_UNIT", "", True}}
    End Function

    Public Shared Function XyzMasters() As IEnumerable(Of Object())
        ' Index 6 is the XYZ flag, so only rows marked True reach the test of forced codes.
        Return Masters().Where(Function(m) CBool(m(6)))
    End Function

    <Theory, MemberData(NameOf(Masters))>
    Public Sub MasterInsertsWithTheNextCodeEditsKeepingItAndReadsBack(cls$, table$, key$, name$, source$, extra$, xyz As Boolean)
        ' m is the highest code the table held before the test; the two new rows are expected at m
        ' + 1 and m + 2, and everything above m is removed again in Finally.
        Dim b = Logic(cls), m = MaxCode(b, table, key)
        Try
            Dim first As Object = Nothing
            ' Code 0 asks for a new row; first comes back through the ByRef argument so that the
            ' same object can be edited below.
            Assert.Equal(1, Save(b, key, name, extra, 0, "FIRST", first))
            Assert.Equal(1, Save(b, key, name, extra, 0, "SECOND"))
            ' The first object, edited and saved again, edits its own record.
            first.GetType().GetField("T_" & name).SetValue(first, "FIRST EDITED")
            Assert.Equal(1, b.SaveDataObj(first))
            Dim got = Read(b, source, key, m + 1)
            ' Both sides become strings because the key field's type differs from master to
            ' master.
            Assert.Equal({CStr(m + 1), "FIRST EDITED"}, {CStr(Field(got, key)), Field(got, name)})
            Assert.Equal("SECOND", Field(Read(b, source, key, m + 2), name))
            ' The trailing m and "T10" go with @p0 and @p1; for masters without CO_PATH the filter
            ' is empty and @p1 never appears in the text.
            Assert.Equal(2, CInt(Db.Scalar("SELECT COUNT(*) FROM " & table & " WHERE " & key & " > @p0" & CoFilter(b), m, "T10")))
            Assert.Empty(Boxes.Texts)
        Finally
            ' This runs even when an assertion fails, so tables shared by all companies lose the
            ' test's rows and their codes do not grow from run to run.
            Db.Execute("DELETE FROM " & table & " WHERE " & key & " > @p0" & CoFilter(b), m, "T10")
        End Try
    End Sub

    <Theory, MemberData(NameOf(Masters))>
    Public Sub EditingACodeNotStoredReturnsMinusOneAndWritesNothing(cls$, table$, key$, name$, source$, extra$, xyz As Boolean)
        Dim b = Logic(cls)
        ' 10999 sits at the top of the fixed range and no test here inserts it, so an edit of it
        ' must report -1 and not create the row.
        Assert.Equal(-1, Save(b, key, name, extra, 10999, "NOT STORED"))
        ' There is no company filter here, so the count covers the code in any company.
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM " & table & " WHERE " & key & " = 10999")))
    End Sub

    <Theory, MemberData(NameOf(XyzMasters))>
    Public Sub NameXyzFollowedByANumberForcesThatCode(cls$, table$, key$, name$, source$, extra$, xyz As Boolean)
        Dim b = Logic(cls)
        Try
            ' A new row named "XYZ10500" is expected under code 10500 rather than the next code
            ' after the table's maximum.
            Assert.Equal(1, Save(b, key, name, extra, 0, "XYZ10500"))
            Assert.Equal("XYZ10500", Field(Read(b, source, key, 10500), name))
        Finally
            ' Code 10500 is removed again so that the next run starts without it.
            Db.Execute("DELETE FROM " & table & " WHERE " & key & " = @p0" & CoFilter(b), 10500, "T10")
        End Try
    End Sub

    <Fact>
    Public Sub StationWithoutAStateCodeReadsWithStateCodeZero()
        ' Clears the code first so that the test starts from the one row it plants.
        Db.Execute("DELETE FROM MST_STATION WHERE CO_PATH = @p0 AND ST_CODE = 10800", "T10")
        ' The insert leaves the state column out, and the read must turn that into state code 0.
        Db.Execute("INSERT INTO MST_STATION (CO_PATH, ST_CODE, ST_NAME) VALUES (@p0, 10800, 'NO STATE')", "T10")
        Try
            Dim got = New BLogic_Mst_Station().GetDataObj("MST_STATION", "ST_CODE = 10800")
            Assert.Equal({"NO STATE", "0"}, {got.T_ST_NAME, CStr(got.T_STATE_CODE)})
        Finally
            Db.Execute("DELETE FROM MST_STATION WHERE CO_PATH = @p0 AND ST_CODE = 10800", "T10")
        End Try
    End Sub

    <Fact>
    Public Sub CompanyInsertsWithTheNextCodeAndAnEditKeepsTheYearLinks()
        ' Starts without any company of path T10NEW, so the read by CO_PATH below can only meet
        ' this test's row.
        Db.Execute("DELETE FROM J_COMPANY WHERE CO_PATH = 'T10NEW'")
        ' m is the largest company code across every company, with no company filter, so the new
        ' company is expected at m + 1.
        Dim b As New BLogic_J_Company(), m = CInt(Db.Scalar("SELECT MAX(CO_CODE) FROM J_COMPANY"))
        ' Code "0" marks a new company; the year link 3 and the state 24 are the values the edit
        ' must keep.
        Dim c As New Obj_J_Company With {.T_CO_CODE = "0", .T_CO_PATH = "T10NEW", .T_CO_NAME = "NEW", .T_FROM_DATE = "01/04/2025",
                                         .T_TO_DATE = "31/03/2026", .T_CO_STATE_CODE = 24, .T_LAST_YR_CO_CODE = 3}
        Assert.Equal(1, b.SaveDataObj(c))
        ' The edit names the stored code m + 1, renames the company and tries to change the year
        ' link to 9; the read-back still shows 3.
        c.T_CO_CODE = CStr(m + 1) : c.T_CO_NAME = "NEW EDITED" : c.T_LAST_YR_CO_CODE = 9
        Assert.Equal(1, b.SaveDataObj(c))
        Dim got = b.GetDataObj("J_COMPANY", "CO_CODE", "CO_PATH = 'T10NEW'")
        Assert.Equal(New Object() {CStr(m + 1), "NEW EDITED", 3, 24}, {got.T_CO_CODE, got.T_CO_NAME, got.T_LAST_YR_CO_CODE, CInt(got.T_CO_STATE_CODE)})
        ' FROM_YEAR is expected to be the year of T_FROM_DATE "01/04/2025".
        Assert.Equal(2025, CInt(Db.Scalar("SELECT FROM_YEAR FROM J_COMPANY WHERE CO_CODE = @p0", m + 1)))
        c.T_CO_CODE = CStr(m + 2)
        ' m + 2 was never stored, so the edit returns -1.
        Assert.Equal(-1, b.SaveDataObj(c))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub MasterTableWriterStoresTheChangedAndAddedRows()
        ' Codes above 10700 are cleared and two known rows are planted, so the table read below
        ' holds exactly these.
        Db.Execute("DELETE FROM MST_DRIVER WHERE CO_PATH = @p0 AND MST_CODE > 10700", "T10")
        Db.Execute("INSERT INTO MST_DRIVER (CO_PATH, MST_CODE, DRIVER_NM) VALUES (@p0, 10701, 'RAMU')", "T10")
        Db.Execute("INSERT INTO MST_DRIVER (CO_PATH, MST_CODE, DRIVER_NM) VALUES (@p0, 10702, 'SHYAM')", "T10")
        ' The table is read through the library, changed in one row and extended by one, as a
        ' master screen would leave it.
        Dim dt = New DataAccess().GetRecordsByQuery("MST_DRIVER", "MST_CODE > 10700 ORDER BY MST_CODE")
        dt.Rows(1)("DRIVER_NM") = "SHYAM K"
        Dim r = dt.NewRow()
        r("CO_PATH") = "T10" : r("MST_CODE") = 10703 : r("DRIVER_NM") = "GOPAL"
        dt.Rows.Add(r)
        ' The table name is passed in, so the company logic object writes to MST_DRIVER here.
        Assert.Equal(1, New BLogic_J_Company().SaveData_Master_Table("MST_DRIVER", dt))
        ' 10701 is unchanged, 10702 has its new name and 10703 is added: only the changed and
        ' added rows differ.
        Assert.Equal("10701,RAMU;10702,SHYAM K;10703,GOPAL", Rows("MST_DRIVER", "MST_CODE > 10700 ORDER BY MST_CODE", "MST_CODE", "DRIVER_NM"))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub AccountItemRatesReplaceOnlyTheRowsOfTheirAccountStationAndMainItem()
        Dim b As New BLogic_Mst_Account_Item()
        ' Account 7, station 3 and main item 2 form the key whose rows each save replaces.
        Dim rate As New Obj_Mst_It_Rate_Mast With {.T_AC_CODE = 7, .T_ST_CODE = 3, .T_MN_ITEM_CODE = 2}
        ' One line, item 41 at rate 9; its pcs and qty cells stay empty and read back as 0.
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid({41, 9})))
        rate.T_MN_ITEM_CODE = 1
        ' Main item 1 gets three lines, which the next save replaces with two; the rows of main
        ' item 2 stay.
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid({11, 5}, {12, 6}, {13, 7})))
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid({14, 7.25, 4, 40}, {15, 8, 5, 50.5})))
        ' Each row reads station, main item, serial, item, rate, pcs, qty; serials restart at 1
        ' within main item 1, and the three-line save left nothing behind.
        Assert.Equal("3,1,1,14,7.25,4,40;3,1,2,15,8,5,50.5;3,2,1,41,9,0,0",
                     Rows("MST_IT_RATE_MAST", "AC_CODE = 7 ORDER BY MN_ITEM_CODE, SR_NO", "ST_CODE", "MN_ITEM_CODE", "SR_NO", "ITEM_CODE", "RATE", "IT_PCS", "IT_QTY"))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub AccountStationRatesReplaceEveryRowOfTheAccountTakingEachRowsStation()
        Dim b As New BLogic_Mst_Account_Station()
        ' Account 8 is saved first at station 3 with three lines.
        Dim rate As New Obj_Mst_It_Rate_Mast With {.T_AC_CODE = 8, .T_ST_CODE = 3, .T_MN_ITEM_CODE = 1}
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid({11, 5}, {12, 6}, {13, 7})))
        ' The header has station 0, and each line carries its own station in the col_city_cd cell
        ' (5 and 6 below).
        rate.T_ST_CODE = 0 : rate.T_MN_ITEM_CODE = 2
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid({14, 7.25, 4, 40, 5}, {15, 8, 5, 50, 6})))
        ' Only the two new rows remain, with stations 5 and 6 from their lines and main item 2;
        ' the three station 3 rows are gone.
        Assert.Equal("5,2,1,14,7.25,4,40;6,2,2,15,8,5,50",
                     Rows("MST_IT_RATE_MAST", "AC_CODE = 8 ORDER BY SR_NO", "ST_CODE", "MN_ITEM_CODE", "SR_NO", "ITEM_CODE", "RATE", "IT_PCS", "IT_QTY"))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub DateWiseRatesReplaceTheRowsOfTheirEntry()
        Dim b As New BLogic_Mst_Rate_DateWise()
        ' Entry 5 is dated 01/04/2024 and has three lines.
        Dim rate As New Obj_Mst_Rate_Datewise With {.T_ENT_NO = 5, .T_DATE = "01/04/2024"}
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid({11, 5}, {12, 6}, {13, 7})))
        ' The second save changes the date and has two lines; the MIN(DATE) check shows that every
        ' remaining row carries the new date.
        rate.T_DATE = "15/04/2024"
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid({14, 7.25}, {15, 8})))
        Assert.Equal("1,14,7.25;2,15,8", Rows("MST_RATE_DATEWISE", "ENT_NO = 5 ORDER BY SR_NO", "SR_NO", "ITEM_CODE", "IT_RATE"))
        Assert.Equal(New Date(2024, 4, 15), CDate(Db.Scalar("SELECT MIN(DATE) FROM MST_RATE_DATEWISE WHERE CO_PATH = @p0 AND ENT_NO = 5", "T10")))
        ' Every line removed, only the empty new line is left: the entry's rates are cleared.
        Assert.Equal(1, b.SaveData_ROLL(rate, Grid()))
        ' Rows gives "" when no row matches.
        Assert.Equal("", Rows("MST_RATE_DATEWISE", "ENT_NO = 5", "SR_NO"))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub AFailedRateInsertRollsBackTheDeleteAndKeepsTheOldRows()
        Dim b As New BLogic_Mst_Rate_DateWise()
        ' Entries 7 and 6 are stored first: one line for 7 and two for 6.
        Assert.Equal(1, b.SaveData_ROLL(New Obj_Mst_Rate_Datewise With {.T_ENT_NO = 7, .T_DATE = "01/04/2024"}, Grid({31, 3})))
        Assert.Equal(1, b.SaveData_ROLL(New Obj_Mst_Rate_Datewise With {.T_ENT_NO = 6, .T_DATE = "01/04/2024"}, Grid({21, 2}, {22, 4})))
        ' GetSchema gives the table's columns with no rows; failed starts as False, so the
        ' assertion shows that the call set it.
        Dim dt = New DataAccess().GetSchema("MST_RATE_DATEWISE"), failed As Boolean = False
        For Each ent In {6, 7}
            Dim r = dt.NewRow()
            r("CO_PATH") = "T10" : r("ENT_NO") = ent : r("SR_NO") = 1 : r("ITEM_CODE") = 99
            dt.Rows.Add(r)
        Next
        ' No grid is passed, and failed comes back ByRef.
        b.SaveFinal_ROLL(dt, Nothing, failed)
        Assert.True(failed)
        Assert.Single(Boxes.Texts)
        ' The rows stored before are all still there with their items, so the delete that went
        ' with the failed insert did not stay.
        Assert.Equal("6,1,21;6,2,22;7,1,31", Rows("MST_RATE_DATEWISE", "ENT_NO IN (6, 7) ORDER BY ENT_NO, SR_NO", "ENT_NO", "SR_NO", "ITEM_CODE"))
    End Sub

    <Fact>
    Public Sub CallBookInsertsWithTheNextNumberEditsReadsBackTheNextDateAndDeletes()
        ' m is the highest call book number in T10 before the test, and 0 when there is none.
        Dim b As New BLogic_Tt_Call_Book(), m = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) FROM TT_CALL_BOOK WHERE CO_PATH = @p0", "T10"))
        Dim c As New Obj_TT_Call_Book With {.T_ENT_DATE = "01/04/2024", .T_NEXT_DATE = "10/04/2024", .T_REMARK = "FIRST", .T_STATUS = "P"}
        ' 1 goes with a new entry and 2 with an edit, as the two saves of c show.
        Assert.Equal(1, b.SaveDataObj(c, 1))
        Assert.Equal(1, b.SaveDataObj(New Obj_TT_Call_Book With {.T_ENT_DATE = "02/04/2024", .T_NEXT_DATE = "12/04/2024", .T_REMARK = "SECOND"}, 1))
        c.T_REMARK = "FIRST EDITED" : c.T_NEXT_DATE = "20/04/2024"
        Assert.Equal(1, b.SaveDataObj(c, 2))
        Dim got = b.GetDataObj("VW_TT_CALL_BOOK", "ENT_NO = " & (m + 1))
        ' Dates are compared as dd/MM/yyyy because the read-back values may carry a time part.
        Assert.Equal({"FIRST EDITED", "01/04/2024", "20/04/2024"}, {got.T_REMARK, CDate(got.T_ENT_DATE).ToString("dd/MM/yyyy"), CDate(got.T_NEXT_DATE).ToString("dd/MM/yyyy")})
        ' Deleting m + 1 leaves "SECOND" as the only entry above m.
        Assert.Equal(1, b.DataDelete_ROLL(m + 1))
        Assert.Equal("SECOND", Db.Scalar("SELECT REMARK FROM TT_CALL_BOOK WHERE CO_PATH = @p0 AND ENT_NO > @p1", "T10", m))
        Assert.Empty(Boxes.Texts)
    End Sub

    Private Shared Function Logic(cls As String) As Object
        ' The class name is built from the table's suffix and looked up in the assembly that holds
        ' DataAccess; a suffix with no class gives Nothing, and CreateInstance then throws.
        Return Activator.CreateInstance(GetType(DataAccess).Assembly.GetType("SybeLor.LibAlveZo.BusinessLogic.BLogic_Mst_" & cls))
    End Function

    ''' <summary>Masters without CO_PATH read through GetDataObj(table, order column, query).</summary>
    Private Shared Function IsShared(b As Object) As Boolean
        ' A GetDataObj with three parameters marks a master without CO_PATH; GetMethod throws
        ' AmbiguousMatchException if a class declares more than one GetDataObj.
        Return b.GetType().GetMethod("GetDataObj").GetParameters().Length = 3
    End Function

    Private Shared Function CoFilter(b As Object) As String
        ' The filter is appended to a WHERE clause, so callers pass the company as the second
        ' value even when the filter is empty.
        Return If(IsShared(b), "", " AND CO_PATH = @p1")
    End Function

    Private Shared Function MaxCode(b As Object, table$, key$) As Integer
        ' WHERE 1 = 1 lets the filter be appended as it is; ISNULL gives 0 for an empty table, so
        ' the first new code is expected to be 1. @p0 is unused here, and the 0 only keeps "T10"
        ' in the @p1 place.
        Return CInt(Db.Scalar("SELECT ISNULL(MAX(" & key & "), 0) FROM " & table & " WHERE 1 = 1" & CoFilter(b), 0, "T10"))
    End Function

    ''' <summary>Fills a new object of the type SaveDataObj takes, as the screen would, and saves it.</summary>
    Private Shared Function Save(b As Object, key$, name$, extra$, code As Integer, text$, Optional ByRef o As Object = Nothing) As Integer
        ' The object type is the first parameter of SaveDataObj, so each master gets its own
        ' object class without naming it here.
        o = Activator.CreateInstance(b.GetType().GetMethod("SaveDataObj").GetParameters()(0).ParameterType)
        ' Extra pairs go first, then key and name: with extra "T_CO_PATH=T10", key AC_CODE, code 0
        ' and name AC_NAME "FIRST", the list is T_CO_PATH=T10, T_AC_CODE=0, T_AC_NAME=FIRST. An
        ' empty extra leaves a leading ";" that RemoveEmptyEntries drops; a text holding "=" or
        ' ";" would split wrongly.
        For Each pair In (extra & ";T_" & key & "=" & code & ";T_" & name & "=" & text).Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim f = o.GetType().GetField(pair.Split("="c)(0))
            ' Convert.ChangeType turns the text into the field's own type, such as "0" into a
            ' number, and throws when the text does not fit.
            f.SetValue(o, Convert.ChangeType(pair.Split("="c)(1), f.FieldType))
        Next
        ' This is a late-bound call, and o keeps the filled object for the caller.
        Return b.SaveDataObj(o)
    End Function

    Private Shared Function Read(b As Object, source$, key$, code As Integer) As Object
        ' Masters without CO_PATH take the key as the order column as well as in the condition.
        If IsShared(b) Then Return b.GetDataObj(source, key, key & " = " & code)
        Return b.GetDataObj(source, key & " = " & code)
    End Function

    Private Shared Function Field(o As Object, column$) As Object
        Return o.GetType().GetField("T_" & column).GetValue(o)
    End Function

    ''' <summary>A grid as the rate screens fill it: a line per rate and the empty new line at the end.</summary>
    Private Shared Function Grid(ParamArray lines As Object()()) As Js1_DataGridView
        ' The new-row line is on, so the grid ends with the empty line a rate screen leaves, and
        ' the savers must skip it.
        Dim g As New Js1_DataGridView With {.AllowUserToAddRows = True}
        ' A line fills the columns from the left: item, rate, pcs, qty, then station.
        For Each c In {"col_item_cd", "col_rate", "col_pcs", "col_qty", "col_city_cd"}
            g.Columns.Add(c, c)
        Next
        For Each line In lines
            ' A line shorter than the columns leaves the rest empty: {41, 9} sets item 41 and rate
            ' 9 only.
            g.Rows.Add(line)
        Next
        Return g
    End Function

    ''' <summary>The company's rows of a table as "a,b;c,d", numbers without trailing zeros.</summary>
    Private Shared Function Rows(table$, query$, ParamArray columns$()) As String
        Dim dt = New DataAccess().GetRecordsByQuery(table, query)
        ' Strings are shown as they are and other values through CDec with "0.###", so 7.250 reads
        ' "7.25" and 40.000 reads "40".
        Return String.Join(";", dt.Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(",", columns.Select(Function(c) If(TypeOf r(c) Is String, r(c), CDec(r(c)).ToString("0.###"))))))
    End Function
End Class
