Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports SybeLor.LibAlveZo.BusinessLogic

''' <summary>Part 009's audit logs through the SQL Server stand-in: the old and new voucher rows they are given.</summary>
Public Class AuditLogTests
    Implements IDisposable
    ' Dismisses every message box a test makes; a box that the test did not read and clear fails it.
    Private ReadOnly boxes As New MsgBoxWatcher()

    ''' <summary>
    ''' xUnit makes a fresh instance for each test and disposes it afterwards, so this emptiness
    ''' check ends every test in the class. The watcher is disposed before its Texts are read.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        Assert.Empty(boxes.Texts)
    End Sub

    ''' <summary>Company T9LG with empty logs and one voucher of each kind, read back as the screens read them.</summary>
    Private Shared Function Setup() As BLogic_Com_Function
        ' The company is chosen before the clean-up. Every statement below, and Logged and Count,
        ' filter on CO_PATH 'T9LG', so rows of other companies are left alone.
        Db.UseCompany("T9LG")
        ' The log tables are emptied along with the vouchers. The tests expect the first log
        ' written after Setup to get UNQ_ENTNO 1, the next one 2, and so on.
        For Each t In {"R_LOGCASH", "R_LOGISSUE", "R_LOGMAIN", "R_LOGDETAIL", "T_CASH_MN", "T_JV_GST", "I_MILL_CH", "T_SALES", "T_SL_ITEM"}
            Db.Execute("DELETE FROM " & t & " WHERE CO_PATH = 'T9LG'")
        Next
        ' Cash voucher 1. REMARK_1 is 60 characters long, but the NEW log row reads it back as 50,
        ' so the log keeps only its first 50.
        Db.Execute("INSERT INTO T_CASH_MN (CO_PATH, ENT_NO, TR_CODE, AC_CODE, REC_PAY, NCSRAL_NO, REC_DATE, REC_AMT, ACC_BILL, REMARK_1, REMARK_2, CHQ_NO, CHQ_CODE) " &
                   "VALUES ('T9LG', 1, 10, 20, 'R', 'R-1', @p0, 500, 'A', @p1, 'by cheque', '1234', 3)", New Date(2024, 5, 10), New String("r"c, 60))
        ' Journal voucher 2. SL_PU 'SL' and EXP_INC 'C' come back joined as the log's PAY_TYPE 'SL
        ' C'.
        Db.Execute("INSERT INTO T_JV_GST (CO_PATH, ENT_NO, CR_CODE, DR_CODE, EXP_INC, SL_PU, VOU_NO, ENT_DATE, DR_AMOUNT, REMARK_1, NOTE_ADJ_BILLNO) " &
                   "VALUES ('T9LG', 2, 30, 31, 'C', 'SL', 9, @p0, 75, 'rent', 'B-7')", New Date(2024, 5, 11))
        ' Mill issue 3. Its ISS_PCS, ISS_QTY and ISS_KGS reappear in R_LOGISSUE as IT_PCS, IT_QTY
        ' and IT_KGS.
        Db.Execute("INSERT INTO I_MILL_CH (CO_PATH, ENT_NO, TR_CODE, AC_CODE, PU_CODE, ITEM_CODE, NCCHLN_NO, CHLN_DATE, PU_BILLNO, ISS_PCS, ISS_QTY, ISS_KGS, PU_RATE, JOB_RATE) " &
                   "VALUES ('T9LG', 3, 10, 20, 21, 5, 'M-3', @p0, 'P-9', 4, 120.5, 30, 45, 6)", New Date(2024, 5, 12))
        ' Sales bill 4. The two item lines inserted below share its ENT_NO and NCBILL_NO.
        Db.Execute("INSERT INTO T_SALES (CO_PATH, ENT_NO, TR_CODE, SRAL_NO, NCBILL_NO, BILL_DATE, AC_CODE, HASTE, TO_PCS, TO_QTY, NET_TOT, TAXABLE_AMT, TY_CODE) " &
                   "VALUES ('T9LG', 4, 10, 4, 'S-4', @p0, 20, 'H', 3, 90, 1050, 1000, 2)", New Date(2024, 5, 13))
        ' SR_NO is the only thing that differs between the two lines, so a log row of one line is
        ' picked out by SR_NO.
        For Each sr In {1, 2}
            Db.Execute("INSERT INTO T_SL_ITEM (CO_PATH, ENT_NO, SR_NO, NCBILL_NO, ITEM_CODE, IT_PCS, IT_QTY, IT_RATE, IT_AMOUNT, FOLD_AMT, TOT_GST_P, TOT_GST_A) " &
                       "VALUES ('T9LG', 4, @p0, 'S-4', 5, 1, 45, 11, 500, 2, 5, 25)", sr)
        Next
        Return New BLogic_Com_Function()
    End Function

    ''' <summary>The columns (joined by |) of the one log row of T9LG that the condition picks.</summary>
    Private Shared Function Logged(table As String, where As String, columns As String) As String
        ' The query is built from the arguments and runs on its own adapter. Assert.Single fails
        ' unless exactly one row matches. Values are joined in their default text form, so a
        ' two-place decimal column reads as 500.00 and a NULL as an empty piece.
        Using da As New SqlDataAdapter("SELECT " & columns & " FROM " & table & " WHERE CO_PATH = 'T9LG' AND " & where, Db.ConnectionString("evraro"))
            Dim t As New DataTable()
            da.Fill(t)
            Return String.Join("|", Assert.Single(t.Rows.Cast(Of DataRow)()).ItemArray)
        End Using
    End Function

    ''' <summary>
    ''' The where text is spliced in as given, after the T9LG filter.
    ''' </summary>
    Private Shared Function Count(table As String, where As String) As Integer
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM " & table & " WHERE CO_PATH = 'T9LG' AND " & where))
    End Function

    <Fact>
    Public Sub CashBankLogKeepsOldAndNewOrTheDeletedVoucher()
        Dim com = Setup(), log As New BLogic_RCashBank()
        Dim old = com.GetData("T_CASH_MN", "ENT_NO = 1"), edited = old.Copy()
        edited.Rows(0)("REC_AMT") = 650
        ' An EDIT with both tables returns 1 and writes an OLD and a NEW row under one UNQ_ENTNO,
        ' which is 1 here.
        Assert.Equal(1, log.SaveData_ROLL(old, edited, "CASHBANK", "ADMIN", "EDIT"))
        ' A DEL passes Nothing for the new rows and is logged under UNQ_ENTNO 2.
        Assert.Equal(1, log.SaveData_ROLL(com.GetData("T_JV_GST", "ENT_NO = 2"), Nothing, "JVGST", "ADMIN", "DEL"))
        Assert.Empty(boxes.Texts)
        ' A voucher table without rows writes nothing and says why.
        Assert.Equal(0, log.SaveData_ROLL(old.Clone(), Nothing, "CASHBANK", "ADMIN", "DEL"))
        ' The row-less table raised exactly one box. Clearing it keeps Dispose from failing the
        ' test.
        Assert.Single(boxes.Texts)
        boxes.Texts.Clear()
        ' These are the OLD and NEW rows of the edit. The refused DEL added no row, as the DEL
        ' count below shows.
        Assert.Equal(2, Count("R_LOGCASH", "ENTRY_TYPE <> 'DEL'"))
        ' Each header field lands in a fixed log column: REC_PAY as PAY_TYPE, the user argument as
        ' MUSER and the book argument as BOOK.
        Assert.Equal("500.00|R|A|R-1|20|10|1234|3|ADMIN|CASHBANK", Logged("R_LOGCASH", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'OLD'", "AMOUNT, PAY_TYPE, ACC_BILL, NCSRAL_NO, AC_CODE, TR_CODE, CHQ_NO, CHQ_CODE, MUSER, BOOK"))
        Assert.Equal("650.00|" & New String("r"c, 50) & "|by cheque", Logged("R_LOGCASH", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'NEW'", "AMOUNT, REMARK_1, REMARK_2"))
        ' Any other book is a journal voucher: its own columns, and ACC_BILL X.
        Assert.Equal("SL C|X|rent|B-7|31|30|9|75.00", Logged("R_LOGCASH", "UNQ_ENTNO = 2 AND ENTRY_TYPE = 'DEL'", "PAY_TYPE, ACC_BILL, REMARK_1, REMARK_2, AC_CODE, TR_CODE, NCSRAL_NO, AMOUNT"))
        Assert.Equal(1, Count("R_LOGCASH", "ENTRY_TYPE = 'DEL'"))
    End Sub

    <Fact>
    Public Sub IssueLogKeepsTheIssuedQuantities()
        Dim com = Setup()
        Dim old = com.GetData("I_MILL_CH", "ENT_NO = 3"), edited = old.Copy()
        edited.Rows(0)("ISS_PCS") = 5
        ' The copy differs from the stored issue only in ISS_PCS, 4 becoming 5.
        Assert.Equal(1, New BLogic_RIssue().SaveData_ROLL(old, edited, "MILLISSUE", "ADMIN", "EDIT"))
        Assert.Equal("4.00", Logged("R_LOGISSUE", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'OLD'", "IT_PCS"))
        ' Quantities keep three places and rates two, so 120.5 reads as 120.500 and 45 as 45.00.
        Assert.Equal("5.00|120.500|30.000|M-3|P-9|10|20|21|5|45.00|6.00|MILLISSUE", Logged("R_LOGISSUE", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'NEW'", "IT_PCS, IT_QTY, IT_KGS, NCCHLN_NO, PU_BILLNO, TR_CODE, AC_CODE, PU_CODE, ITEM_CODE, PU_RATE, JOB_RATE, BOOK"))
    End Sub

    <Fact>
    Public Sub SalesLogKeepsTheBillAndEachOfItsLines()
        Dim com = Setup()
        Dim oldMain = com.GetData("T_SALES", "ENT_NO = 4"), newMain = oldMain.Copy()
        Dim oldLines = com.GetData("T_SL_ITEM", "ENT_NO = 4"), newLines = oldLines.Copy()
        newMain.Rows(0)("NET_TOT") = 1100
        newLines.Rows(1)("IT_AMOUNT") = 550
        ' The bill and its lines go in one call and share one UNQ_ENTNO.
        Assert.Equal(1, New BLogic_RSales().SaveData_ROLL(oldMain, newMain, oldLines, newLines, "SALES", "ADMIN", "EDIT"))
        Assert.Equal(1, New BLogic_RSales().SaveData_ROLL(oldMain, Nothing, oldLines, Nothing, "SALES", "ADMIN", "DEL"))
        Assert.Equal("1050.00", Logged("R_LOGMAIN", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'OLD'", "NET_TOT"))
        Assert.Equal("1100.00|S-4|4|2|H|3|90.000|1000.00|SALES", Logged("R_LOGMAIN", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'NEW'", "NET_TOT, NCBILL_NO, SRAL_NO, TY_CODE, HASTE, TO_PCS, TO_QTY, TAXABLE_AMT, BOOK"))
        ' Two lines, each with an OLD and a NEW row.
        Assert.Equal(4, Count("R_LOGDETAIL", "UNQ_ENTNO = 1"))
        Assert.Equal("550.00|2.00|5.00|25.00", Logged("R_LOGDETAIL", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'NEW' AND SR_NO = 2", "IT_AMOUNT, FOLD_AMT, TOT_GST_P, TOT_GST_A"))
        Assert.Equal("500.00", Logged("R_LOGDETAIL", "UNQ_ENTNO = 1 AND ENTRY_TYPE = 'OLD' AND SR_NO = 2", "IT_AMOUNT"))
        ' The deleted bill is logged once, under the next number.
        Assert.Equal("DEL", Logged("R_LOGMAIN", "UNQ_ENTNO = 2", "ENTRY_TYPE"))
        ' Each of the bill's two lines is logged as DEL under the deleted bill's number.
        Assert.Equal(2, Count("R_LOGDETAIL", "UNQ_ENTNO = 2 AND ENTRY_TYPE = 'DEL'"))
        ' An edit that gives only new lines logs them.
        Assert.Equal(1, New BLogic_RSales().SaveData_ROLL(oldMain, newMain, Nothing, newLines, "SALES", "ADMIN", "EDIT"))
        ' Because the old lines are Nothing, only the two NEW line rows are written under
        ' UNQ_ENTNO 3.
        Assert.Equal(2, Count("R_LOGDETAIL", "UNQ_ENTNO = 3 AND ENTRY_TYPE = 'NEW'"))
    End Sub
End Class
