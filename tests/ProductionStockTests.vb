Imports System.Data
Imports Js_DataGridView
Imports SybeLor.LibAlveZo.BusinessLogic
Imports SybeLor.LibAlveZo.Objects

''' <summary>
''' 009's production and stock entries (loom, cutting, inward, job work, sales challans, mill issues) through the
''' SQL Server stand-in, in company T11: each saved new with its lines, read back, edited and deleted, then the
''' totals, links and rollbacks they rest on.
''' </summary>
Public Class ProductionStockTests
    Implements IDisposable

    Private Const Co = "T11"
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test has a fresh watcher, and Dispose stops it.
    ''' </summary>
    Private ReadOnly Boxes As New MsgBoxWatcher()

    Public Sub New()
        Db.UseCompany(Co)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Dispose()
    End Sub

    ''' <summary>
    ''' Space-separated names the job issue save reads from its grid; Grid makes one column per
    ''' name, and a line naming a column not listed here throws when its cell is looked up.
    ''' </summary>
    Private Const JobIssueCols = "col_srno Col_cchlnNo col_item_cd col_pcs col_rate col_qty col_r_pcs col_r_qty col_cut col_rem1 col_remB " &
        "col_kgs col_r_kgs col_Dgv_rem4 ColDtlRefno ColDtlInwardLinkNo ColPurPartyCode ColPurNcBillno ColPurSral_no ColPurNoSr ColPurRate " &
        "ColPurAmt Col_Jobcard_no col_sgst_p col_sgst_a col_cgst_p col_cgst_a col_igst_p col_igst_a col_tot_gst_p col_tot_gst_a " &
        "Col_IT_TAXABLE col_narr3 col_narr4 Col_IT_FINAL col_unit_cd col_LINK_JOBCARD_SRALNO col_LINK_JOBCARD_SRNO Col_InwardVouNo Col_InwardSrNo"
    ''' <summary>
    ''' The sales challan grid, shared by both challan savers.
    ''' </summary>
    Private Const ChallanCols = "col_item_cd col_rem1 col_rem2 col_rem3 col_rem4 col_rem5 col_fold col_cut col_pcs col_qty col_qty1 col_kgs " &
        "col_rate col_amt col_unit_cd col_adls_p1 col_adls_a1 col_adls_p2 col_adls_a2 col_vat_p1 col_vat_a1 col_vat_p2 col_vat_a2 col_rem6 " &
        "Col_entno Col_ent_srno Col_stk_cp"
    ' The mill issue reads the piece serial as col_nosr and as col_Nosr: one column where the grid ignores case, two under Mono.
    Private Const MillCols = "col_srno col_qty Col_Pu_Kgs col_nosr col_Nosr col_puentno col_recqty col_shortqty col_recentno col_recSralNo " &
        "col_RecNcBillNo col_itremark col_RecNoSr col_pu_item_srno col_jobno Col_RecKgs col_cp"
    ''' <summary>
    ''' The piece grid of the multi mill issue, with one line per purchase piece.
    ''' </summary>
    Private Const MultiCols = "col_dtl_qty col_dtl_pu_nosr col_dtl_pu_entno col_dtl_pu_srno col_pu_kgs col_dtl_pu_item_srno col_jobno col_dtl_cp"
    ''' <summary>
    ''' The issue-line grid of the mill issues; both savers take it even when it has no filled line.
    ''' </summary>
    Private Const MultiIssCols = "col_iss_pcs col_iss_qty col_iss_kgs col_pu_rate col_entno"

    ''' <summary>A screen's grid: the columns named, one line per "column=value;..." (other cells "0", True and False
    ''' ticks as a check box holds them), and the empty new line a screen keeps at the end.</summary>
    Private Shared Function Grid(columns$, ParamArray lines$()) As Js1_DataGridView
        Dim g As New Js1_DataGridView()
        For Each c In columns.Split(" "c)
            g.Columns.Add(c, c)
        Next
        For Each line In lines
            ' Rows.Add() with no values returns the new row's index, so r is the line just added.
            Dim r = g.Rows(g.Rows.Add())
            For Each cell As DataGridViewCell In r.Cells
                ' Every cell starts as "0", so a column a line does not name reads as zero rather
                ' than empty.
                cell.Value = "0"
            Next
            For Each pair In line.Split(";"c)
                ' "True" and "False" become Boolean ticks, and any other value stays text, so
                ' "col_pcs=10" stores the string "10". A value holding "=" or ";" cannot be
                ' written.
                Dim v = pair.Split("="c)(1), tick As Boolean
                g(pair.Split("="c)(0), r.Index).Value = If(Boolean.TryParse(v, tick), CObj(tick), v)
            Next
        Next
        Return g
    End Function

    ''' <summary>The next entry number of the company's table, as the save will give it.</summary>
    Private Shared Function NextNo(table$) As Integer
        ' Taken before the save, this is the number the save is expected to give; ISNULL makes it
        ' 1 for an empty table.
        Return CInt(Db.Scalar("SELECT ISNULL(MAX(ENT_NO), 0) + 1 FROM " & table & " WHERE CO_PATH = @p0", Co))
    End Function

    ''' <summary>The company's rows of a table as "a,b;a,b", with the values @p1... of the condition.</summary>
    Private Shared Function Rows(table$, columns$, where$, ParamArray values As Object()) As String
        ' Its own connection reads the values as stored, so numeric columns keep their scale: a
        ' numeric(18,3) 50 joins as "50.000", and NULL as "".
        Using cn As New SqlClient.SqlConnection(EltaNex.EltaNex.All_sSQL_Strg),
              cmd As New SqlClient.SqlCommand("SELECT " & columns & " FROM " & table & " WHERE CO_PATH = @p0 AND " & where, cn)
            cmd.Parameters.AddWithValue("@p0", Co)
            ' Values take @p1 onward in order, @p0 being the company.
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & (i + 1), values(i))
            Next
            Dim t As New DataTable()
            cn.Open()
            t.Load(cmd.ExecuteReader())
            ' Each row's values are joined by "," and the rows by ";"; no rows give "".
            Return String.Join(";", t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray)))
        End Using
    End Function

    ' ---- one test a job: save new with lines, read back, edit, delete ----

    <Fact>
    Public Sub BeamEntrySavesReadsBackEditsAndDeletes()
        ' n is the entry number the save is expected to give the beam.
        Dim b As New BLogic_L_Beam_Entry(), n = NextNo("L_BEAM_ENTRY")
        ' The two blank dates are a single space each; the read-back shows the empty completion
        ' date as "".
        Dim o As New Obj_L_BEAM_ENTRY With {.T_BEAM_NO = "B7", .T_WARP_DATE = "15/04/2024", .T_BEAM_QTY = 1200.5D, .T_MACHINE_NO = "M3",
            .T_BEAM_POSITION = "TOP", .T_REMARK = "NEW", .T_INSTALL_DATE = "16/04/2024", .T_SPREADER_DATE = " ", .T_COMP_DATE = " ", .T_ENDS = 4800}
        ' 1 saves a new entry, and 2 below edits one.
        Assert.Equal(1, b.SaveDataObj(o, 1))
        Dim got = b.GetDataObj("VW_L_BEAM_ENTRY", "ENT_NO = " & n)
        Assert.Equal(New Object() {"B7", 1200.5D, 4800, "M3"}, {got.T_BEAM_NO, got.T_BEAM_QTY, got.T_ENDS, got.T_MACHINE_NO})
        ' The install date comes back with a time part, so only its start is checked.
        Assert.StartsWith("16/04/2024", got.T_INSTALL_DATE)
        Assert.Equal("", got.T_COMP_DATE)
        ' got, as read back, is edited and saved; the count query below shows that the completion
        ' date is now stored.
        got.T_REMARK = "EDITED" : got.T_COMP_DATE = "30/04/2024" : got.T_SPREADER_DATE = " "
        Assert.Equal(1, b.SaveDataObj(got, 2))
        Assert.Equal("EDITED", b.GetDataObj("VW_L_BEAM_ENTRY", "ENT_NO = " & n).T_REMARK)
        Assert.Equal(1, CInt(Db.Scalar("SELECT COUNT(*) FROM L_BEAM_ENTRY WHERE CO_PATH = @p0 AND COMP_DATE IS NOT NULL AND ENT_NO = @p1", Co, n)))
        ' A delete returns 1, and GetDataObj then gives Nothing for the number.
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("VW_L_BEAM_ENTRY", "ENT_NO = " & n))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub ProductionSavesWorkerLinesReadsBackEditsAndDeletes()
        Dim b As New BLogic_L_Production(), n = NextNo("L_PRODUCTION")
        Dim o As New Obj_L_Production With {.T_MACHINE_NO = "M3", .T_TAKA_NO = 12, .T_FOLD_DATE = "15/04/2024", .T_FOLD_MTR = 110.5D, .T_DESIGN = "D1"}
        Const Cols = "col_WORKER_CODE COL_IT_QTY COL_IT_RATE COL_IT_AMT"
        ' Two worker lines: the first with amount 120, the second without one, so its amount cell
        ' holds "0".
        Assert.Equal(1, b.SaveDataObj(o, Grid(Cols, "col_WORKER_CODE=11001;COL_IT_QTY=60;COL_IT_AMT=120", "col_WORKER_CODE=11002;COL_IT_QTY=50.5"), 1))
        Dim got = b.GetDataObj("L_PRODUCTION", "ENT_NO = " & n)
        Assert.Equal(New Object() {12, 110.5D, "D1"}, {got.T_TAKA_NO, got.T_FOLD_MTR, got.T_DESIGN})
        ' Lines are numbered 1 and 2 in grid order, and amounts keep two decimals.
        Assert.Equal("1,11001,120.00;2,11002,0.00", Rows("L_PRODUCTION_DETAIL", "SR_NO, WORKER_CODE, IT_AMT", "ENT_NO = @p1 ORDER BY SR_NO", n))
        got.T_DESIGN = "D2"
        ' The edit sends one line, and it replaces both stored lines.
        Assert.Equal(1, b.SaveDataObj(got, Grid(Cols, "col_WORKER_CODE=11003"), 2))
        Assert.Equal("D2", b.GetDataObj("L_PRODUCTION", "ENT_NO = " & n).T_DESIGN)
        Assert.Equal("1,11003", Rows("L_PRODUCTION_DETAIL", "SR_NO, WORKER_CODE", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("L_PRODUCTION", "ENT_NO = " & n))
        ' The delete takes the worker lines with the header.
        Assert.Equal("", Rows("L_PRODUCTION_DETAIL", "SR_NO", "ENT_NO = @p1", n))
        Assert.Empty(Boxes.Texts)
    End Sub
    <Fact>
    Public Sub CuttingSavesLinesReadsBackEditsAndDeletes()
        Dim b As New BLogic_I_Cut_Main(), n = NextNo("I_CUT_MAIN")
        Const Cols = "col_item_cd colcut colpcs colqty col_Colour_cd col_Size_cd"
        ' The header totals of 30 pieces and 75.5 are read back as given, apart from the lines.
        Dim o As New Obj_I_Cut_Main With {.T_ENT_DATE = "15/04/2024", .T_AC_CODE = 11001, .T_LOT_NO = "L9", .T_TO_PCS = 30, .T_TO_QTY = 75.5D}
        ' Only the first line names a size, so the second keeps "0".
        Assert.Equal(1, b.SaveDataObj(o, Grid(Cols, "col_item_cd=11010;colpcs=20;colqty=50;col_Size_cd=3", "col_item_cd=11011;colpcs=10;colqty=25.5"), 1))
        Dim got = b.GetDataObj("VW_I_CUT_MAIN", "ENT_NO = " & n)
        Assert.Equal(New Object() {"L9", 30, 75.5D, 11001}, {got.T_LOT_NO, got.T_TO_PCS, got.T_TO_QTY, got.T_AC_CODE})
        ' Quantities keep three decimals, and the size cell defaulted to "0" is stored as 0.
        Assert.Equal("1,11010,50.000,3;2,11011,25.500,0", Rows("I_CUT_DETAIL", "SR_NO, ITEM_CODE, IT_QTY, SIZE_CODE", "ENT_NO = @p1 ORDER BY SR_NO", n))
        got.T_LOT_NO = "L10"
        ' The one-line edit replaces both cut lines.
        Assert.Equal(1, b.SaveDataObj(got, Grid(Cols, "col_item_cd=11012;colqty=9"), 2))
        Assert.Equal("L10", b.GetDataObj("VW_I_CUT_MAIN", "ENT_NO = " & n).T_LOT_NO)
        Assert.Equal("1,11012", Rows("I_CUT_DETAIL", "SR_NO, ITEM_CODE", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("VW_I_CUT_MAIN", "ENT_NO = " & n))
        Assert.Equal("", Rows("I_CUT_DETAIL", "SR_NO", "ENT_NO = @p1", n))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub DigitalInwardSavesLinesAndPiecesReadsBackEditsAndDeletes()
        Dim b As New BLogic_I_Digital_Inward(), n = NextNo("I_DIGITAL_INWARD")
        Const Cols = "ColSrNo ColItemCode ColDesignNo ColColourName ColPcs ColCut ColQty ColJobRate ColChadti ColKgs ColStatus"
        ' One row per piece: item line, piece number, received quantity and kgs, all held as text.
        Dim pieces As New DataTable()
        For Each c In {"Tbl_ItemSr_no", "Tbl_No_sr", "Tbl_RecQty", "Tbl_kgs"}
            pieces.Columns.Add(c)
        Next
        pieces.Rows.Add("1", "1", "40", "4") : pieces.Rows.Add("1", "2", "35", "3.5") : pieces.Rows.Add("2", "3", "50", "5")
        Dim o As New Obj_I_Digital_Inward With {.T_Tr_Code = 11001, .T_Lot_No = "L1", .T_ChlnNo = "C5", .T_InwardDate = "15/04/2024", .T_Ac_Code = 11002, .T_XX_EntNo = 7}
        ' The arguments after the grid are 1 for new, "New", the pieces and "MULTI".
        Assert.Equal(1, b.SaveDataObj(o, Grid(Cols, "ColSrNo=1;ColItemCode=11010;ColDesignNo=D1;ColQty=75;ColStatus=P",
                                                    "ColSrNo=2;ColItemCode=11011;ColDesignNo=D2;ColQty=50;ColStatus=P"), 1, "New", pieces, "MULTI"))
        Dim got = b.GetDataObj("VW_I_DIGITAL_INWARD", "ENT_NO = " & n)
        Assert.Equal(New Object() {"C5", 11002, "L1"}, {got.T_ChlnNo, got.T_Ac_Code, got.T_Lot_No})
        Assert.Equal("1,D1,75.000;2,D2,50.000", Rows("I_DIGITAL_INWARD", "SRNO, DESIGNNO, ITQTY", "ENT_NO = @p1 ORDER BY SRNO", n))
        ' Each piece keeps its own number and line; with "New", LASTYEAR stays empty and XX_ENTNO
        ' is 0, though the header carries 7.
        Assert.Equal("1,1,,0;2,1,,0;3,2,,0", Rows("I_INWARD_DT", "NO_SR, ITEMSR_NO, LASTYEAR, XX_ENTNO", "ENT_NO = @p1 ORDER BY NO_SR", n))
        got.T_ChlnNo = "C6"
        ' RemoveAt(2) comes before RemoveAt(1) so that the second index still names the right row;
        ' only piece 1 is left.
        pieces.Rows.RemoveAt(2) : pieces.Rows.RemoveAt(1)
        ' The edit passes 2 and "Last", with one line and one piece.
        Assert.Equal(1, b.SaveDataObj(got, Grid(Cols, "ColSrNo=1;ColItemCode=11010;ColDesignNo=D1;ColQty=40;ColStatus=P"), 2, "Last", pieces, "MULTI"))
        Assert.Equal("1,C6,40.000", Rows("I_DIGITAL_INWARD", "SRNO, CHLNNO, ITQTY", "ENT_NO = @p1", n))
        ' With "Last", LASTYEAR holds "LAST" and XX_ENTNO takes the header's 7.
        Assert.Equal("1,LAST,7", Rows("I_INWARD_DT", "NO_SR, LASTYEAR, XX_ENTNO", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("VW_I_DIGITAL_INWARD", "ENT_NO = " & n))
        ' The delete removes the pieces too.
        Assert.Equal("", Rows("I_INWARD_DT", "NO_SR", "ENT_NO = @p1", n))
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>
    ''' Embroidery inward grid columns, shared by its two tests.
    ''' </summary>
    Private Const EmbCols = "ColSrNo ColItemCode ColDesignNo ColColourName ColPcs ColCut ColQty ColJobRate Col_dgv_rem4 ColStatus"

    <Fact>
    Public Sub EmbroideryInwardSavesLinesReadsBackEditsAndDeletes()
        Dim b As New BLogic_I_Emb_Inward(), n = NextNo("I_EMB_INWARD")
        Dim o As New Obj_I_Emb_Inward With {.T_Tr_Code = 11001, .T_VouNo = 15, .T_CVouNo = "A", .T_ChlnNo = "C5", .T_InwardDate = "15/04/2024",
            .T_Ac_Code = 11002, .T_CREATED_BY = "ADMIN", .T_CREATED_TIME = "15/04/2024 10:00:00"}
        ' ColSrNo 1 and 3 are the lines' own serials, kept as SRNO; the fourth argument is 0 here
        ' and 1 on the edit.
        Assert.Equal(1, b.SaveDataObj(o, Grid(EmbCols, "ColSrNo=1;ColDesignNo=D1;ColQty=75;ColStatus=P", "ColSrNo=3;ColDesignNo=D2;ColQty=50;ColStatus=P"), 1, 0, "MULTI"))
        Dim got = b.GetDataObj("VW_I_EMB_INWARD", "ENT_NO = " & n)
        Assert.Equal(New Object() {15, "A", "C5", 11002}, {got.T_VouNo, got.T_CVouNo, got.T_ChlnNo, got.T_Ac_Code})
        ' NCVOUNO is stored as voucher, "_", line serial and letter: 15, 1 and "A" give "15_1A",
        ' and 15, 3 and "A" give "15_3A". LASTYEAR is empty after the first save.
        Assert.Equal("1,15_1A,D1,ADMIN,;3,15_3A,D2,ADMIN,", Rows("I_EMB_INWARD", "SRNO, NCVOUNO, DESIGNNO, CREATED_BY, LASTYEAR", "ENT_NO = @p1 ORDER BY SRNO", n))
        got.T_Remark1 = "EDITED" : got.T_MODIFY_BY = "CHECKER" : got.T_MODIFY_TIME = "16/04/2024 11:00:00"
        Assert.Equal(1, b.SaveDataObj(got, Grid(EmbCols, "ColSrNo=1;ColDesignNo=D1;ColQty=70;ColStatus=P"), 2, 1, "MULTI"))
        ' After the edit, CREATED_BY stays ADMIN while MODIFY_BY takes CHECKER, and LASTYEAR holds
        ' "LAST".
        Assert.Equal("1,EDITED,CHECKER,ADMIN,LAST", Rows("I_EMB_INWARD", "SRNO, REMARK1, MODIFY_BY, CREATED_BY, LASTYEAR", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("VW_I_EMB_INWARD", "ENT_NO = " & n))
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>
    ''' Each row is "line,piece,qty,kgs,remark" split on commas, so a remark cannot hold a comma.
    ''' </summary>
    Private Shared Function JobPieces(ParamArray rows As String()) As DataTable
        Dim t As New DataTable()
        For Each c In {"col_Dgvsrno", "col_dtlsrno", "col_dtlqty", "col_dtlKgs", "col_dtlRemark"}
            t.Columns.Add(c)
        Next
        For Each r In rows
            t.Rows.Add(r.Split(","c))
        Next
        Return t
    End Function

    <Fact>
    Public Sub JobIssueSavesLinesAndPiecesReadsBackEditsAndDeletes()
        Dim b As New BLogic_I_Job_Issue(), n = NextNo("I_JOB_ISSUE")
        Dim o As New Obj_I_Job_Issue With {.T_TR_CODE = 11001, .T_CHLN_NO = 7, .T_NCCHLN_NO = "JW", .T_CHLN_DATE = "15/04/2024", .T_AC_CODE = 11002, .T_HSN_CODE = "5407"}
        Assert.Equal(1, b.SaveDataObj(o, Grid(JobIssueCols, "col_srno=1;Col_cchlnNo=1;col_item_cd=11010;col_pcs=10;col_qty=50;col_rem1=FIRST",
                                                          "col_srno=2;Col_cchlnNo=2;col_item_cd=11011;col_pcs=6;col_qty=30;col_rem1=SECOND;col_kgs=6;col_r_pcs=6;col_r_qty=30;col_r_kgs=4"),
                                      1, 0, JobPieces("1,1,25,2,A", "1,2,25,3,B", "2,1,30,4,C"), "MULTI"))
        Dim got = b.GetDataObj("VW_I_JOB_ISSUE", "ENT_NO = " & n)
        ' The challan date comes back as text with a midnight time, and T_REMARK_1 reads as the
        ' first line's remark.
        Assert.Equal(New Object() {7, "15/04/2024 00:00:00", 11002, "5407", "FIRST"}, {got.T_CHLN_NO, got.T_CHLN_DATE, got.T_AC_CODE, got.T_HSN_CODE, got.T_REMARK_1})
        ' With the header's "JW" and Col_cchlnNo 1 and 2, the lines are stored as JW1 and JW2 in
        ' both NCCHLN_NO and LOT_NO.
        Assert.Equal("1,1,JW1,JW1,11010;2,2,JW2,JW2,11011", Rows("I_JOB_ISSUE", "NO_SR, CCHLN_NO, NCCHLN_NO, LOT_NO, ITEM_CODE", "ENT_NO = @p1 ORDER BY NO_SR", n))
        ' Each piece keeps its line, number and remark.
        Assert.Equal("1,1,A;1,2,B;2,1,C", Rows("I_JOB_DT", "SR_NO, NO_SR, REMARK_1", "ENT_NO = @p1 ORDER BY SR_NO, NO_SR", n))
        Assert.Equal("4.000,2.000,P", Rows("I_JOB_ISSUE", "REC_KGS, BAL_KGS, PENDING", "ENT_NO = @p1 AND NO_SR = 2", n))
        got.T_REMARK_2 = "EDITED"
        ' The edit, with one line and one piece, replaces both the lines and the pieces.
        Assert.Equal(1, b.SaveDataObj(got, Grid(JobIssueCols, "col_srno=1;Col_cchlnNo=1;col_item_cd=11010;col_pcs=10;col_qty=50"), 2, 0, JobPieces("1,1,50,5,D"), "MULTI"))
        Assert.Equal("1,EDITED", Rows("I_JOB_ISSUE", "NO_SR, REMARK_2", "ENT_NO = @p1", n))
        Assert.Equal("1,1,D", Rows("I_JOB_DT", "SR_NO, NO_SR, REMARK_1", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("VW_I_JOB_ISSUE", "ENT_NO = " & n))
        ' The pieces go with the delete.
        Assert.Equal("", Rows("I_JOB_DT", "SR_NO", "ENT_NO = @p1", n))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub JobReceiptSavesLinesReadsBackEditsAndDeletes()
        Dim b As New BLogic_I_Job_Rec(), n = NextNo("I_JOB_REC")
        Dim o As New Obj_I_Job_Rec With {.T_TR_CODE = 11001, .T_NCBILL_NO = "R1", .T_BILL_DATE = "15/04/2024", .T_AC_CODE = 11002, .T_TO_PCS = 16,
            .T_SUB_TOT = 1000, .T_TDS_PER = 1, .T_TDS_AMT = 10, .T_NET_TOT = 990, .T_SGC = "G"}
        ' The second line names only its item, so its other cells hold "0".
        Assert.Equal(1, b.SaveDataObj(o, Grid("col_item_cd col_pcs col_qty col_rate col_amt", "col_item_cd=11010;col_pcs=8;col_qty=40;col_rate=5;col_amt=200", "col_item_cd=11011"), 1))
        Dim got = b.GetDataObj("I_JOB_REC", "ENT_NO = " & n)
        Assert.Equal(New Object() {"R1", 16, 990D, 10D, "G"}, {got.T_NCBILL_NO, got.T_TO_PCS, got.T_NET_TOT, got.T_TDS_AMT, got.T_SGC})
        ' Pieces and money keep two decimals and quantity three; the second line is stored with
        ' zeros.
        Assert.Equal("1,11010,8.00,40.000,5.00,200.00;2,11011,0.00,0.000,0.00,0.00", Rows("I_JOB_IT", "SR_NO, ITEM_CODE, IT_PCS, REC_QTY, IT_RATE, IT_AMOUNT", "ENT_NO = @p1 ORDER BY SR_NO", n))
        got.T_NET_TOT = 980
        ' Three lines now, numbered 1 to 3 in grid order, replace the two.
        Assert.Equal(1, b.SaveDataObj(got, Grid("col_item_cd col_pcs col_qty col_rate col_amt", "col_item_cd=11010", "col_item_cd=11011", "col_item_cd=11012"), 2))
        Assert.Equal(980D, b.GetDataObj("I_JOB_REC", "ENT_NO = " & n).T_NET_TOT)
        Assert.Equal("1;2;3", Rows("I_JOB_IT", "SR_NO", "ENT_NO = @p1 ORDER BY SR_NO", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("I_JOB_REC", "ENT_NO = " & n))
        Assert.Equal("", Rows("I_JOB_IT", "SR_NO", "ENT_NO = @p1", n))
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>
    ''' A challan header shared by the challan tests; T_TO_QTY 120 and T_TO_QTY1 118.5 are read back
    ''' as given.
    ''' </summary>
    Private Shared Function Challan() As Obj_I_Sl_Challan
        Return New Obj_I_Sl_Challan With {.T_TR_CODE = 11001, .T_NCCHLN_NO = "SC1", .T_CHLN_DATE = "15/04/2024", .T_BILL_DATE = "15/04/2024",
            .T_ORD_DATE = "10/04/2024", .T_LR_DATE = "16/04/2024", .T_DUE_DATE = "15/05/2024", .T_AC_CODE = 11002, .T_TO_PCS = 3, .T_TO_QTY = 120,
            .T_TO_QTY1 = 118.5D, .T_SGC = "G", .T_STATUS = "P"}
    End Function

    <Fact>
    Public Sub SalesChallanSavesLinesReadsBackEditsAndDeletes()
        Dim b As New BLogic_I_Sl_Challan(), n = NextNo("I_SL_CHALLAN"), o = Challan()
        ' The third argument is Nothing, and the fourth is 1 for new and 2 for an edit.
        Assert.Equal(1, b.SaveData_ROLL(o, Grid(ChallanCols, "col_item_cd=11010;col_pcs=2;col_qty=80;col_rem1=RED;Col_stk_cp=P",
                                                                   "col_item_cd=11011;col_pcs=1;col_qty=40;col_rem1=BLUE;Col_stk_cp=P"), Nothing, 1))
        Dim got = b.GetDataObj("VW_I_SL_CHALLAN", "ENT_NO = " & n)
        Assert.Equal(New Object() {n, "SC1", 118.5D, 11002}, {got.T_ENT_NO, got.T_NCCHLN_NO, got.T_TO_QTY1, got.T_AC_CODE})
        ' Each line is stored with TR_TYPE "SL", its col_rem1 as IT_DISC1, the header's NCCHLN_NO
        ' and its Col_stk_cp.
        Assert.Equal("1,SL,11010,RED,SC1,P;2,SL,11011,BLUE,SC1,P", Rows("I_SL_CH_IT", "SR_NO, TR_TYPE, ITEM_CODE, IT_DISC1, NCCHLN_NO, STOCK_CP", "ENT_NO = @p1 ORDER BY SR_NO", n))
        o.T_REMARK_1 = "EDITED"
        ' The edit saves the same object again, now with a remark and one line.
        Assert.Equal(1, b.SaveData_ROLL(o, Grid(ChallanCols, "col_item_cd=11012;col_qty=80;Col_stk_cp=P"), Nothing, 2))
        Assert.Equal("EDITED", b.GetDataObj("VW_I_SL_CHALLAN", "ENT_NO = " & n).T_REMARK_1)
        ' One line is left where there were two.
        Assert.Equal("1,11012", Rows("I_SL_CH_IT", "SR_NO, ITEM_CODE", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("VW_I_SL_CHALLAN", "ENT_NO = " & n))
        Assert.Equal("", Rows("I_SL_CH_IT", "SR_NO", "ENT_NO = @p1", n))
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>The roll quantities the challan screen stages for the save, in a table of its own.</summary>
    Private Shared Sub StageRolls(ParamArray rolls As String())
        ' The staging table is dropped and made again on every call, so it holds only the rolls
        ' given.
        Db.Execute("DROP TABLE IF EXISTS T11_SL_DETAIL")
        Db.Execute("CREATE TABLE T11_SL_DETAIL (CO_PATH varchar(100), SR_NO int, NO_SR int, REMARK_1 varchar(250), ITEM_CODE int, IT_CUT numeric(18,2), " &
                   "IT_DT_NETQTY numeric(18,3), IT_DT_PCS numeric(18,2), QTY numeric(18,3), CTN_NO varchar(50), DESIGN_NO varchar(50), QUALITY varchar(50), " &
                   "YARD numeric(18,2), NET_WGT numeric(18,3), GRS_WGT numeric(18,3))")
        For Each r In rolls
            Dim v = r.Split(","c)
            ' Each roll is "line,piece,item,qty,design", and the other columns stay null.
            Db.Execute("INSERT INTO T11_SL_DETAIL (CO_PATH, SR_NO, NO_SR, ITEM_CODE, QTY, DESIGN_NO) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", Co, v(0), v(1), v(2), v(3), v(4))
        Next
    End Sub

    <Fact>
    Public Sub SalesChallanWithRollsSavesReadsBackEditsAndDeletes()
        Dim b As New BLogic_I_Sl_Challan_Text(), n = NextNo("I_SL_CHALLAN")
        StageRolls("1,1,11010,40,D1", "1,2,11010,40,D1", "2,1,11011,40,D2")
        ' The last argument names the staging table the rolls are read from.
        Assert.Equal(1, b.SaveData_ROLL(Challan(), Grid(ChallanCols, "col_item_cd=11010;col_pcs=2;col_qty=80;Col_stk_cp=P",
                                                                   "col_item_cd=11011;col_pcs=1;col_qty=40;Col_stk_cp=P"), Nothing, 1, "T11_SL_DETAIL"))
        Dim got = b.GetDataObj("VW_I_SL_CHALLAN", "ENT_NO = " & n)
        Assert.Equal(New Object() {n, "SC1", 120D}, {got.T_ENT_NO, got.T_NCCHLN_NO, got.T_TO_QTY})
        Assert.Equal("1,11010,80.000;2,11011,40.000", Rows("I_SL_CH_IT", "SR_NO, ITEM_CODE, IT_QTY", "ENT_NO = @p1 ORDER BY SR_NO", n))
        ' Every staged roll is stored against the new entry with its line, piece, quantity and
        ' design.
        Assert.Equal("1,1,40.000,D1;1,2,40.000,D1;2,1,40.000,D2", Rows("I_SLCH_DT", "SR_NO, NO_SR, QTY, DESIGN_NO", "ENT_NO = @p1 ORDER BY SR_NO, NO_SR", n))
        got.T_TO_QTY = 40
        ' The table is restaged with one roll before the edit, and the stored rolls are replaced
        ' by it.
        StageRolls("1,1,11011,40,D2")
        Assert.Equal(1, b.SaveData_ROLL(got, Grid(ChallanCols, "col_item_cd=11011;col_pcs=1;col_qty=40;Col_stk_cp=P"), Nothing, 2, "T11_SL_DETAIL"))
        Assert.Equal(40D, b.GetDataObj("VW_I_SL_CHALLAN", "ENT_NO = " & n).T_TO_QTY)
        Assert.Equal("1,11011", Rows("I_SL_CH_IT", "SR_NO, ITEM_CODE", "ENT_NO = @p1", n))
        Assert.Equal("1,1,D2", Rows("I_SLCH_DT", "SR_NO, NO_SR, DESIGN_NO", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Null(b.GetDataObj("VW_I_SL_CHALLAN", "ENT_NO = " & n))
        ' The two Rows results are joined, so "" means both tables are empty.
        Assert.Equal("", Rows("I_SL_CH_IT", "SR_NO", "ENT_NO = @p1", n) & Rows("I_SLCH_DT", "SR_NO", "ENT_NO = @p1", n))
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>Purchase 11001 (or the one given) with three pieces of item line 1, none taken yet.</summary>
    Private Shared Sub Purchase(Optional entNo As Integer = 11001)
        Db.Execute("DELETE FROM T_PU_DT WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, entNo)
        Db.Execute("DELETE FROM T_PURCHASE WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, entNo)
        Db.Execute("INSERT INTO T_PURCHASE (CO_PATH, ENT_NO, STATUS) VALUES (@p0, @p1, 'C')", Co, entNo)
        For Each piece In {1, 2, 3}
            ' @p2 is the piece number 1, 2 or 3.
            Db.Execute("INSERT INTO T_PU_DT (CO_PATH, ENT_NO, SR_NO, NO_SR, CP, QTY) VALUES (@p0, @p1, 1, @p2, '0', 40)", Co, entNo, piece)
        Next
    End Sub

    Private Shared Function MillIssue() As Obj_I_Tran_Inv_Proc_Issue
        Return New Obj_I_Tran_Inv_Proc_Issue With {.T_CHLN_NO = 5, .T_CHLN_DATE = "15/04/2024", .T_AC_CODE = 11002, .T_ITEM_CODE = 11010,
            .T_ISS_PCS = 2, .T_ISS_QTY = 75, .T_ISS_KGS = 7.5D, .T_PU_ENTNO = 11001, .T_PENDING = "P"}
    End Function

    <Fact>
    Public Sub MillIssueTakesPurchasePiecesAndDeleteSetsThePurchaseBackToPending()
        Dim b As New BLogic_I_Tran_Inv_Proc_Issue(), n = NextNo("I_MILL_CH")
        Purchase()
        ' Two ticked pieces; the second has 35 received against its 35 issued.
        Dim pieces = Grid(MillCols, "col_srno=1;col_qty=40;col_nosr=1;col_Nosr=1;col_puentno=11001;col_pu_item_srno=1;col_cp=True",
                                    "col_srno=2;col_qty=35;col_nosr=2;col_Nosr=2;col_puentno=11001;col_pu_item_srno=1;col_cp=True;col_recqty=35")
        ' The issue-line grid has no filled lines; the last argument is the purchase number.
        Assert.Equal(1, b.SaveDataObj(MillIssue(), Grid(MultiIssCols), pieces, 1, 11001))
        Dim got = b.GetDataObj("VW_I_MILL_CH", "ENT_NO = " & n)
        Assert.Equal(New Object() {5, 75D, 11001, "P"}, {got.T_CHLN_NO, got.T_ISS_QTY, got.T_PU_ENTNO, got.T_PENDING})
        ' Piece 2, fully received, is stored with CP "C", and piece 1 with "P".
        Assert.Equal("1,1,40.000,P;2,2,35.000,C", Rows("I_MILL_DT", "SR_NO, PU_NO_SR, IT_QTY, CP", "ENT_NO = @p1 ORDER BY SR_NO", n))
        ' Purchase pieces 1 and 2 now have CP 1, and piece 3 keeps 0.
        Assert.Equal("1,1;2,1;3,0", Rows("T_PU_DT", "NO_SR, CP", "ENT_NO = 11001 ORDER BY NO_SR"))
        got.T_REMARK_1 = "EDITED"
        ' The edit keeps piece 1 only, so one mill line remains.
        Assert.Equal(1, b.SaveDataObj(got, Grid(MultiIssCols), Grid(MillCols, "col_srno=1;col_qty=40;col_nosr=1;col_Nosr=1;col_puentno=11001;col_pu_item_srno=1;col_cp=True"), 2, 11001))
        Assert.Equal("EDITED", b.GetDataObj("VW_I_MILL_CH", "ENT_NO = " & n).T_REMARK_1)
        Assert.Equal("1,1", Rows("I_MILL_DT", "SR_NO, PU_NO_SR", "ENT_NO = @p1", n))
        ' The delete gets the grid of both pieces; afterwards all three purchase pieces have CP 0
        ' and the purchase's STATUS is "P".
        Assert.Equal(1, b.DataDelete_ROLL(n, pieces, 11001))
        Assert.Null(b.GetDataObj("VW_I_MILL_CH", "ENT_NO = " & n))
        Assert.Equal("", Rows("I_MILL_DT", "SR_NO", "ENT_NO = @p1", n))
        Assert.Equal("1,0;2,0;3,0", Rows("T_PU_DT", "NO_SR, CP", "ENT_NO = 11001 ORDER BY NO_SR"))
        Assert.Equal("P", Db.Scalar("SELECT STATUS FROM T_PURCHASE WHERE CO_PATH = @p0 AND ENT_NO = 11001", Co))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub MultiMillIssueTakesTickedPiecesReleasesTheOthersAndDeleteReleasesAll()
        Dim b As New BLogic_I_Tran_Inv_Proc_Issue_Multi(), n = NextNo("I_MILL_CH")
        Purchase(11002)
        ' Piece 2 already has CP 1 before the save.
        Db.Execute("UPDATE T_PU_DT SET CP = '1' WHERE CO_PATH = @p0 AND ENT_NO = 11002 AND NO_SR = 2", Co)
        ' Piece 1 is ticked and piece 2 is not.
        Dim pieces = Grid(MultiCols, "col_dtl_qty=40;col_dtl_pu_nosr=1;col_dtl_pu_entno=11002;col_dtl_pu_item_srno=1;col_dtl_cp=True",
                                     "col_dtl_qty=35;col_dtl_pu_nosr=2;col_dtl_pu_entno=11002;col_dtl_pu_item_srno=1;col_dtl_cp=False")
        Assert.Equal(1, b.SaveDataObj(MillIssue(), Grid(MultiIssCols, "col_iss_pcs=1;col_iss_qty=40", "col_iss_pcs=1;col_iss_qty=35"), pieces, 1, 11002))
        Dim got = b.GetDataObj("VW_I_MILL_CH", "ENT_NO = " & n)
        Assert.Equal(New Object() {5, 75D, 11010}, {got.T_CHLN_NO, got.T_ISS_QTY, got.T_ITEM_CODE})
        ' Both pieces are stored as mill lines with CP "P", ticked or not.
        Assert.Equal("1,1,40.000,P;2,2,35.000,P", Rows("I_MILL_DT", "SR_NO, PU_NO_SR, IT_QTY, CP", "ENT_NO = @p1 ORDER BY SR_NO", n))
        ' The two issue lines go to I_MILL_CH_DTL with their quantities.
        Assert.Equal("1,40.000;2,35.000", Rows("I_MILL_CH_DTL", "NO_SR, ISS_DTL_QTY", "ENT_NO = @p1 ORDER BY NO_SR", n))
        ' Piece 1 has CP 1, piece 2 is back to 0 after its unticked line, and piece 3 is
        ' untouched.
        Assert.Equal("1,1;2,0;3,0", Rows("T_PU_DT", "NO_SR, CP", "ENT_NO = 11002 ORDER BY NO_SR"))
        got.T_REMARK_1 = "EDITED"
        Assert.Equal(1, b.SaveDataObj(got, Grid(MultiIssCols, "col_iss_pcs=1;col_iss_qty=40"), Grid(MultiCols, "col_dtl_qty=40;col_dtl_pu_nosr=1;col_dtl_pu_entno=11002;col_dtl_pu_item_srno=1;col_dtl_cp=True"), 2, 11002))
        ' One line is left in each table after the edit.
        Assert.Equal("1;1", Rows("I_MILL_DT", "SR_NO", "ENT_NO = @p1", n) & ";" & Rows("I_MILL_CH_DTL", "NO_SR", "ENT_NO = @p1", n))
        Assert.Equal(1, b.DataDelete_ROLL(n, pieces, 11002))
        Assert.Null(b.GetDataObj("VW_I_MILL_CH", "ENT_NO = " & n))
        Assert.Equal("", Rows("I_MILL_DT", "SR_NO", "ENT_NO = @p1", n) & Rows("I_MILL_CH_DTL", "NO_SR", "ENT_NO = @p1", n))
        ' All three pieces have CP 0 after the delete, and the purchase keeps STATUS "C".
        Assert.Equal("1,0;2,0;3,0", Rows("T_PU_DT", "NO_SR, CP", "ENT_NO = 11002 ORDER BY NO_SR"))
        Assert.Equal("C", Db.Scalar("SELECT STATUS FROM T_PURCHASE WHERE CO_PATH = @p0 AND ENT_NO = 11002", Co))
        Assert.Empty(Boxes.Texts)
    End Sub

    ' ---- totals: balances, pending and closed lines ----

    <Fact>
    Public Sub JobIssueLinesCarryTheBalanceAndCloseOnlyWhenPiecesQuantityAndKgsAreAllReceived()
        Dim b As New BLogic_I_Job_Issue(), n = NextNo("I_JOB_ISSUE")
        Dim o As New Obj_I_Job_Issue With {.T_CCHLN_NO = "9", .T_NCCHLN_NO = "JW9", .T_CHLN_DATE = "15/04/2024", .T_AC_CODE = 11002}
        Assert.Equal(1, b.SaveDataObj(o, Grid(JobIssueCols, "col_srno=1;col_pcs=10;col_qty=50;col_kgs=5;col_r_pcs=4;col_r_qty=20",
                                                          "col_srno=2;col_pcs=10;col_qty=50;col_r_pcs=10;col_r_qty=50",
                                                          "col_srno=3;col_pcs=10;col_qty=50;col_kgs=5;col_r_pcs=10;col_r_qty=50"), 1, 1, Nothing, "MULTI"))
        Assert.Equal("1,6,30.000,5.000,P,9,JW9,LAST;2,0,0.000,0.000,C,9,JW9,LAST;3,0,0.000,5.000,P,9,JW9,LAST",
                     Rows("I_JOB_ISSUE", "NO_SR, BAL_PCS, BAL_QTY, BAL_KGS, PENDING, CCHLN_NO, LOT_NO, LAST_YEAR", "ENT_NO = @p1 ORDER BY NO_SR", n))
        Assert.Equal(1, b.DataDelete_ROLL(n))
        Assert.Empty(Boxes.Texts)
    End Sub

    <Fact>
    Public Sub MillIssueWithoutPieceLinesStoresOneLineOfTheHeaderTotals()
        ' Both mill savers are run; n goes to the first and n + 1 to the second.
        Dim one As New BLogic_I_Tran_Inv_Proc_Issue(), multi As New BLogic_I_Tran_Inv_Proc_Issue_Multi(), n = NextNo("I_MILL_CH")
        ' Both piece grids have no filled lines, and the purchase number is 0.
        Assert.Equal(1, one.SaveDataObj(MillIssue(), Grid(MultiIssCols), Grid(MillCols), 1, 0))
        Assert.Equal(1, multi.SaveDataObj(MillIssue(), Grid(MultiIssCols), Grid(MultiCols), 1, 0))
        ' Each stores one line from the header: 2 pieces, 75 and 7.5 kgs, with the 75 repeated in
        ' IT_QTY_TP.
        Assert.Equal("1,2,75.000,7.500,75.000,P;1,2,75.000,7.500,75.000,P",
                     Rows("I_MILL_DT", "SR_NO, IT_PCS, IT_QTY, IT_KGS, IT_QTY_TP, CP", "ENT_NO IN (@p1, @p2) ORDER BY ENT_NO", n, n + 1))
        Assert.Equal(1, one.DataDelete_ROLL(n, Grid(MillCols), 0))
        Assert.Equal(1, multi.DataDelete_ROLL(n + 1, Grid(MultiCols), 0))
        Assert.Equal("", Rows("I_MILL_DT", "SR_NO", "ENT_NO IN (@p1, @p2)", n, n + 1))
        Assert.Empty(Boxes.Texts)
    End Sub

    ' ---- links on other tables ----

    <Fact>
    Public Sub EditingAMillIssueMovesItsMillReceiptToTheNewItem()
        Dim one As New BLogic_I_Tran_Inv_Proc_Issue(), multi As New BLogic_I_Tran_Inv_Proc_Issue_Multi(), n = NextNo("I_MILL_CH")
        ' Three receipts: one for each new issue, and 11999, which no issue here owns.
        Db.Execute("DELETE FROM I_MILL_IT WHERE CO_PATH = @p0 AND SND_ENTNO IN (@p1, @p2, 11999)", Co, n, n + 1)
        For Each receipt In {n, n + 1, 11999}
            Db.Execute("INSERT INTO I_MILL_IT (CO_PATH, SND_ENTNO, ITEM_CODE) VALUES (@p0, @p1, 11010)", Co, receipt)
        Next
        Assert.Equal(1, one.SaveDataObj(MillIssue(), Grid(MultiIssCols), Grid(MillCols), 1, 0))
        Assert.Equal(1, multi.SaveDataObj(MillIssue(), Grid(MultiIssCols), Grid(MultiCols), 1, 0))
        Dim a = one.GetDataObj("VW_I_MILL_CH", "ENT_NO = " & n), c = multi.GetDataObj("VW_I_MILL_CH", "ENT_NO = " & (n + 1))
        ' Each issue is read back and given a new item.
        a.T_ITEM_CODE = 11020 : c.T_ITEM_CODE = 11030
        Assert.Equal(1, one.SaveDataObj(a, Grid(MultiIssCols), Grid(MillCols), 2, 0))
        Assert.Equal(1, multi.SaveDataObj(c, Grid(MultiIssCols), Grid(MultiCols), 2, 0))
        ' Each receipt follows its issue to the new item, and 11999 keeps 11010.
        Assert.Equal(n & ",11020;" & (n + 1) & ",11030;11999,11010", Rows("I_MILL_IT", "SND_ENTNO, ITEM_CODE", "SND_ENTNO IN (@p1, @p2, 11999) ORDER BY SND_ENTNO", n, n + 1))
        one.DataDelete_ROLL(n, Grid(MillCols), 0) : multi.DataDelete_ROLL(n + 1, Grid(MultiCols), 0)
        Assert.Empty(Boxes.Texts)
    End Sub

    ' ---- a save that fails is rolled back as a whole ----

    <Fact>
    Public Sub ALineThatCannotBeStoredLeavesNoHeaderBehind()
        Dim n = NextNo("L_PRODUCTION")
        ' A detail line already sits under the number the save will take.
        Db.Execute("INSERT INTO L_PRODUCTION_DETAIL (CO_PATH, ENT_NO, SR_NO, WORKER_CODE) VALUES (@p0, @p1, 1, 11009)", Co, n)
        Dim o As New Obj_L_Production With {.T_MACHINE_NO = "M3", .T_FOLD_DATE = "15/04/2024"}
        ' The save returns 0.
        Assert.Equal(0, New BLogic_L_Production().SaveDataObj(o, Grid("col_WORKER_CODE COL_IT_QTY COL_IT_RATE COL_IT_AMT", "col_WORKER_CODE=11001"), 1))
        Assert.Equal("", Rows("L_PRODUCTION", "ENT_NO", "ENT_NO = @p1", n))
        ' No header is left, and the planted line is unchanged; it is then removed.
        Assert.Equal("1,11009", Rows("L_PRODUCTION_DETAIL", "SR_NO, WORKER_CODE", "ENT_NO = @p1", n))
        Db.Execute("DELETE FROM L_PRODUCTION_DETAIL WHERE CO_PATH = @p0 AND ENT_NO = @p1", Co, n)
        Dim c = NextNo("I_SL_CHALLAN")
        StageRolls("1,1,11010,40,D1", "1,1,11010,40,D1")
        Assert.Equal(0, New BLogic_I_Sl_Challan_Text().SaveData_ROLL(Challan(), Grid(ChallanCols, "col_item_cd=11010;Col_stk_cp=P"), Nothing, 1, "T11_SL_DETAIL"))
        Assert.Equal("", Rows("I_SL_CHALLAN", "ENT_NO", "ENT_NO = @p1", c) & Rows("I_SL_CH_IT", "ENT_NO", "ENT_NO = @p1", c))
        ' Each failed save showed one message.
        Assert.Equal(2, Boxes.Texts.Count)
    End Sub

    <Fact>
    Public Sub AnEditThatCannotBeStoredKeepsTheEntryAsItWas()
        Dim emb As New BLogic_I_Emb_Inward(), e = NextNo("I_EMB_INWARD")
        Dim o As New Obj_I_Emb_Inward With {.T_VouNo = 16, .T_InwardDate = "15/04/2024", .T_CREATED_TIME = "15/04/2024 10:00:00", .T_MODIFY_TIME = "16/04/2024 10:00:00"}
        Assert.Equal(1, emb.SaveDataObj(o, Grid(EmbCols, "ColSrNo=1;ColDesignNo=D1", "ColSrNo=2;ColDesignNo=D2"), 1, 0, "MULTI"))
        ' o takes the stored number, so the next save edits entry e.
        o.T_Ent_No = e
        ' Two lines with serial 1: the edit returns 0, and the stored lines stay D1 and D2.
        Assert.Equal(0, emb.SaveDataObj(o, Grid(EmbCols, "ColSrNo=1;ColDesignNo=D3", "ColSrNo=1;ColDesignNo=D4"), 2, 0, "MULTI"))
        Assert.Equal("1,D1;2,D2", Rows("I_EMB_INWARD", "SRNO, DESIGNNO", "ENT_NO = @p1 ORDER BY SRNO", e))
        emb.DataDelete_ROLL(e)
        Dim job As New BLogic_I_Job_Issue(), j = NextNo("I_JOB_ISSUE")
        Dim issue As New Obj_I_Job_Issue With {.T_CHLN_DATE = "15/04/2024"}
        Assert.Equal(1, job.SaveDataObj(issue, Grid(JobIssueCols, "col_srno=1;col_rem1=OLD"), 1, 0, JobPieces("1,1,25,2,A"), "MULTI"))
        ' The job issue is given its stored number in the same way.
        issue.T_ENT_NO = j
        Assert.Equal(0, job.SaveDataObj(issue, Grid(JobIssueCols, "col_srno=1;col_rem1=NEW"), 2, 0, JobPieces("1,1,25,2,B", "1,1,25,2,C"), "MULTI"))
        Assert.Equal("1,OLD", Rows("I_JOB_ISSUE", "NO_SR, REMARK_1", "ENT_NO = @p1", j))
        Assert.Equal("1,1,A", Rows("I_JOB_DT", "SR_NO, NO_SR, REMARK_1", "ENT_NO = @p1", j))
        job.DataDelete_ROLL(j)
        ' One message for each failed edit.
        Assert.Equal(2, Boxes.Texts.Count)
    End Sub

    ' ---- a harmless mistake the code checks ----

    <Fact>
    Public Sub EditingAChallanThatIsNotStoredReturnsMinusOneAndWritesNothing()
        Dim o = Challan()
        ' 11999 is not stored, so the edit returns -1, writes nothing and shows no message.
        o.T_ENT_NO = 11999
        Assert.Equal(-1, New BLogic_I_Sl_Challan().SaveData_ROLL(o, Grid(ChallanCols, "col_item_cd=11010;Col_stk_cp=P"), Nothing, 2))
        Assert.Equal("", Rows("I_SL_CHALLAN", "ENT_NO", "ENT_NO = 11999") & Rows("I_SL_CH_IT", "ENT_NO", "ENT_NO = 11999"))
        Assert.Empty(Boxes.Texts)
    End Sub
End Class
