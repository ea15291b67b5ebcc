Imports System.Data.SqlClient
Imports Js_DataGridView
Imports SybeLor.LibAlveZo.BusinessLogic
Imports SybeLor.LibAlveZo.Objects

''' <summary>
''' Part 009's sales, purchase and journal vouchers through the SQL Server stand-in: each bill is saved with its
''' lines and ledger rows (T_TRANDATA) in one transaction, read back, edited and deleted; then the posting rules.
''' </summary>
Public Class SalesVoucherTests
    ''' <summary>
    ''' Account codes for the journal test. NewBill writes the same 12001 and 12002 as T_AC_CODE and
    ''' T_TR_CODE, and the expected ledger strings spell all three numbers out literally, so
    ''' changing a constant alone leaves those strings out of step.
    ''' </summary>
    Private Const Party As Integer = 12001, SalesAc As Integer = 12002, TdsAc As Integer = 12067

    ' Each spelling the classes use: Mono finds grid columns by exact name, the .NET grid ignores case.
    Private Shared ReadOnly Cols As String() = ("Col_Cut Col_InwardPcs Col_Qty Col_VouSrNo col_Add_Amt1 col_GRS_KGS col_GRS_PCS " &
        "col_HsnCd col_InwardQty col_LESS_KGS col_PartyChNo col_Plain col_Second col_Short col_VouNo col_add_amt1 col_add_per1 " &
        "col_adls_a1 col_adls_a2 col_adls_a5 col_adls_p1 col_adls_p2 col_adls_p5 col_amt col_bl_pcs col_cess_a col_cess_p " &
        "col_cgst_a col_cgst_p col_chadti col_cut col_dis_amt1 col_dis_amt2 col_dis_per1 col_dis_per2 col_fold col_fold_amt " &
        "col_fold_per col_hsnCd col_hsn_code col_igst_a col_igst_p col_inward_qty col_it_bale col_item_cd col_kgs col_mrp " &
        "col_net_amt col_net_mrp col_pcs col_pu_billno col_pu_code col_pu_lessamt1 col_pu_lessper1 col_pu_sralno col_qty col_qty1 " &
        "col_rate col_rd_amt1 col_rd_rate1 col_ref_Ordno col_ref_chlnno col_ref_lotno col_ref_ordno col_rem1 col_rem2 col_rem3 " &
        "col_rem4 col_rem5 col_rem6 col_rt_pcs col_sgst_a col_sgst_p col_shtg_qty col_stock_cp col_tot_gst_a col_tot_gst_p " &
        "col_unit_cd col_vat_a1 col_vat_a2 col_vat_p1 col_vat_p2 col_xx_ent_no col_xx_sr_no").Split(" "c)

    ''' <summary>
    ''' Chooses company T12 and returns a bill of type T dated 10/05/2024 (every date field) with totals for two
    ''' lines: sub 15000, SGST 375, CGST 375, net 15750. The grid holds those lines as the screens fill them, both
    ''' linked to lines of a challan in I_SL_CH_IT, and the staging tables T12_DT (rolls) and T12_OUT (outward) hold
    ''' two rows of this company.
    ''' </summary>
    Private Function NewBill(Of T As New)(ByRef grid As Js1_DataGridView) As T
        Db.UseCompany("T12")
        ' The empty Catch lets setup go on when CREATE TABLE fails with a SqlException, for
        ' instance because an earlier call already made the table. Any other exception type still
        ' escapes.
        Try
            Db.Execute("CREATE TABLE T12_DT (CO_PATH varchar(100), SR_NO int, NO_SR int, QTY numeric(18,3), REMARK_1 varchar(50), " &
                       "ITEM_CODE int, IT_CUT numeric(18,2), IT_DT_PCS numeric(18,2), IT_DT_NETQTY numeric(18,3), WEIGHT numeric(18,3), " &
                       "COLOUR_CODE int, SIZE_CODE int, FR_AMT numeric(18,2), PCS numeric(18,2), TOTAL_QTY numeric(18,2), CP varchar(10), " &
                       "ITEM_SERIALNO varchar(50), ITEM_COLOUR varchar(50))")
            Db.Execute("CREATE TABLE T12_OUT (CO_PATH varchar(100), LOT_NO varchar(50), ITEMSR_NO varchar(50), NO_SR int, " &
                       "SEND_GQTY numeric(18,2), SEND_FQTY numeric(18,2), SEND_TPQTY numeric(18,2), SHORT_QTY numeric(18,3), " &
                       "SHORT_PER numeric(18,2), SEND_GKGS numeric(18,2))")
        Catch ex As SqlException
        End Try
        ' Clearing this company's staging rows makes every call start from exactly the two rows
        ' inserted below. Otherwise a second NewBill in the same run would leave SR_NO 1 and 2
        ' twice.
        Db.Execute("DELETE FROM T12_DT WHERE CO_PATH = 'T12'")
        Db.Execute("DELETE FROM T12_OUT WHERE CO_PATH = 'T12'")
        ' A fresh challan number: one past the highest ENT_NO for T12, or 1 on an empty table
        ' through ISNULL. If the highest is 4, the two challan lines go in as ENT_NO 5 with SR_NO
        ' 1 and 2, clear of rows from earlier runs.
        Dim challan = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM I_SL_CH_IT WHERE CO_PATH = 'T12'"))
        ' The grid goes back through the ByRef parameter. The journal test passes Nothing, so its
        ' grid is simply dropped.
        grid = New Js1_DataGridView()
        For Each c In Cols
            grid.Columns.Add(c, c)
        Next
        For line = 1 To 2
            ' The roll row's SR_NO is the line number and its item is 12000 + line. The one @p1
            ' value, 100 * line, fills QTY, IT_DT_NETQTY and TOTAL_QTY, so the roll quantities
            ' equal the grid's col_qty.
            Db.Execute("INSERT INTO T12_DT VALUES ('T12', @p0, 1, @p1, 'ROLL', @p2, 0, 1, @p1, 0, 0, 0, 0, 1, @p1, 'P', '', '')", line, 100 * line, 12000 + line)
            ' The outward row uses lot L1 and carries the line number twice: as text in ITEMSR_NO
            ' and as a number in NO_SR. All three send quantities equal the line's qty.
            Db.Execute("INSERT INTO T12_OUT VALUES ('T12', 'L1', @p0, @p0, @p1, @p1, @p1, 0, 0, 0)", line.ToString(), 100 * line)
            ' The challan lines start with STOCK_CP 'P'. The sales tests expect a save to turn
            ' them to 'C' and a delete to return them to 'P'.
            Db.Execute("INSERT INTO I_SL_CH_IT (CO_PATH, ENT_NO, SR_NO, STOCK_CP) VALUES ('T12', @p0, @p1, 'P')", challan, line)
            Dim row = grid.Rows(grid.Rows.Add())
            ' The dictionary ignores case, so one key fills every spelling of a column. For
            ' example, col_hsnCd fills both col_hsnCd and col_HsnCd, and col_qty fills both
            ' col_qty and col_Qty.
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                {"col_item_cd", 12000 + line}, {"col_pcs", 10 * line}, {"col_qty", 100 * line}, {"col_qty1", 100 * line},
                {"col_rate", 50}, {"col_amt", 5000 * line}, {"col_net_amt", 5000 * line}, {"col_unit_cd", 1},
                {"col_sgst_p", 2.5}, {"col_sgst_a", 125 * line}, {"col_cgst_p", 2.5}, {"col_cgst_a", 125 * line},
                {"col_tot_gst_p", 5}, {"col_tot_gst_a", 250 * line}, {"col_stock_cp", "P"}, {"col_hsnCd", "5208"},
                {"col_xx_ent_no", challan}, {"col_xx_sr_no", line}}
            ' Any column without a value gets 0, so no cell in either row is left empty.
            For Each c As DataGridViewCell In row.Cells
                c.Value = If(values.ContainsKey(c.OwningColumn.Name), values(c.OwningColumn.Name), 0)
            Next
        Next
        Dim b As New T
        ' GetFields sees public fields only. Every public String field whose name ends in DATE,
        ' _TIME or _UPTO gets the same date; fields of other types keep their defaults.
        For Each f In GetType(T).GetFields()
            If f.FieldType Is GetType(String) AndAlso (f.Name.EndsWith("DATE") OrElse f.Name.EndsWith("_TIME") OrElse f.Name.EndsWith("_UPTO")) Then f.SetValue(b, "10/05/2024")
        Next
        ' T_TO_QTY1 is 290, not the 300 of T_TO_QTY, so the tests can check that this separately
        ' entered figure survives save, read-back and edit.
        For Each v In {"T_AC_CODE:12001", "T_TR_CODE:12002", "T_NCBILL_NO:T12/1", "T_SUB_TOT:15000", "T_SGST_AMT:375", "T_CGST_AMT:375",
                       "T_TAXABLE_AMT:15000", "T_NET_TOT:15750", "T_TO_QTY:300", "T_TO_QTY1:290", "T_SRAL_NO:7", "T_REMARK_1:FIRST"}
            ' A bill type without one of these fields returns Nothing here and the field is
            ' skipped. Convert.ChangeType turns the text into the field's own type, for example
            ' "15750" into a Decimal. All numbers are whole, so the culture's decimal separator
            ' plays no part.
            Dim f = GetType(T).GetField(v.Split(":"c)(0))
            If f IsNot Nothing Then f.SetValue(b, Convert.ChangeType(v.Split(":"c)(1), f.FieldType))
        Next
        Return b
    End Function

    ''' <summary>The ledger rows of one entry, as "sr_no ac_code dr cr" joined by "; " in sr_no order.</summary>
    Private Function Ledger(spType As String, entNo As Integer) As String
        Dim rows As New List(Of String)
        ' The rows are read on a connection of this method's own, separate from the business-logic
        ' calls being checked.
        Using cn As New SqlConnection(EltaNex.EltaNex.All_sSQL_Strg), cmd As New SqlCommand(
                "SELECT SR_NO, AC_CODE, DR_AMOUNT, CR_AMOUNT FROM T_TRANDATA WHERE CO_PATH = 'T12' AND SP_TYPE = @p0 AND ENT_NO = @p1 ORDER BY SR_NO", cn)
            cmd.Parameters.AddWithValue("@p0", spType)
            cmd.Parameters.AddWithValue("@p1", entNo)
            cn.Open()
            Using r = cmd.ExecuteReader()
                While r.Read()
                    ' The invariant "0.##" format drops trailing zeros, so 15750.00 prints as
                    ' 15750, 0.40 as 0.4 and 15.75 as 15.75. A NULL column prints as nothing,
                    ' which is why the planted row in the rollback test reads "13  1 0" with two
                    ' spaces.
                    rows.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1} {2:0.##} {3:0.##}", r(0), r(1), r(2), r(3)))
                End While
            End Using
        End Using
        ' An entry with no ledger rows yields "", which the delete checks compare against.
        Return String.Join("; ", rows)
    End Function

    ''' <summary>
    ''' The full life of a sales invoice: a new save, a read-back, an edit that adds a round-off,
    ''' and a delete, with the challan lines flipping to 'C' and back to 'P'.
    ''' </summary>
    <Fact>
    Public Sub SalesInvoiceIsSavedReadEditedAndDeleted()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        Dim logic As New BLogic_T_Sales()
        Using boxes As New MsgBoxWatcher()
            ' The mode argument is 1 for a first save and 2 when resaving a bill read back. Each
            ' successful call is expected to return 1.
            Assert.Equal(1, logic.SaveData_ROLL(bill, grid, Nothing, 1, "T12_DT", "T12_OUT", "INVOICE", New DataTable()))
            ' After the save, the new entry is taken as one past the bill's T_ENT_NO.
            Dim ent = bill.T_ENT_NO + 1
            Dim challan = grid.Item("col_xx_ent_no", 0).Value
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SL_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM I_OUTWARD_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM I_SL_CH_IT WHERE CO_PATH = 'T12' AND ENT_NO = @p0 AND STOCK_CP = 'C'", challan))
            ' Row 0 debits party 12001 and row 1 credits 12002 with the 15750 net. Rows 13 to 16
            ' are two tax pairs of 375 each against 12002. Debits and credits both come to 16500.
            Assert.Equal("0 12001 15750 0; 1 12002 0 15750; 13 71 0 375; 14 12002 375 0; 15 74 0 375; 16 12002 375 0", Ledger("1SL", ent))

            Dim saved = logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent)
            Assert.Equal(15750D, saved.T_NET_TOT)
            Assert.Equal(290D, saved.T_TO_QTY1)
            ' Raising the net to 16000 with a round-off of 250 moves only the party row. The sales
            ' row stays at 15750 and row 21 credits 83 with the 250, so both sides come to 16750.
            saved.T_NET_TOT = 16000
            saved.T_ROUND_OFF = 250
            saved.T_MODIFY_TIME = "11/05/2024"
            Assert.Equal(1, logic.SaveData_ROLL(saved, grid, Nothing, 2, "T12_DT", "T12_OUT", "INVOICE", New DataTable()))
            Assert.Equal(290D, logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent).T_TO_QTY1)
            Assert.StartsWith("0 12001 16000 0; 1 12002 0 15750; ", Ledger("1SL", ent))
            Assert.EndsWith("; 21 83 0 250", Ledger("1SL", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))

            Assert.Equal(1, logic.DataDelete_ROLL(ent, grid))
            Assert.Null(logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent))
            Assert.Equal("", Ledger("1SL", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM I_OUTWARD_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            ' The delete must return the challan lines to 'P', undoing the 'C' that the first save
            ' set.
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM I_SL_CH_IT WHERE CO_PATH = 'T12' AND ENT_NO = @p0 AND STOCK_CP = 'P'", challan))
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    ''' <summary>
    ''' The digital-print logic takes a shorter overload. With no round-off on the edit, the sales
    ''' row follows the party row to 15800.
    ''' </summary>
    <Fact>
    Public Sub DigitalPrintSalesBillIsSavedReadEditedAndDeleted()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        Dim logic As New BLogic_T_SalesDigital()
        Using boxes As New MsgBoxWatcher()
            Assert.Equal(1, logic.SaveData_ROLL(bill, grid, Nothing, 1, "T12_DT", "T12_OUT"))
            Dim ent = bill.T_ENT_NO + 1
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SL_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM I_OUTWARD_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.StartsWith("0 12001 15750 0; 1 12002 0 15750; 13 71 0 375", Ledger("1SL", ent))
            Dim saved = logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent)
            Assert.Equal(290D, saved.T_TO_QTY1)
            saved.T_NET_TOT = 15800
            saved.T_MODIFY_TIME = "11/05/2024"
            Assert.Equal(1, logic.SaveData_ROLL(saved, grid, Nothing, 2, "T12_DT", "T12_OUT"))
            Assert.Equal(290D, logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent).T_TO_QTY1)
            Assert.StartsWith("0 12001 15800 0; 1 12002 0 15800; ", Ledger("1SL", ent))
            Assert.Equal(1, logic.DataDelete_ROLL(ent, grid))
            Assert.Null(logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent))
            Assert.Equal("", Ledger("1SL", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SL_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    ''' <summary>
    ''' This logic posts only the party and sales rows, so the whole ledger is compared exactly,
    ''' with no tax rows.
    ''' </summary>
    <Fact>
    Public Sub SalesBillIsSavedReadEditedAndDeleted()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        Dim logic As New BLogic_T_SalesPurchase()
        Using boxes As New MsgBoxWatcher()
            Assert.Equal(1, logic.SaveData_ROLL(bill, grid, Nothing, 1, "T12_DT"))
            Dim ent = bill.T_ENT_NO + 1
            Dim challan = grid.Item("col_xx_ent_no", 0).Value
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM I_SL_CH_IT WHERE CO_PATH = 'T12' AND ENT_NO = @p0 AND STOCK_CP = 'C'", challan))
            ' Unlike the invoice logic, no tax pairs are expected here even though the bill
            ' carries 375 of SGST and CGST.
            Assert.Equal("0 12001 15750 0; 1 12002 0 15750", Ledger("1SL", ent))
            Dim saved = logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent)
            saved.T_NET_TOT = 15800
            Assert.Equal(1, logic.SaveData_ROLL(saved, grid, Nothing, 2, "T12_DT"))
            Assert.Equal(290D, logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent).T_TO_QTY1)
            Assert.Equal("0 12001 15800 0; 1 12002 0 15800", Ledger("1SL", ent))
            Assert.Equal(1, logic.DataDelete_ROLL(ent, grid))
            Assert.Null(logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent))
            Assert.Equal("", Ledger("1SL", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM I_SL_CH_IT WHERE CO_PATH = 'T12' AND ENT_NO = @p0 AND STOCK_CP = 'P'", challan))
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    ''' <summary>
    ''' TCS of 15.75 raises the net to 15750 + 15.75 = 15765.75. TDS of 150 adds a balanced pair:
    ''' row 27 debits 12067 and row 28 credits the party.
    ''' </summary>
    <Fact>
    Public Sub EmbroiderySalesBillPostsTheTdsPair()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        bill.T_TDS_AMT = 150
        bill.T_TCS_AMT = 15.75
        bill.T_NET_TOT = 15765.75
        Dim logic As New BLogic_T_Sales_Emb()
        Using boxes As New MsgBoxWatcher()
            Assert.Equal(1, logic.SaveData_ROLL(bill, grid, Nothing, 1, TdsAc))
            Dim ent = bill.T_ENT_NO + 1
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.EndsWith("; 25 69 0 15.75; 27 12067 150 0; 28 12001 0 150", Ledger("1SL", ent))
            ' The whole entry must balance. The 150 TDS pair cancels itself and the 15.75 TCS
            ' credit on row 25 is matched by the higher party debit.
            Assert.Equal(0D, CDec(Db.Scalar("SELECT SUM(DR_AMOUNT - CR_AMOUNT) FROM T_TRANDATA WHERE CO_PATH = 'T12' AND SP_TYPE = '1SL' AND ENT_NO = @p0", ent)))
            ' Exactly two rows of the entry must carry CBJ 'PU' and PEND 'C'.
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_TRANDATA WHERE CO_PATH = 'T12' AND SP_TYPE = '1SL' AND ENT_NO = @p0 AND CBJ = 'PU' AND PEND = 'C'", ent))
            Dim saved = logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent)
            Assert.Equal(290D, saved.T_TO_QTY1)
            saved.T_TDS_AMT = 0
            saved.T_MODIFY_TIME = "11/05/2024"
            Assert.Equal(1, logic.SaveData_ROLL(saved, grid, Nothing, 2, TdsAc))
            Assert.Equal(290D, logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent).T_TO_QTY1)
            ' With TDS set to 0 on the edit, rows 27 and 28 disappear and the ledger ends at the
            ' TCS row.
            Assert.EndsWith("; 16 12002 375 0; 25 69 0 15.75", Ledger("1SL", ent))
            Assert.Equal(1, logic.DataDelete_ROLL(ent, grid))
            Assert.Null(logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent))
            Assert.Equal("", Ledger("1SL", ent))
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub AgencyCommissionBillIsSavedEditedAndDeleted()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        ' This logic takes the entry number as an argument, so the test picks the next free
        ' T_SALES number itself.
        Dim ent = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_SALES WHERE CO_PATH = 'T12'"))
        Dim logic As New BLogic_T_Sales_CommiAgcy()
        Using boxes As New MsgBoxWatcher()
            Assert.Equal(1, logic.SaveData_ROLL(bill, ent))
            Assert.Equal(15750D, CDec(Db.Scalar("SELECT NET_TOT FROM T_SALES WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent)))
            ' A single item row, SR_NO 1, carries the whole 15000 sub total rather than the two
            ' grid lines.
            Assert.Equal(15000D, CDec(Db.Scalar("SELECT IT_AMOUNT FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0 AND SR_NO = 1", ent)))
            Assert.StartsWith("0 12001 15750 0; 1 12002 0 15750; 13 71 0 375", Ledger("1SL", ent))
            ' A tax posting that cannot be built stops the save before anything is written.
            bill.T_NET_TOT = 15800 : bill.T_AC_NAME = Nothing
            ' The rejected save returns 0 and raises exactly one message. Both NET_TOT and the
            ' ledger keep the first save's 15750.
            Assert.Equal(0, logic.SaveData_ROLL(bill, ent))
            Assert.Equal(15750D, CDec(Db.Scalar("SELECT NET_TOT FROM T_SALES WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent)))
            Assert.StartsWith("0 12001 15750 0; 1 12002 0 15750; 13 71 0 375", Ledger("1SL", ent))
            Assert.Single(boxes.Texts) : boxes.Texts.Clear()
            ' An empty name, unlike Nothing, lets the same bill save.
            bill.T_AC_NAME = ""
            Assert.Equal(1, logic.SaveData_ROLL(bill, ent))
            Assert.Equal(15800D, CDec(Db.Scalar("SELECT NET_TOT FROM T_SALES WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent)))
            ' The edit still leaves a single item row.
            Assert.Equal(1, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.StartsWith("0 12001 15800 0; ", Ledger("1SL", ent))
            Assert.Equal(1, logic.DataDelete_ROLL(ent, grid))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SALES WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal("", Ledger("1SL", ent))
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    ''' <summary>
    ''' Returns use their own view VW_T_SL_RETU, item table T_SLR_ITEM and SP_TYPE 1SL_RT. An extra
    ''' empty grid is passed as the last argument.
    ''' </summary>
    <Fact>
    Public Sub SalesReturnIsSavedReadEditedAndDeleted()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales_Return)(grid)
        Dim logic As New BLogic_T_Sales_Return()
        Using boxes As New MsgBoxWatcher()
            Assert.Equal(1, logic.SaveData_ROLL(bill, grid, Nothing, 1, "T12_DT", New Js1_DataGridView()))
            Dim ent = bill.T_ENT_NO + 1
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SLR_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.StartsWith("0 12001 15750 0; 1 12002 0 15750; 13 71 0 375", Ledger("1SL_RT", ent))
            Dim saved = logic.GetDataObj("VW_T_SL_RETU", "ENT_NO = " & ent)
            Assert.Equal(290D, saved.T_TO_QTY1)
            saved.T_NET_TOT = 15800
            saved.T_MODIFY_TIME = "11/05/2024"
            Assert.Equal(1, logic.SaveData_ROLL(saved, grid, Nothing, 2, "T12_DT", New Js1_DataGridView()))
            Assert.Equal(290D, logic.GetDataObj("VW_T_SL_RETU", "ENT_NO = " & ent).T_TO_QTY1)
            Assert.StartsWith("0 12001 15800 0; 1 12002 0 15800; ", Ledger("1SL_RT", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_SLR_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(1, logic.DataDelete_ROLL(ent, grid))
            Assert.Null(logic.GetDataObj("VW_T_SL_RETU", "ENT_NO = " & ent))
            Assert.Equal("", Ledger("1SL_RT", ent))
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub PurchaseIsSavedWithItsTdsBookReadEditedAndDeleted()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Purchase)(grid)
        ' TDS of 1% on 15000 gives 150. It is set both as T_T_TDS_AMT and T_TDS_AMT, with
        ' T_ON_TDS_AMT as the base.
        bill.T_T_TDS_PER = 1 : bill.T_T_TDS_AMT = 150 : bill.T_TDS_PER = 1 : bill.T_TDS_AMT = 150 : bill.T_ON_TDS_AMT = 15000
        Dim logic As New BLogic_T_Purchase()
        Using boxes As New MsgBoxWatcher()
            Assert.Equal(1, logic.SaveData_ROLL(bill, grid, Nothing, 1, "T12_DT", TdsAc))
            Dim ent = bill.T_ENT_NO + 1
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_PU_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(2, Db.Scalar("SELECT COUNT(*) FROM T_PU_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(150D, CDec(Db.Scalar("SELECT TDS_AMT FROM T_TDS_BOOK WHERE CO_PATH = 'T12' AND XX_ENT = @p0 AND SP_TYPE = '1PU'", ent)))
            ' A purchase reverses the sales sides: the party is credited and 12002 debited with
            ' 15750, and each 375 tax pair flips. The TDS pair credits 12067 and debits the party
            ' with 150.
            Assert.Equal("0 12001 0 15750; 1 12002 15750 0; 2 12067 0 150; 3 12001 150 0; 13 12002 0 375; 14 71 375 0; 15 12002 0 375; 16 74 375 0", Ledger("1PU", ent))
            Dim saved = logic.GetDataObj("VW_T_PURCHASE", "ENT_NO = " & ent)
            Assert.Equal(15750D, saved.T_NET_TOT)
            ' Only T_T_TDS_AMT is zeroed; T_TDS_AMT stays 150. The book row must still vanish on
            ' the edit, so the TDS book follows T_T_TDS_AMT.
            saved.T_T_TDS_AMT = 0
            saved.T_NET_TOT = 15800
            Assert.Equal(1, logic.SaveData_ROLL(saved, grid, Nothing, 2, "T12_DT", TdsAc))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_TDS_BOOK WHERE CO_PATH = 'T12' AND XX_ENT = @p0 AND SP_TYPE = '1PU'", ent))
            Assert.StartsWith("0 12001 0 15800; 1 12002 15800 0; ", Ledger("1PU", ent))
            Assert.Equal(1, logic.DataDelete_ROLL(ent, grid))
            Assert.Null(logic.GetDataObj("VW_T_PURCHASE", "ENT_NO = " & ent))
            Assert.Equal("", Ledger("1PU", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_PU_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub JournalVoucherIsSavedReadEditedAndDeletedForExpenseAndIncome()
        Dim logic As New BLogic_T_Jv_Tds_entry()
        ' Both vouchers are built before the loop. Passing Nothing for the ByRef grid discards the
        ' grid each call builds.
        Dim jvs = {NewBill(Of Obj_T_Jv_Tds_entry)(Nothing), NewBill(Of Obj_T_Jv_Tds_entry)(Nothing)}
        Using boxes As New MsgBoxWatcher()
            ' Kind "E" credits the party and debits 12002 with 10000; "I" reverses both sides and
            ' the 375 tax pairs. The TDS pair on rows 21 and 22 is the same for both kinds. Only
            ' "E" writes a T_TDS_BOOK row.
            For Each kind In {"E", "I"}
                Dim jv = jvs(If(kind = "E", 0, 1))
                jv.T_V_TYPE = "JVGST" : jv.T_DR_CODE = SalesAc : jv.T_CR_CODE = Party : jv.T_NCBILL_NO = "12"
                jv.T_DR_AMOUNT = 10000 : jv.T_NET_AMOUNT = 10000 : jv.T_TDS_CODE = TdsAc : jv.T_TDS_PER = 1 : jv.T_TDS_AMT = 100
                Assert.Equal(1, logic.SaveDataObj(jv, 1, kind, "P"))
                ' Here the entry number comes from the logic's TCurEntNo rather than from the
                ' bill.
                Dim ent = logic.TCurEntNo
                Assert.Equal(If(kind = "E", 1, 0), Db.Scalar("SELECT COUNT(*) FROM T_TDS_BOOK WHERE CO_PATH = 'T12' AND XX_ENT = @p0 AND SP_TYPE = '1JVGST'", ent))
                ' The 375 pairs on rows 11 to 14 match the SGST and CGST amounts that NewBill sets
                ' on the voucher.
                Assert.Equal(If(kind = "E", "0 12001 0 10000; 1 12002 10000 0; 11 12002 0 375; 12 71 375 0; 13 12002 0 375; 14 74 375 0; 21 12067 0 100; 22 12001 100 0",
                                "0 12001 10000 0; 1 12002 0 10000; 11 12002 375 0; 12 71 0 375; 13 12002 375 0; 14 74 0 375; 21 12067 0 100; 22 12001 100 0"), Ledger("1JVGST", ent))
                Dim saved = logic.GetDataObj("VW_T_JV_GST", "ENT_NO = " & ent)
                Assert.Equal(10000D, saved.T_NET_AMOUNT)
                saved.T_NET_AMOUNT = 12000
                Assert.Equal(1, logic.SaveDataObj(saved, 2, kind, "P"))
                Assert.StartsWith(If(kind = "E", "0 12001 0 12000; ", "0 12001 12000 0; "), Ledger("1JVGST", ent))
                Assert.Equal(1, logic.DataDelete_ROLL(ent))
                Assert.Null(logic.GetDataObj("VW_T_JV_GST", "ENT_NO = " & ent))
                Assert.Equal("", Ledger("1JVGST", ent))
                Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_TDS_BOOK WHERE CO_PATH = 'T12' AND XX_ENT = @p0 AND SP_TYPE = '1JVGST'", ent))
            Next
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub LedgerPostsTaxesTcsAndRoundOffFromTheCutOffOn()
        ' Two bills one day apart, each with IGST 750, cess 30, TCS 10 and round-off 0.4: 15000 +
        ' 750 + 30 + 10 + 0.4 = 15790.4.
        Dim grids(1) As Js1_DataGridView
        Dim bills = {NewBill(Of Obj_T_Sales)(grids(0)), NewBill(Of Obj_T_Sales)(grids(1))}
        Using boxes As New MsgBoxWatcher()
            For i = 0 To 1
                Dim bill = bills(i)
                bill.T_BILL_DATE = If(i = 0, "10/02/2023", "11/02/2023")
                bill.T_SGST_AMT = 0 : bill.T_CGST_AMT = 0 : bill.T_IGST_AMT = 750 : bill.T_CESS_AMT = 30
                bill.T_TCS_AMT = 10 : bill.T_ROUND_OFF = 0.4D : bill.T_NET_TOT = 15790.4D
                Assert.Equal(1, New BLogic_T_Sales().SaveData_ROLL(bill, grids(i), Nothing, 1, "T12_DT", "T12_OUT", "INVOICE", New DataTable()))
                Dim ent = bill.T_ENT_NO + 1
                ' On the earlier date the round-off is folded into the sales credit (15780.4) and
                ' no row 21 exists. On the later date the sales row credits 15780 and row 21
                ' credits 83 with 0.4. Both sides come to 16570.4 either way.
                Assert.Equal(If(i = 0,
                                "0 12001 15790.4 0; 1 12002 0 15780.4; 2 77 0 750; 3 12002 750 0; 17 68 0 30; 18 12002 30 0; 25 69 0 10",
                                "0 12001 15790.4 0; 1 12002 0 15780; 2 77 0 750; 3 12002 750 0; 17 68 0 30; 18 12002 30 0; 21 83 0 0.4; 25 69 0 10"),
                             Ledger("1SL", ent))
                Assert.Equal(0D, CDec(Db.Scalar("SELECT SUM(DR_AMOUNT) - SUM(CR_AMOUNT) FROM T_TRANDATA WHERE CO_PATH = 'T12' AND SP_TYPE = '1SL' AND ENT_NO = @p0", ent)))
            Next
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub PartyRowClosesOnceReceiptsInCashRpdCoverTheBill()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        Dim logic As New BLogic_T_Sales()
        Using boxes As New MsgBoxWatcher()
            Assert.Equal(1, logic.SaveData_ROLL(bill, grid, Nothing, 1, "T12_DT", "T12_OUT", "INVOICE", New DataTable()))
            Dim ent = bill.T_ENT_NO + 1
            ' Row 0 is the party row. After a first save its PEND is 'P'.
            Dim party = "SELECT PEND FROM T_TRANDATA WHERE CO_PATH = 'T12' AND SP_TYPE = '1SL' AND ENT_NO = @p0 AND SR_NO = 0"
            Assert.Equal("P", Db.Scalar(party, ent))
            Dim receipt = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_CASH_RPD WHERE CO_PATH = 'T12'"))
            ' The same receipt number is reused. Its earlier row is deleted first, so only one
            ' adjustment of the current amount stands against the bill.
            For Each received In {10000D, 16000D}
                Db.Execute("DELETE FROM T_CASH_RPD WHERE CO_PATH = 'T12' AND ENT_NO = @p0", receipt)
                ' The receipt row adjusts the given amount against this 1SL entry, with a TOT_DISC
                ' of 250.
                Db.Execute("INSERT INTO T_CASH_RPD (CO_PATH, ENT_NO, NO_SR, SP_TYPE, XX_ENT, NEW, ADJUST, TOT_DISC) VALUES ('T12', @p0, 1, '1SL', @p1, 'N', @p2, 250)", receipt, ent, received)
                Dim saved = logic.GetDataObj("VW_T_SALES", "ENT_NO = " & ent)
                saved.T_MODIFY_TIME = "11/05/2024"
                ' The party row is checked only after a mode 2 resave. A receipt of 10000 leaves
                ' it 'P'; 16000, above the 15750 net, turns it 'C'.
                Assert.Equal(1, logic.SaveData_ROLL(saved, grid, Nothing, 2, "T12_DT", "T12_OUT", "INVOICE", New DataTable()))
                Assert.Equal(If(received = 16000D, "C", "P"), Db.Scalar(party, ent))
            Next
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub FailedSaveIsRolledBackAsAWhole()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        ' The number the save is expected to take, computed before the planted row goes in.
        Dim ent = CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM T_SALES WHERE CO_PATH = 'T12'"))
        Dim challan = grid.Item("col_xx_ent_no", 0).Value
        ' A ledger row left behind under the next number: the new bill's own row 13 then cannot be inserted.
        Db.Execute("INSERT INTO T_TRANDATA (CO_PATH, SP_TYPE, ENT_NO, SR_NO, DR_AMOUNT, CR_AMOUNT) VALUES ('T12', '1SL', @p0, 13, 1, 0)", ent)
        Try
            Using boxes As New MsgBoxWatcher()
                ' The failed save returns 0 and raises exactly one message.
                Assert.Equal(0, New BLogic_T_Sales().SaveData_ROLL(bill, grid, Nothing, 1, "T12_DT", "T12_OUT", "INVOICE", New DataTable()))
                Assert.Single(boxes.Texts)
            End Using
            ' Nothing of the bill may remain: no header, items or rolls, only the planted ledger
            ' row, and the challan lines stay 'P'.
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SALES WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SL_DT WHERE CO_PATH = 'T12' AND ENT_NO = @p0", ent))
            Assert.Equal("13  1 0", Ledger("1SL", ent))
            Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM I_SL_CH_IT WHERE CO_PATH = 'T12' AND ENT_NO = @p0 AND STOCK_CP = 'C'", challan))
        Finally
            ' The planted row is removed even when an assertion fails, so it cannot block a later
            ' run's save under the same number.
            Db.Execute("DELETE FROM T_TRANDATA WHERE CO_PATH = 'T12' AND SP_TYPE = '1SL' AND ENT_NO = @p0", ent)
        End Try
    End Sub

    <Fact>
    Public Sub EditOfABillDeletedMeanwhileWritesNothing()
        Dim grid As Js1_DataGridView = Nothing
        Dim bill = NewBill(Of Obj_T_Sales)(grid)
        ' No bill with entry 12999 is created in this test, so the edit has nothing to update.
        bill.T_ENT_NO = 12999
        Using boxes As New MsgBoxWatcher()
            ' An edit of a missing entry returns -1 without a message, and leaves no ledger or
            ' item rows under that number.
            Assert.Equal(-1, New BLogic_T_SalesPurchase().SaveData_ROLL(bill, grid, Nothing, 2, "T12_DT"))
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal("", Ledger("1SL", 12999))
        Assert.Equal(0, Db.Scalar("SELECT COUNT(*) FROM T_SL_ITEM WHERE CO_PATH = 'T12' AND ENT_NO = 12999"))
    End Sub
End Class
