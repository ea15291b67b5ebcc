Imports Js_DataGridView
Imports SybeLor.LibAlveZo.BusinessLogic
Imports SybeLor.LibAlveZo.Objects

''' <summary>
''' 009's cash, bank, agency and commission vouchers through the SQL Server stand-in, in company T13: each saved new
''' with its lines, ledger postings and the bills it adjusts, read back, edited and deleted, then the rules they rest on.
''' </summary>
Public Class CashAgencyVoucherTests
    Implements IDisposable

    Private Const Co = "T13"
    ''' <summary>
    ''' Dispose only disposes the watcher. A test that must raise no box checks Boxes.Texts itself
    ''' at its end.
    ''' </summary>
    Private ReadOnly Boxes As New MsgBoxWatcher()

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the company is chosen again before every test
    ''' runs.
    ''' </summary>
    Public Sub New()
        Db.UseCompany(Co)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
    End Sub

    ' The names as the classes read them; where a class spells a column two ways (one column where the grid ignores
    ' case, two under Mono) both stand here, and a line's value goes to both.
    Private Const CashCols = "Col_AgcySrNo Col_AmtBC Col_CloseBill Col_From_Adjusted_EntNo Col_From_Adjusted_SpType Col_PerBC Col_Rd_PQ " &
        "Col_Rd_pcs Col_Rd_qty Col_Sral_no Col_Tr_Code Col_amt1 Col_amt2 Col_amt3 Col_amt4 Col_amt5 Col_amt6 Col_amt7 Col_amtBC Col_per1 " &
        "Col_per2 Col_per3 Col_per4 Col_per5 Col_per6 Col_per7 Col_perBC Col_pm1 Col_pm2 Col_pm3 Col_pm4 Col_pm5 Col_pm6 Col_pm7 " &
        "col_TaxableAmt col_addless6_code col_addless7_code col_adj col_amt1 col_amt2 col_amt3 col_amt4 col_amt5 col_amt6 col_amt7 " &
        "col_billdate col_cp col_date col_invamt col_invno col_note col_nw_old col_os_days col_osamt col_part_rec col_part_recRg col_per1 " &
        "col_per2 col_per3 col_per4 col_per5 col_per6 col_per7 col_pm1 col_pm2 col_pm3 col_pm4 col_pm5 col_pm6 col_pm7 col_rd_pend " &
        "col_rg_pend col_sp_type col_tds_amt col_total_Addless col_xx_ent"
    ''' <summary>
    ''' Columns of the agency bill's item grid. The save reads col_item_cd, col_qty, col_qty1,
    ''' col_rate and col_amt from these tests' lines.
    ''' </summary>
    Private Const ItemCols = "COL_IT_CASES COL_it_PackPcs COL_it_Packing col_add_amt1 col_add_per1 col_amt col_cut col_dis_amt1 " &
        "col_dis_amt2 col_dis_per1 col_dis_per2 col_fold col_item_cd col_net_amt col_pcs col_qty col_qty1 col_rate col_rd_amt1 " &
        "col_rd_rate1 col_ref_OrderSrno col_ref_Orderno col_rem1 col_rem2 col_stock_cp col_unit_cd col_xx_ent_no col_xx_sr_no"
    ''' <summary>
    ''' The cheque grid of the agency vouchers. Each line is one cheque with its number, amount and
    ''' bank.
    ''' </summary>
    Private Const ChqCols = "Col_ChqBank_Code col_chqamt col_chqbank col_chqdate col_chqno"
    ''' <summary>
    ''' The grid of entries that the new cash form takes out of, or closes against, the voucher.
    ''' </summary>
    Private Const UnadjustCols = "Unadjust_XX_Entno Unadjust_sp_type"
    ''' <summary>
    ''' Lines of an agency commission voucher. col_xx_ent names the receipt in T_AGENCY_CASH_MN that
    ''' the line pays commission on.
    ''' </summary>
    Private Const AgcyCommiCols = "Col_AdjustAmt Col_xx_Ent col_CommiAmt col_Commidate col_NcVou_no col_cp col_nw_old col_sp_type col_xx_ent"
    ''' <summary>
    ''' Lines of a broker commission voucher. ColType and ColOldNew choose which bill table a line's
    ''' ColXXEntNo is stamped in.
    ''' </summary>
    Private Const CommiCols = "ColBillAmt ColBillDt ColBillNo ColCommiAmt ColCommiPer ColOldNew ColPaidDt ColPartyCode ColRem1 ColType ColXXEntNo"

    ''' <summary>A screen's grid: the columns named, one line per "column=value;..." (other cells "0", dates
    ''' 10/05/2024), and the empty new line a screen keeps at the end.</summary>
    Private Shared Function Grid(columns$, ParamArray lines$()) As Js1_DataGridView
        Dim g As New Js1_DataGridView()
        ' Names are split on single spaces, so a column name cannot hold one. Each column gets its
        ' name as its header too.
        For Each c In columns.Split(" "c)
            g.Columns.Add(c, c)
        Next
        For Each line In lines
            ' Rows.Add() adds a blank row and returns its index. The row goes in before the grid's
            ' empty new line, which stays last.
            Dim r = g.Rows(g.Rows.Add())
            For Each cell As DataGridViewCell In r.Cells
                Dim n = cell.OwningColumn.Name
                ' The default goes by name. For example, col_billdate, col_date, ColBillDt and
                ' ColPaidDt get 10/05/2024, while col_xx_ent and col_adj get "0".
                cell.Value = If(n.ToLower().EndsWith("date") OrElse n.EndsWith("Dt"), "10/05/2024", "0")
            Next
            ' Empty pieces are skipped, so a trailing ";" is harmless. A pair like "ColRem1=" sets
            ' the cell to an empty string.
            For Each pair In line.Split(";"c).Where(Function(p) p <> "")
                For Each cell As DataGridViewCell In r.Cells
                    ' The name match ignores case, so one pair fills every spelling of a column.
                    ' For example, col_amt1=10 sets both Col_amt1 and col_amt1.
                    If String.Equals(cell.OwningColumn.Name, pair.Split("="c)(0), StringComparison.OrdinalIgnoreCase) Then cell.Value = pair.Split("="c)(1)
                Next
            Next
        Next
        Return g
    End Function

    ' ---- one test a job: save new with its lines, postings and bills, read back, edit, delete ----

    <Fact>
    Public Sub CashOldFormSavesReadsBackEditsReturnsTheChequeAndDeletes()
        ' Old rows of this number are removed first, so a rerun starts from one pending bill 301
        ' in the sales ledger.
        Db.Execute("DELETE FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = 301", Co)
        Db.Execute("INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, PEND) VALUES (@p0, '1SL', 301, 0, 'P')", Co)
        ' Bill 302 stands only in T_OS_BILL, which is where a line marked O (old) is closed.
        Db.Execute("DELETE FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 302", Co)
        Db.Execute("INSERT INTO T_OS_BILL (CO_PATH, SP_TYPE, ENT_NO, PEND) VALUES (@p0, '1SL', 302, 'P')", Co)
        Dim g = Grid(CashCols, "col_cp=C;col_nw_old=N;col_sp_type=1SL;col_xx_ent=301;col_invno=S1;col_adj=600;col_pm1=-;col_amt1=10;col_pm5=-;col_amt5=7",
                     "col_cp=C;col_nw_old=O;col_sp_type=1SL;col_xx_ent=302;col_invno=S2;col_adj=400")
        Dim o As New Obj_T_Cash_Mn With {.T_SRAL_NO = 5, .T_NCSRAL_NO = "R5", .T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2,
            .T_REC_DATE = "10/05/2024", .T_REC_AMT = 1000, .T_ACC_BILL = "B", .T_CHQ_DATE = "10/05/2024", .T_RT_DATE = "10/05/2024"}
        ' n is predicted as the next ENT_NO of T_CASH_MN. The asserts rely on the save taking
        ' exactly that number.
        Dim b As New BLogic_T_Cash_OldMn(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_CASH_MN WHERE CO_PATH = @p0", Co))
        ' Mode 1 saves a new voucher and returns 1. Mode 2 below edits the one read back. Here the
        ' grid's adjusted amounts, 600 + 400, make the 1000 received.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "R", "F", 21, 22, 23, 24, 25, 26, 27, "", 0))
        ' One line per grid row with a bill. The empty new line at the end adds nothing.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' bank and party rows, and the discount of the first bill as a pair (sr 2 and 3)
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO < 4", Co, n))
        ' SR_NO 0 carries the whole receipt as a credit of 1000.
        Assert.Equal(1000D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO = 0", Co, n)))
        ' SR_NO 2 carries the first bill's "-" add/less of 10 as a credit.
        Assert.Equal(10D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO = 2", Co, n)))
        ' the fifth add/less goes to the fifth account passed in (25)
        Assert.Equal(25, Db.Scalar("SELECT TR_CODE FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO = 10", Co, n))
        ' Bill 301, marked N, is closed in T_TRANDATA.
        Assert.Equal("C", Db.Scalar("SELECT PEND FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = 301", Co))
        ' Bill 302, marked O, is closed in T_OS_BILL instead.
        Assert.Equal("C", Db.Scalar("SELECT PEND FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 302", Co))

        ' GetDataObj takes a view name and a where text. It returns Nothing when no row matches,
        ' as the delete check below relies on.
        Dim back = b.GetDataObj("VW_T_CASH_MN", "ent_no = " & n)
        Assert.Equal({1000D, 2D, 5D}, {back.T_REC_AMT, back.T_AC_CODE, back.T_SRAL_NO})
        ' The date goes in as dd/MM/yyyy text and comes back as 10 May, so the day is not read as
        ' the month.
        Assert.Equal(New Date(2024, 5, 10), CDate(back.T_REC_DATE))
        back.T_REC_AMT = 900
        ' Editing the read-back object rewrites the voucher under the same n.
        Assert.Equal(1, b.SaveData_ROLL(back, g, Nothing, 2, "R", "F", 21, 22, 23, 24, 25, 26, 27, "B", 0))
        ' The bank posting follows the edited amount, 1000 becoming 900.
        Assert.Equal(900D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO = 0", Co, n)))
        Assert.Equal(6, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1", Co, n))

        ' the cheque comes back: lines and discounts go, the bills are pending again, the pair is reversed as 102 and 103
        back.T_RT_DATE = "20/05/2024"
        ' The object carries the return date. Cheq_Return_Data returns 1 once the voucher is
        ' marked returned.
        Assert.Equal(1, b.Cheq_Return_Data(n, g, "R", back))
        ' CHQ_RETURN reads back as a Boolean, so it is compared with True.
        Assert.Equal(True, Db.Scalar("SELECT CHQ_RETURN FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' The four postings 0, 1, 102 and 103 are all marked ACC_PAY 'X'.
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND ACC_PAY = 'X' AND SR_NO IN (0, 1, 102, 103)", Co, n))
        ' The reversal at SR_NO 102 debits 900, the edited amount that SR_NO 0 credited.
        Assert.Equal(900D, CDec(Db.Scalar("SELECT DR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO = 102", Co, n)))
        ' The cheque return removes the voucher's lines as well as its discounts.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        Assert.Equal("P", Db.Scalar("SELECT PEND FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = 301", Co))
        Assert.Equal("P", Db.Scalar("SELECT PEND FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 302", Co))

        ' Delete by number. The grid and the book letter are passed as well.
        Assert.Equal(1, b.DataDelete_ROLL(n, g, "R"))
        ' No 1CB posting of the voucher is left, including the returned pair.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1", Co, n))
        Assert.Null(b.GetDataObj("VW_T_CASH_MN", "ent_no = " & n))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub CashNewFormSavesReadsBackEditsReturnsTheChequeAndDeletes()
        ' Seeds sale 311 (header pending, ledger row pending), old bill 313 and an earlier receipt
        ' 312. Receipt 312 is unadjusted and unlocked, and its posting is ACC_PAY 'A'.
        For Each q In {"DELETE FROM T_SALES WHERE CO_PATH = @p0 AND ENT_NO = 311", "DELETE FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 313",
                         "DELETE FROM T_TRANDATA WHERE CO_PATH = @p0 AND ENT_NO IN (311, 312)", "DELETE FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 312",
                         "INSERT INTO T_SALES (CO_PATH, ENT_NO, OPEN_CLOSE) VALUES (@p0, 311, 'P')",
                         "INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, PEND) VALUES (@p0, '1SL', 311, 0, 'P')",
                         "INSERT INTO T_OS_BILL (CO_PATH, SP_TYPE, ENT_NO, OPEN_CLOSE, PEND) VALUES (@p0, '1SL', 313, 'P', 'P')",
                         "INSERT INTO T_CASH_MN (CO_PATH, ENT_NO, TO_ADJUSTED_ENTNO, LOCK_ENTRY) VALUES (@p0, 312, 0, '')",
                         "INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, ACC_PAY) VALUES (@p0, '1CB', 312, 0, 'A')"}
            Db.Execute(q, Co)
        Next
        ' a sale and an old bill closed by this receipt, and an earlier on-account receipt (312) set against them
        Dim g = Grid(CashCols, "col_cp=C;col_nw_old=N;col_sp_type=1SL;col_xx_ent=311;Col_CloseBill=C;col_adj=500;col_pm1=-;col_amt1=5",
                     "col_cp=C;col_nw_old=O;col_sp_type=1SL;col_xx_ent=313;Col_CloseBill=C;col_adj=300",
                     "col_nw_old=;col_sp_type=1CB;Col_From_Adjusted_EntNo=312;Col_From_Adjusted_SpType=1CB;col_adj=-200")
        ' The amount received comes from the grid: 500 + 300 − 200 = 600, the last line being
        ' receipt 312 set off against the bills.
        Dim o As New Obj_T_Cash_Adjusted_Mn With {.T_SRAL_NO = 7, .T_NCSRAL_NO = "R7", .T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2,
            .T_REC_DATE = "11/05/2024", .T_REC_AMT = 600, .T_ACC_BILL = "B", .T_CHQ_DATE = "11/05/2024", .T_RT_DATE = "11/05/2024"}
        Dim b As New BLogic_T_Cash_NewMn(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_CASH_MN WHERE CO_PATH = @p0", Co))
        ' The new form takes eight accounts, 21 to 28, two more numbers and an unadjust grid. That
        ' grid has only its empty new line, so it changes nothing.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "R", "F", 21, 22, 23, 24, 25, 26, 27, 28, "", 0, 0, Grid(UnadjustCols)))
        ' Three lines, including the line that adjusts receipt 312.
        Assert.Equal(3, Db.Scalar("SELECT COUNT(*) FROM T_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' Four 1CB postings for the voucher.
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1", Co, n))
        Assert.Equal(600D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO = 0", Co, n)))
        ' Col_CloseBill C closes the sale's OPEN_CLOSE in T_SALES.
        Assert.Equal("C", Db.Scalar("SELECT OPEN_CLOSE FROM T_SALES WHERE CO_PATH = @p0 AND ENT_NO = 311", Co))
        Assert.Equal("C", Db.Scalar("SELECT OPEN_CLOSE FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 313", Co))
        ' Receipt 312 now points at this voucher and is locked as YES.
        Assert.Equal(n & " YES", Db.Scalar("SELECT TO_ADJUSTED_ENTNO FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 312", Co) & " " & Db.Scalar("SELECT LOCK_ENTRY FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 312", Co))
        ' Receipt 312's own posting is marked 'X', so it cannot be adjusted again.
        Assert.Equal("X", Db.Scalar("SELECT ACC_PAY FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = 312", Co))

        Dim back = b.GetDataObj("VW_T_CASH_MN", "ent_no = " & n)
        Assert.Equal({600D, 2D, 7D}, {back.T_REC_AMT, back.T_AC_CODE, back.T_SRAL_NO})
        back.T_REC_AMT = 650
        ' The edit changes only the amount. The grid is still the one the voucher was saved with.
        Assert.Equal(1, b.SaveData_ROLL(back, g, Nothing, 2, "R", "F", 21, 22, 23, 24, 25, 26, 27, 28, "B", 0, 0, Grid(UnadjustCols)))
        Assert.Equal(650D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO = 0", Co, n)))
        ' Still four postings: the edit rewrites them instead of adding more.
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1", Co, n))

        back.T_RT_DATE = "20/05/2024"
        Assert.Equal(1, b.Cheq_Return_Data(n, g, "R", back))
        ' The return date is stored with CHQ_RETURN set, 20 May.
        Assert.Equal(New Date(2024, 5, 20), Db.Scalar("SELECT RT_DATE FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1 AND CHQ_RETURN = 1", Co, n))
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND ACC_PAY = 'X' AND SR_NO IN (0, 1, 102, 103)", Co, n))
        ' The old bill in T_OS_BILL is pending again.
        Assert.Equal("P", Db.Scalar("SELECT PEND FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 313", Co))

        ' delete: the closed bills open again and the earlier receipt is unlocked and adjustable again
        Assert.Equal(1, b.DataDelete_ROLL(n, g, "R"))
        Assert.Null(b.GetDataObj("VW_T_CASH_MN", "ent_no = " & n))
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1", Co, n))
        ' Both closed bills are 'P' again in OPEN_CLOSE.
        Assert.Equal("P P", Db.Scalar("SELECT OPEN_CLOSE FROM T_SALES WHERE CO_PATH = @p0 AND ENT_NO = 311", Co) & " " & Db.Scalar("SELECT OPEN_CLOSE FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 313", Co))
        ' Receipt 312 points at no voucher again (0) and its lock is empty, hence the text "0 ".
        Assert.Equal("0 ", Db.Scalar("SELECT TO_ADJUSTED_ENTNO FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 312", Co) & " " & Db.Scalar("SELECT LOCK_ENTRY FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 312", Co))
        ' Its posting is payable again ('A').
        Assert.Equal("A", Db.Scalar("SELECT ACC_PAY FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = 312", Co))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub AgencyBillSavesReadsBackKeepsTheSecondQuantityOnEditAndDeletes()
        ' Item amounts 1000 + 100 = 1100, the net total. col_qty 10 + 2 = 12 and col_qty1 5 + 7.5
        ' = 12.5 match the header's two totals.
        Dim g = Grid(ItemCols, "col_item_cd=1;col_qty=10;col_qty1=5;col_rate=100;col_amt=1000;col_stock_cp=C",
                     "col_item_cd=2;col_qty=2;col_qty1=7.5;col_rate=50;col_amt=100;col_stock_cp=C")
        ' T_AC_CODE 2 is posted as the buyer under 1SL. T_DL_CODE 3 is posted as the supplier
        ' under 1PU.
        Dim o As New Obj_T_Agency With {.T_TR_CODE = 1, .T_SRAL_NO = 1, .T_NCBILL_NO = "A1", .T_BILL_DATE = "12/05/2024", .T_CHLN_DATE = "12/05/2024",
            .T_ORD_DATE = "12/05/2024", .T_LR_DATE = "12/05/2024", .T_DUE_DATE = "12/05/2024", .T_CREATED_TIME = "12/05/2024", .T_MODIFY_TIME = "13/05/2024",
            .T_DL_CODE = 3, .T_AC_CODE = 2, .T_TO_QTY = 12, .T_TO_QTY1 = 12.5D, .T_NET_TOT = 1100, .T_STATUS = "P"}
        Dim b As New BLogic_T_Agency(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_AGENCY WHERE CO_PATH = @p0", Co))
        ' The agency bill takes only the mode and the letter "A" after its grid.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "A"))
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_ITEM WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' the paired postings: the buyer debited under 1SL, the supplier credited under 1PU, both pending
        Assert.Equal(1100D, CDec(Db.Scalar("SELECT DR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = @p1 AND AC_CODE = 2 AND PEND = 'P'", Co, n)))
        Assert.Equal(1100D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1PU' AND ENT_NO = @p1 AND AC_CODE = 3 AND PEND = 'P'", Co, n)))

        Dim back = b.GetDataObj("VW_T_AGENCY", "ent_no = " & n)
        ' The second quantity comes back with its fraction, 12.5.
        Assert.Equal({1100D, 12.5D, 3D}, {back.T_NET_TOT, back.T_TO_QTY1, back.T_DL_CODE})
        back.T_NET_TOT = 1200
        back.T_MODIFY_TIME = "13/05/2024"
        ' The edit saves a net total of 1200 with the same two item lines.
        Assert.Equal(1, b.SaveData_ROLL(back, g, Nothing, 2, "A"))
        ' The edit keeps the second quantity at 12.5.
        Assert.Equal(12.5D, CDec(Db.Scalar("SELECT TO_QTY1 FROM T_AGENCY WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)))
        ' Still one posting each under 1SL and 1PU.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE IN ('1SL', '1PU') AND ENT_NO = @p1", Co, n))
        ' The buyer's debit follows the edited total.
        Assert.Equal(1200D, CDec(Db.Scalar("SELECT DR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = @p1", Co, n)))
        ' The item lines are rewritten, not added to.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_ITEM WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))

        ' The agency bill's delete takes no book letter.
        Assert.Equal(1, b.DataDelete_ROLL(n, g))
        Assert.Null(b.GetDataObj("VW_T_AGENCY", "ent_no = " & n))
        ' The two counts are added, so zero proves both tables are empty for this bill.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE IN ('1SL', '1PU') AND ENT_NO = @p1", Co, n) +
                        Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_ITEM WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub AgencyBillOfTheNewLedgerPostsToTheAgencyLedgerKeepsTheSecondQuantityAndDeletes()
        ' Amounts 1000 + 80 = 1080 and second quantities 4 + 4 = 8 match the header.
        Dim g = Grid(ItemCols, "col_item_cd=1;col_qty=10;col_qty1=4;col_rate=100;col_amt=1000", "col_item_cd=2;col_qty=1;col_qty1=4;col_rate=80;col_amt=80")
        Dim o As New Obj_T_Agency With {.T_TR_CODE = 1, .T_SRAL_NO = 1, .T_NCBILL_NO = "N1", .T_BILL_DATE = "12/05/2024", .T_CHLN_DATE = "12/05/2024",
            .T_ORD_DATE = "12/05/2024", .T_LR_DATE = "12/05/2024", .T_DUE_DATE = "12/05/2024", .T_CREATED_TIME = "12/05/2024", .T_MODIFY_TIME = "13/05/2024",
            .T_DL_CODE = 3, .T_AC_CODE = 2, .T_TO_QTY1 = 8, .T_NET_TOT = 1080}
        ' This class posts the same pair into T_AGENCY_TRANDATA instead of T_TRANDATA.
        Dim b As New BLogic_NNN_T_Agency(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_AGENCY WHERE CO_PATH = @p0", Co))
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "A"))
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE IN ('1SL', '1PU') AND ENT_NO = @p1", Co, n))
        ' Nothing reaches T_TRANDATA.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE IN ('1SL', '1PU') AND ENT_NO = @p1", Co, n))

        Dim back = b.GetDataObj("VW_T_AGENCY", "ent_no = " & n)
        Assert.Equal(8D, back.T_TO_QTY1)
        back.T_NET_TOT = 1000
        Assert.Equal(1, b.SaveData_ROLL(back, g, Nothing, 2, "A"))
        ' The edit keeps the second quantity at 8.
        Assert.Equal(8D, CDec(Db.Scalar("SELECT TO_QTY1 FROM T_AGENCY WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)))
        ' The supplier's credit follows the edited total of 1000.
        Assert.Equal(1000D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM T_AGENCY_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1PU' AND ENT_NO = @p1", Co, n)))

        Assert.Equal(1, b.DataDelete_ROLL(n, g))
        ' Delete removes both the postings and the header.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_TRANDATA WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n) +
                        Db.Scalar("SELECT COUNT(*) FROM T_AGENCY WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub AgencyVoucherOldFormSavesReadsBackEditsAndDeletes()
        ' Bill 321 has pending rows under both 1SL and 1PU. Old bill 322 stands in
        ' T_AGENCY_OS_BILL.
        For Each q In {"DELETE FROM T_TRANDATA WHERE CO_PATH = @p0 AND ENT_NO = 321", "DELETE FROM T_AGENCY_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 322",
                       "INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, PEND) VALUES (@p0, '1SL', 321, 0, 'P')",
                       "INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, PEND) VALUES (@p0, '1PU', 321, 0, 'P')",
                       "INSERT INTO T_AGENCY_OS_BILL (CO_PATH, SP_TYPE, ENT_NO, PEND) VALUES (@p0, '1SL', 322, 'P')"}
            Db.Execute(q, Co)
        Next
        ' an agency bill of this year (its paired postings) and an old one, paid by two cheques; the voucher pair and the four rows of a discount post under 1VOU
        Dim g = Grid(CashCols, "col_cp=C;col_nw_old=N;col_sp_type=1SL;col_xx_ent=321;col_adj=700;col_pm1=-;col_amt1=7",
                     "col_cp=C;col_nw_old=O;col_sp_type=1SL;col_xx_ent=322;col_adj=300")
        ' The cheques, 600 + 400 = 1000, equal both the amount received and the adjusted amounts
        ' (700 + 300).
        Dim chq = Grid(ChqCols, "col_chqno=111;col_chqamt=600;col_chqbank=SBI", "col_chqno=112;col_chqamt=400;col_chqbank=BOB")
        ' T_COMMI_DATE is given with no digits in its date.
        Dim o As New Obj_T_Agency_Cash_Mn With {.T_SRAL_NO = 3, .T_NCSRAL_NO = "V3", .T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2, .T_SUP_CODE = 3,
            .T_REC_DATE = "14/05/2024", .T_REC_AMT = 1000, .T_ACC_BILL = "B", .T_CHQ_DATE = "14/05/2024", .T_RT_DATE = "14/05/2024", .T_COMMI_DATE = "  /  /"}
        ' The agency voucher numbers follow T_AGENCY_CASH_MN.
        Dim b As New BLogic_T_Agcy_CashMn_OldPay(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0", Co))
        ' The cheque grid is the last argument.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "R", "F", 21, 22, 23, 24, 25, 26, 27, "", chq))
        ' Two lines, one per bill.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' Both cheques are kept, 1000 in all.
        Assert.Equal(1000D, CDec(Db.Scalar("SELECT SUM(CHQ_AMT) FROM T_AGENCY_CHQDETAIL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)))
        Assert.Equal(6, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1", Co, n))
        ' Both pending rows of bill 321, 1SL and 1PU, are closed, though the grid line names only
        ' 1SL.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND ENT_NO = 321 AND PEND = 'C'", Co))
        ' The old bill is closed in T_AGENCY_OS_BILL.
        Assert.Equal("C", Db.Scalar("SELECT PEND FROM T_AGENCY_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 322", Co))

        Dim back = b.GetDataObj("VW_T_AGENCY_CASH_MN", "ent_no = " & n)
        Assert.Equal({1000D, 2D, 3D}, {back.T_REC_AMT, back.T_AC_CODE, back.T_SUP_CODE})
        back.T_REC_AMT = 1100
        back.T_COMMI_DATE = "  /  /"
        ' The cheques are replaced by one of 1100, matching the edited amount.
        chq = Grid(ChqCols, "col_chqno=111;col_chqamt=1100;col_chqbank=SBI")
        Assert.Equal(1, b.SaveData_ROLL(back, g, Nothing, 2, "R", "F", 21, 22, 23, 24, 25, 26, 27, "B", chq))
        ' The two earlier cheque rows are gone: the total is 1100, not 2100.
        Assert.Equal(1100D, CDec(Db.Scalar("SELECT SUM(CHQ_AMT) FROM T_AGENCY_CHQDETAIL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)))
        ' The edit leaves the count of 1VOU postings at six.
        Assert.Equal(6, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1", Co, n))
        Assert.Equal(1100D, CDec(Db.Scalar("SELECT REC_AMT FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)))

        Assert.Equal(1, b.DataDelete_ROLL(n, g, "R"))
        Assert.Null(b.GetDataObj("VW_T_AGENCY_CASH_MN", "ent_no = " & n))
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1", Co, n) +
                        Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_CHQDETAIL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' Both rows of bill 321 are pending again.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND ENT_NO = 321 AND PEND = 'P'", Co))
        Assert.Equal("P", Db.Scalar("SELECT PEND FROM T_AGENCY_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 322", Co))
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>
    ''' The same steps run once for each ledger table, each with its own voucher class.
    ''' </summary>
    <Theory>
    <InlineData("T_TRANDATA")>
    <InlineData("T_AGENCY_TRANDATA")>
    Public Sub AgencyVoucherNewFormSavesReadsBackEditsReturnsTheChequeAndDeletesUnlockingWhatItAdjusted(ledger$)
        ' k keeps the two runs' seeded rows apart: k is the bill, k + 2 the old bill, k + 3 the
        ' earlier voucher.
        Dim k = If(ledger = "T_TRANDATA", 330, 340)
        ' @p1 + 3 is computed by the server from k. The same k is passed as @p1 to each statement.
        For Each q In {"DELETE FROM " & ledger & " WHERE CO_PATH = @p0 AND ENT_NO IN (@p1, @p1 + 3)", "DELETE FROM T_AGENCY WHERE CO_PATH = @p0 AND ENT_NO = @p1",
                       "DELETE FROM T_AGENCY_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = @p1 + 2", "DELETE FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1 + 3",
                       "INSERT INTO " & ledger & " (CO_PATH, SP_TYPE, ENT_NO, SR_NO, PEND) VALUES (@p0, '1PU', @p1, 0, 'P')",
                       "INSERT INTO T_AGENCY (CO_PATH, ENT_NO, OPEN_CLOSE) VALUES (@p0, @p1, 'P')",
                       "INSERT INTO T_AGENCY_OS_BILL (CO_PATH, SP_TYPE, ENT_NO, OPEN_CLOSE, PEND) VALUES (@p0, '1SL', @p1 + 2, 'P', 'P')",
                       "INSERT INTO T_AGENCY_CASH_MN (CO_PATH, ENT_NO, TO_ADJUSTED_ENTNO, LOCK_ENTRY) VALUES (@p0, @p1 + 3, 0, '')",
                       "INSERT INTO " & ledger & " (CO_PATH, SP_TYPE, ENT_NO, SR_NO, ACC_PAY) VALUES (@p0, '1VOU', @p1 + 3, 0, 'A')"}
            Db.Execute(q, Co, k)
        Next
        ' The amount received comes from the grid: 500 + 300 − 200 = 600, matching the one cheque
        ' of 600.
        Dim g = Grid(CashCols, $"col_cp=C;col_nw_old=N;col_sp_type=1PU;col_xx_ent={k};Col_CloseBill=C;col_adj=500;col_pm1=-;col_amt1=5",
                     $"col_cp=C;col_nw_old=O;col_sp_type=1SL;col_xx_ent={k + 2};Col_CloseBill=C;col_adj=300",
                     $"col_nw_old=;col_sp_type=1VOU;Col_From_Adjusted_EntNo={k + 3};col_adj=-200")
        Dim chq = Grid(ChqCols, "col_chqno=211;col_chqamt=600;col_chqbank=SBI")
        Dim o As New Obj_T_Agency_Cash_Mn With {.T_SRAL_NO = 4, .T_NCSRAL_NO = "V4", .T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2, .T_SUP_CODE = 3,
            .T_REC_DATE = "15/05/2024", .T_REC_AMT = 600, .T_ACC_BILL = "B", .T_CHQ_DATE = "15/05/2024", .T_RT_DATE = "15/05/2024", .T_COMMI_DATE = "  /  /",
            .T_CREATED_TIME = "15/05/2024", .T_MODIFY_TIME = "16/05/2024"}
        ' Declared as Object, so each call below is bound at run time to whichever class was
        ' chosen. Both classes must accept the same arguments.
        Dim b As Object = If(ledger = "T_TRANDATA", New BLogic_T_Agcy_CashMn_NewPay(), New BLogic_NNN_T_Agcy_CashMn_NewPay())
        Dim n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0", Co))
        ' Unlike the old form, no "F" comes before the accounts, and there are eight accounts, 21
        ' to 28.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "R", 21, 22, 23, 24, 25, 26, 27, 28, "", 0, 0, chq))
        Assert.Equal(3, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' The voucher's SR_NO 0 credit lands in the ledger under test.
        Assert.Equal(600D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1 AND SR_NO = 0", Co, n)))
        ' The bill's posting, its T_AGENCY header and the old bill are all closed.
        Assert.Equal("C C C", Db.Scalar("SELECT PEND FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1PU' AND ENT_NO = @p1", Co, k) & " " &
                     Db.Scalar("SELECT OPEN_CLOSE FROM T_AGENCY WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k) & " " &
                     Db.Scalar("SELECT OPEN_CLOSE FROM T_AGENCY_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k + 2))
        ' The earlier voucher now points at n and is locked, and its posting is marked 'X'.
        Assert.Equal(n & " YES X", Db.Scalar("SELECT TO_ADJUSTED_ENTNO FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k + 3) & " " &
                     Db.Scalar("SELECT LOCK_ENTRY FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k + 3) & " " &
                     Db.Scalar("SELECT ACC_PAY FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1", Co, k + 3))

        ' The result is put in a typed variable, so the rest of the test reads its fields
        ' directly.
        Dim back As Obj_T_Agency_Cash_Mn = b.GetDataObj("VW_T_AGENCY_CASH_MN", "ent_no = " & n)
        Assert.Equal({600D, 2D, 3D}, {back.T_REC_AMT, back.T_AC_CODE, back.T_SUP_CODE})
        back.T_REC_AMT = 650
        back.T_COMMI_DATE = "  /  /"
        back.T_MODIFY_TIME = "16/05/2024"
        Assert.Equal(1, b.SaveData_ROLL(back, g, Nothing, 2, "R", 21, 22, 23, 24, 25, 26, 27, 28, "B", 0, 0, chq))
        Assert.Equal(650D, CDec(Db.Scalar("SELECT CR_AMOUNT FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1 AND SR_NO = 0", Co, n)))
        ' One cheque row after the edit, so the rows are rewritten, not added.
        Assert.Equal(1, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_CHQDETAIL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))

        ' The return is described by a cash-voucher object that carries only the fields set here.
        Dim ret As New Obj_T_Cash_Adjusted_Mn With {.T_RT_DATE = "20/05/2024", .T_NCSRAL_NO = "V4", .T_AC_CODE = 2, .T_SUP_CODE = 3, .T_REC_AMT = 650, .T_SRAL_NO = 4}
        Assert.Equal(1, b.Cheq_Return_Data(n, g, "R", ret))
        Assert.Equal(True, Db.Scalar("SELECT CHQ_RETURN FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' SR_NO 102 debits 650, the edited amount, and is marked 'X'.
        Assert.Equal(650D, CDec(Db.Scalar("SELECT DR_AMOUNT FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1 AND SR_NO = 102 AND ACC_PAY = 'X'", Co, n)))
        ' Debits and credits of 102 and 103 net to zero, so the pair reverses itself.
        Assert.Equal(0D, CDec(Db.Scalar("SELECT SUM(DR_AMOUNT - CR_AMOUNT) FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1 AND SR_NO IN (102, 103)", Co, n)))
        Assert.Equal("P", Db.Scalar("SELECT PEND FROM T_AGENCY_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k + 2))

        ' delete opens the bills and unlocks the earlier voucher in T_AGENCY_CASH_MN, its postings payable again
        Assert.Equal(1, b.DataDelete_ROLL(n, g, "R"))
        Assert.Null(b.GetDataObj("VW_T_AGENCY_CASH_MN", "ent_no = " & n))
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1", Co, n))
        Assert.Equal("P P", Db.Scalar("SELECT OPEN_CLOSE FROM T_AGENCY WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k) & " " &
                     Db.Scalar("SELECT OPEN_CLOSE FROM T_AGENCY_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k + 2))
        ' The expected text "0  A" is 0 for no voucher, an empty lock between two spaces, then 'A'
        ' payable.
        Assert.Equal("0  A", Db.Scalar("SELECT TO_ADJUSTED_ENTNO FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k + 3) & " " &
                     Db.Scalar("SELECT LOCK_ENTRY FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, k + 3) & " " &
                     Db.Scalar("SELECT ACC_PAY FROM " & ledger & " WHERE CO_PATH = @p0 AND SP_TYPE = '1VOU' AND ENT_NO = @p1", Co, k + 3))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub AgencyCommissionVoucherSavesMarksTheReceiptsPaidReadsBackEditsAndDeletes()
        Db.Execute("DELETE FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO IN (351, 352)", Co)
        ' Receipts 351 and 352 start with an empty CPAID_NCVOU_NO.
        Db.Execute("INSERT INTO T_AGENCY_CASH_MN (CO_PATH, ENT_NO, CPAID_NCVOU_NO) VALUES (@p0, 351, ''), (@p0, 352, '')", Co)
        ' Commission 40 + 60 = 100, matching both T_COMMI_AMT and T_REC_AMT.
        Dim g = Grid(AgcyCommiCols, "col_cp=C;col_nw_old=N;col_sp_type=1VOU;col_xx_ent=351;col_CommiAmt=40;Col_AdjustAmt=40",
                     "col_cp=C;col_nw_old=N;col_sp_type=1VOU;col_xx_ent=352;col_CommiAmt=60;Col_AdjustAmt=60")
        Dim o As New Obj_T_Agency_Commi_Mn With {.T_VOU_NO = 8, .T_NCVOU_NO = "8", .T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2,
            .T_REC_DATE = "17/05/2024", .T_CHQ_DATE = "17/05/2024", .T_REC_AMT = 100, .T_COMMI_AMT = 100}
        Dim b As New BLogic_T_Agcy_Commi_Vou(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_AGENCY_COMMI_MN WHERE CO_PATH = @p0", Co))
        ' Mode 1 with "R", an empty text and two zeros.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "R", "", 0, 0))
        Assert.Equal(100D, CDec(Db.Scalar("SELECT SUM(COMMI_AMT) FROM T_AGENCY_COMMI_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)))
        ' Both receipts are stamped with the voucher's T_NCVOU_NO, "8".
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO IN (351, 352) AND CPAID_NCVOU_NO = '8'", Co))

        Dim back = b.GetDataObj("VW_T_AGENCY_COMMI_MN", "ent_no = " & n)
        Assert.Equal({100D, 8D}, {back.T_REC_AMT, back.T_VOU_NO})
        back.T_REC_AMT = 40
        ' The edit passes a new one-line grid holding only receipt 351, for 40.
        Assert.Equal(1, b.SaveData_ROLL(back, Grid(AgcyCommiCols, "col_cp=C;col_nw_old=N;col_sp_type=1VOU;col_xx_ent=351;col_CommiAmt=40"), Nothing, 2, "R", "", 0, 0))
        ' Only one line is left after the edit.
        Assert.Equal(1, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_COMMI_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        Assert.Equal(40D, CDec(Db.Scalar("SELECT REC_AMT FROM T_AGENCY_COMMI_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)))

        ' The delete is given the first two-line grid.
        Assert.Equal(1, b.DataDelete_ROLL(n, g, "R"))
        Assert.Null(b.GetDataObj("VW_T_AGENCY_COMMI_MN", "ent_no = " & n))
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_COMMI_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' After the delete both receipts are back to '', whatever the edit left in 352.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO IN (351, 352) AND CPAID_NCVOU_NO = ''", Co))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub BrokerCommissionVoucherStampsTheBillsReadsBackEditsAndDeletesClearingThem()
        ' Seeds one row each in the four bill tables that a broker voucher stamps: sale 361,
        ' return 362, journal 363 and old bill 364.
        For Each q In {"DELETE FROM T_SALES WHERE CO_PATH = @p0 AND ENT_NO = 361", "DELETE FROM T_SL_RETU WHERE CO_PATH = @p0 AND ENT_NO = 362",
                       "DELETE FROM T_JV_GST WHERE CO_PATH = @p0 AND ENT_NO = 363", "DELETE FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 364",
                       "INSERT INTO T_SALES (CO_PATH, ENT_NO) VALUES (@p0, 361)", "INSERT INTO T_SL_RETU (CO_PATH, ENT_NO) VALUES (@p0, 362)",
                       "INSERT INTO T_JV_GST (CO_PATH, ENT_NO) VALUES (@p0, 363)", "INSERT INTO T_OS_BILL (CO_PATH, SP_TYPE, ENT_NO) VALUES (@p0, '1SL', 364)"}
            Db.Execute(q, Co)
        Next
        ' Four counts of 0 or 1 are added, so 4 means every bill carries the number in @p1.
        Const Stamped = "SELECT (SELECT COUNT(*) FROM T_SALES WHERE CO_PATH = @p0 AND ENT_NO = 361 AND BRK_NCBILL_NO = @p1) + " &
            "(SELECT COUNT(*) FROM T_SL_RETU WHERE CO_PATH = @p0 AND ENT_NO = 362 AND BRK_NCBILL_NO = @p1) + " &
            "(SELECT COUNT(*) FROM T_JV_GST WHERE CO_PATH = @p0 AND ENT_NO = 363 AND BRK_NCBILL_NO = @p1) + " &
            "(SELECT COUNT(*) FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 364 AND BRK_NCBILL_NO = @p1)"
        ' The bill amounts 1000 − 200 − 100 + 500 = 1200 and commissions 10 − 2 − 1 + 5 = 12 match
        ' the header. SL with O sends 364 to T_OS_BILL.
        Dim g = Grid(CommiCols, "ColType=SL;ColOldNew=N;ColXXEntNo=361;ColBillNo=S1;ColBillAmt=1000;ColCommiPer=1;ColCommiAmt=10;ColRem1=",
                     "ColType=SLRT;ColOldNew=N;ColXXEntNo=362;ColBillNo=R1;ColBillAmt=-200;ColCommiPer=1;ColCommiAmt=-2;ColRem1=",
                     "ColType=CRNT;ColOldNew=N;ColXXEntNo=363;ColBillNo=C1;ColBillAmt=-100;ColCommiPer=1;ColCommiAmt=-1;ColRem1=",
                     "ColType=SL;ColOldNew=O;ColXXEntNo=364;ColBillNo=O1;ColBillAmt=500;ColCommiPer=1;ColCommiAmt=5;ColRem1=")
        Dim o As New Obj_T_Commi_Mn With {.T_VOU_NO = 9, .T_NCVOU_NO = "BR9", .T_VOU_DATE = "18/05/2024", .T_BR_CODE = 4, .T_BILL_AMT = 1200, .T_COMMI_AMT = 12}
        Dim b As New BLogic_T_Commi_Mn(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_COMMI_MN WHERE CO_PATH = @p0", Co))
        ' The broker voucher takes only the object, the grid, Nothing and the mode.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1))
        ' Each of the four lines is saved with the voucher number.
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_COMMI_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1 AND NCVOU_NO = 'BR9'", Co, n))
        Assert.Equal(4, Db.Scalar(Stamped, Co, "BR9"))

        Dim back = b.GetDataObj("VW_T_COMMI_MN", "ent_no = " & n)
        Assert.Equal({12D, 4D, 9D}, {back.T_COMMI_AMT, back.T_BR_CODE, back.T_VOU_NO})
        ' Changing the number on edit moves every line and stamp to BR10.
        back.T_NCVOU_NO = "BR10"
        Assert.Equal(1, b.SaveData_ROLL(back, g, Nothing, 2))
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_COMMI_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1 AND NCVOU_NO = 'BR10'", Co, n))
        Assert.Equal(4, Db.Scalar(Stamped, Co, "BR10"))

        Assert.Equal(1, b.DataDelete_ROLL(n, g))
        Assert.Null(b.GetDataObj("VW_T_COMMI_MN", "ent_no = " & n))
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_COMMI_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' Replace turns each "= @p1" into "IS NOT NULL", so this counts any stamp at all. Zero
        ' means the delete nulled BRK_NCBILL_NO in all four.
        Assert.Equal(0, Db.Scalar(Stamped.Replace("= @p1", "IS NOT NULL"), Co))
        Assert.Empty(Boxes.Texts)
    End Sub

    ' ---- the rules the jobs rest on ----

    <Fact>
    Public Sub AgencyBillIsPostedSettledOnlyWhenItsReceiptsCoverItsNetTotal()
        ' n is taken before the bill exists, so the receipt lines below can point at it through
        ' XX_ENT.
        Dim n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_AGENCY WHERE CO_PATH = @p0", Co))
        Db.Execute("DELETE FROM T_AGENCY_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = 9001", Co)
        ' Receipt lines on the bill: ADJUST 620 and 400, with TOT_DISC 20 and 0. Counted with or
        ' without the discount (1020 or 1040), they cover a net total of 1000 but not 1100.
        Db.Execute("INSERT INTO T_AGENCY_CASH_RPD (CO_PATH, ENT_NO, NO_SR, SP_TYPE, XX_ENT, NEW, ADJUST, TOT_DISC) VALUES (@p0, 9001, 0, '1SL', @p1, 'N', 620, 20), (@p0, 9001, 1, '1SL', @p1, 'N', 400, 0)", Co, n)
        Dim o As New Obj_T_Agency With {.T_TR_CODE = 1, .T_SRAL_NO = 1, .T_BILL_DATE = "12/05/2024", .T_CHLN_DATE = "12/05/2024", .T_ORD_DATE = "12/05/2024",
            .T_LR_DATE = "12/05/2024", .T_DUE_DATE = "12/05/2024", .T_CREATED_TIME = "12/05/2024", .T_MODIFY_TIME = "12/05/2024", .T_DL_CODE = 3, .T_AC_CODE = 2, .T_NET_TOT = 1000}
        ' Item amounts 600 + 400 match the first net total.
        Dim b As New BLogic_T_Agency(), g = Grid(ItemCols, "col_item_cd=1;col_amt=600", "col_item_cd=2;col_amt=400")
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "A"))
        ' Covered: both postings are saved closed.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE IN ('1SL', '1PU') AND ENT_NO = @p1 AND PEND = 'C'", Co, n))
        ' Setting the entry number makes mode 2 rewrite this same bill.
        o.T_ENT_NO = n
        o.T_NET_TOT = 1100
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 2, "A"))
        ' At 1100 the same receipts fall short, so both postings are pending again.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE IN ('1SL', '1PU') AND ENT_NO = @p1 AND PEND = 'P'", Co, n))
    End Sub

    <Fact>
    Public Sub CashVoucherTurnedOnAccountOnEditDropsItsBillLinesAndDiscountsAndReopensTheBills()
        Db.Execute("DELETE FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = 381", Co)
        Db.Execute("INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, PEND) VALUES (@p0, '1SL', 381, 0, 'P')", Co)
        ' Two lines on the same bill 381: one adjusts 300 with a "-" of 3, the other adjusts 0.
        Dim g = Grid(CashCols, "col_cp=C;col_nw_old=N;col_sp_type=1SL;col_xx_ent=381;col_adj=300;col_pm1=-;col_amt1=3", "col_cp=C;col_nw_old=N;col_sp_type=1SL;col_xx_ent=381;col_adj=0")
        Dim o As New Obj_T_Cash_Mn With {.T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2, .T_REC_DATE = "10/05/2024", .T_REC_AMT = 300, .T_ACC_BILL = "B",
            .T_CHQ_DATE = "10/05/2024", .T_RT_DATE = "10/05/2024"}
        Dim b As New BLogic_T_Cash_OldMn(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_CASH_MN WHERE CO_PATH = @p0", Co))
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "R", "F", 21, 22, 23, 24, 25, 26, 27, "", 0))
        ' The first save closes bill 381.
        Assert.Equal("C", Db.Scalar("SELECT PEND FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = 381", Co))
        o.T_ENT_NO = n
        ' Switching T_ACC_BILL from "B" to "A" turns the voucher on account on the edit.
        o.T_ACC_BILL = "A"
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 2, "R", "F", 21, 22, 23, 24, 25, 26, 27, "B", 0))
        ' No bill lines are left.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' Weighting rows above SR_NO 1 by ten makes 2 mean exactly rows 0 and 1 with no discount
        ' rows. A single discount row would make it 12.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO IN (0, 1)", Co, n) +
                        Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO > 1", Co, n) * 10)
        ' Bill 381 is pending again.
        Assert.Equal("P", Db.Scalar("SELECT PEND FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1SL' AND ENT_NO = 381", Co))
    End Sub

    <Fact>
    Public Sub ChequeReturnIsUndoneWhenTheReturnDateIsBlank()
        ' A payment on account with no bill lines.
        Dim o As New Obj_T_Cash_Adjusted_Mn With {.T_REC_PAY = "P", .T_TR_CODE = 1, .T_AC_CODE = 2, .T_REC_DATE = "10/05/2024", .T_REC_AMT = 250,
            .T_ACC_BILL = "A", .T_CHQ_DATE = "10/05/2024", .T_RT_DATE = "10/05/2024"}
        Dim b As New BLogic_T_Cash_NewMn(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_CASH_MN WHERE CO_PATH = @p0", Co))
        ' The grid has only its empty new line.
        Dim g = Grid(CashCols)
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "P", "F", 21, 22, 23, 24, 25, 26, 27, 28, "", 0, 0, Grid(UnadjustCols)))
        o.T_RT_DATE = "21/05/2024"
        Assert.Equal(1, b.Cheq_Return_Data(n, g, "P", o))
        ' Even with no lines, the return marks four postings 'X'.
        Assert.Equal(4, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND ACC_PAY = 'X'", Co, n))
        ' Saving a blank return date undoes the return.
        o.T_RT_DATE = ""
        Assert.Equal(1, b.Cheq_Return_Data(n, g, "P", o))
        ' Scalar returns no row unless RT_DATE is NULL, so this also checks that the date was
        ' cleared.
        Assert.Equal(False, Db.Scalar("SELECT CHQ_RETURN FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1 AND RT_DATE IS NULL", Co, n))
        ' Weighted as in the on-account test: rows 0 and 1 are payable again and no posting above
        ' SR_NO 1 is left.
        Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND ACC_PAY = 'A' AND SR_NO IN (0, 1)", Co, n) +
                        Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1 AND SR_NO > 1", Co, n) * 10)
    End Sub

    <Fact>
    Public Sub NewCashVoucherClosesUnadjustedEntriesReleasesThoseTakenOutAndReopensThemOnDelete()
        ' Entry 391 is a pending unadjusted entry. Voucher 392 is already adjusted to 77 and
        ' locked.
        For Each q In {"DELETE FROM T_UNADJUST WHERE CO_PATH = @p0 AND ENT_NO = 391", "DELETE FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 392",
                       "INSERT INTO T_UNADJUST (CO_PATH, ENT_NO, STATUS, TO_ADJUSTED_ENTNO) VALUES (@p0, 391, 'P', 0)",
                       "INSERT INTO T_CASH_MN (CO_PATH, ENT_NO, TO_ADJUSTED_ENTNO, LOCK_ENTRY) VALUES (@p0, 392, 77, 'YES')"}
            Db.Execute(q, Co)
        Next
        ' The first line takes 100 from entry 391, matching the 100 received. The second line
        ' adjusts nothing.
        Dim g = Grid(CashCols, "col_nw_old=;col_sp_type=1UNLST;col_xx_ent=391;Col_From_Adjusted_EntNo=391;col_adj=100", "col_nw_old=;col_sp_type=1UNLST;col_xx_ent=0;col_adj=0")
        Dim o As New Obj_T_Cash_Adjusted_Mn With {.T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2, .T_REC_DATE = "10/05/2024", .T_REC_AMT = 100,
            .T_ACC_BILL = "B", .T_CHQ_DATE = "10/05/2024", .T_RT_DATE = "10/05/2024"}
        Dim b As New BLogic_T_Cash_NewMn(), n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_CASH_MN WHERE CO_PATH = @p0", Co))
        ' The unadjust grid names voucher 392 under 1CB as taken out of the adjustment.
        Assert.Equal(1, b.SaveData_ROLL(o, g, Nothing, 1, "R", "F", 21, 22, 23, 24, 25, 26, 27, 28, "", 0, 0,
                                        Grid(UnadjustCols, "Unadjust_sp_type=1CB;Unadjust_XX_Entno=392", "Unadjust_sp_type=1PU;Unadjust_XX_Entno=0")))
        ' Entry 391 is closed and points at the new voucher.
        Assert.Equal("C " & n, Db.Scalar("SELECT STATUS FROM T_UNADJUST WHERE CO_PATH = @p0 AND ENT_NO = 391", Co) & " " & Db.Scalar("SELECT TO_ADJUSTED_ENTNO FROM T_UNADJUST WHERE CO_PATH = @p0 AND ENT_NO = 391", Co))
        ' Voucher 392 is released: no adjusting voucher and an empty lock.
        Assert.Equal("0 ", Db.Scalar("SELECT TO_ADJUSTED_ENTNO FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 392", Co) & " " & Db.Scalar("SELECT LOCK_ENTRY FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = 392", Co))
        Assert.Equal(1, b.DataDelete_ROLL(n, g, "R"))
        ' The delete reopens entry 391 and clears its pointer.
        Assert.Equal("P 0", Db.Scalar("SELECT STATUS FROM T_UNADJUST WHERE CO_PATH = @p0 AND ENT_NO = 391", Co) & " " & Db.Scalar("SELECT TO_ADJUSTED_ENTNO FROM T_UNADJUST WHERE CO_PATH = @p0 AND ENT_NO = 391", Co))
    End Sub

    <Fact>
    Public Sub FailedCashSaveIsRolledBackAsAWholeAndSaysWhy()
        ' n is the number the save will try and fail to use.
        Dim n = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_CASH_MN WHERE CO_PATH = @p0", Co))
        ' a posting already stands under the voucher's number, so the ledger insert fails after the header went in
        Db.Execute("INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO) VALUES (@p0, '1CB', @p1, 1)", Co, n)
        ' Bill 393 starts pending, so it can be checked after the failure.
        Db.Execute("DELETE FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 393", Co)
        Db.Execute("INSERT INTO T_OS_BILL (CO_PATH, SP_TYPE, ENT_NO, PEND) VALUES (@p0, '1SL', 393, 'P')", Co)
        Dim o As New Obj_T_Cash_Mn With {.T_REC_PAY = "R", .T_TR_CODE = 1, .T_AC_CODE = 2, .T_REC_DATE = "10/05/2024", .T_REC_AMT = 300, .T_ACC_BILL = "B",
            .T_CHQ_DATE = "10/05/2024", .T_RT_DATE = "10/05/2024"}
        Dim g = Grid(CashCols, "col_cp=C;col_nw_old=O;col_sp_type=1SL;col_xx_ent=393;col_adj=300", "col_cp=C;col_nw_old=O;col_sp_type=1SL;col_xx_ent=393;col_adj=0")
        ' The save returns 0 when it fails.
        Assert.Equal(0, New BLogic_T_Cash_OldMn().SaveData_ROLL(o, g, Nothing, 1, "R", "F", 21, 22, 23, 24, 25, 26, 27, "", 0))
        ' Exactly one box reports the failure.
        Assert.Single(Boxes.Texts)
        ' The header and the lines written before the failing insert are both gone.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_CASH_MN WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n) +
                        Db.Scalar("SELECT COUNT(*) FROM T_CASH_RPD WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n))
        ' The bill the save would have closed is still pending.
        Assert.Equal("P", Db.Scalar("SELECT PEND FROM T_OS_BILL WHERE CO_PATH = @p0 AND ENT_NO = 393", Co))
        ' The seeded posting is removed. No voucher n was kept, so the next save takes n again and
        ' would fail on this row.
        Db.Execute("DELETE FROM T_TRANDATA WHERE CO_PATH = @p0 AND SP_TYPE = '1CB' AND ENT_NO = @p1", Co, n)
    End Sub

    <Fact>
    Public Sub CommissionVoucherWithANonNumericNumberOrAMissingEntryIsRefusedBeforeAnythingIsWritten()
        ' T_NCVOU_NO "C-8" is not a number, and no entry number is set.
        Dim o As New Obj_T_Agency_Commi_Mn With {.T_NCVOU_NO = "C-8", .T_REC_DATE = "17/05/2024", .T_CHQ_DATE = "17/05/2024", .T_REC_AMT = 10}
        ' The header count is taken so that no header row written can be detected.
        Dim b As New BLogic_T_Agcy_Commi_Vou(), before = Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_COMMI_MN WHERE CO_PATH = @p0", Co)
        ' In mode 1 the refusal returns 0 with one box.
        Assert.Equal(0, b.SaveData_ROLL(o, Grid(AgcyCommiCols, "col_xx_ent=351", "col_xx_ent=352"), Nothing, 1, "R", "", 0, 0))
        Assert.Single(Boxes.Texts)
        ' An entry number set for the edit below, in mode 2.
        o.T_ENT_NO = 99999
        ' For mode 2 with this entry number the save returns −1.
        Assert.Equal(-1, b.SaveData_ROLL(o, Grid(AgcyCommiCols, "col_xx_ent=351", "col_xx_ent=352"), Nothing, 2, "R", "", 0, 0))
        ' Neither refusal added a header row.
        Assert.Equal(before, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_COMMI_MN WHERE CO_PATH = @p0", Co))
        ' No receipt was stamped with the refused number.
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_AGENCY_CASH_MN WHERE CO_PATH = @p0 AND CPAID_NCVOU_NO = 'C-8'", Co))
    End Sub
End Class
