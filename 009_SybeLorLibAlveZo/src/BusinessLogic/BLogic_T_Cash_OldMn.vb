Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils
Imports EltaNex.EltaNex
Imports Js_DataGridView

Namespace BusinessLogic

''' <summary>
''' Holds the logic for one kind of cash or bank entry. It reads a header row into an Obj_T_Cash_Mn,
''' stages header, bill-detail and ledger rows in DataTables, and writes, deletes or reverses them
''' inside a single SQL transaction. The instance fields carry state from SaveData_ROLL into
''' Save_AddLess_Entery_To_Trandata and SaveFinal_ROLL, so those must run on the same instance and
''' SaveData_ROLL must set the fields first.
''' </summary>
Public Class BLogic_T_Cash_OldMn
   Dim Obj_DataAccess As New DataAccess
   ''' <summary>
   ''' "R" selects the receipt side of every debit/credit choice, and any other text is handled as a
   ''' payment. It is set at the start of SaveData_ROLL, DataDelete_ROLL and Cheq_Return_Data, and
   ''' read by Save_AddLess_Entery_To_Trandata.
   ''' </summary>
   Dim T_Receipt_Payment As String = ""
   ''' <summary>
   ''' Previous ACC_BILL value supplied by the caller; SaveData_ROLL compares it with the new value
   ''' to detect a change from "B" to "A".
   ''' </summary>
   Dim T_Old_Acc_Bill As String = ""
   Dim T_New_Acc_Bill As String = ""
   ''' <summary>
   ''' "Y" only while an edited entry changes ACC_BILL from "B" to "A". In that case SaveFinal_ROLL
   ''' writes no add/less ledger rows and no detail rows, and stamps pend 'P' on the linked bills
   ''' instead of the grid's status.
   ''' </summary>
   Dim T_Bill_To_OnAccount As String = "N"
   ''' <summary>
   ''' Final entry number of the entry being saved; Save_AddLess_Entery_To_Trandata reads it here
   ''' because the number is not passed to it as an argument.
   ''' </summary>
   Dim T_EntNo As Integer = 0
   ''' <summary>
   ''' Copy of P_Cash_Adjust; only the value 0 lets SaveFinal_ROLL write the ledger rows.
   ''' </summary>
   Dim T_Cash_Adjust As Integer = 0
   ''' <summary>
   ''' Starts as "N" and is read only by SaveFinal_ROLL, where the open_close update on linked bills
   ''' runs just when this is "Y" during an insert.
   ''' </summary>
   Dim TNewForm As String = "N"
   ''' <summary>
   ''' Party account of the header, copied into AC_CODE of every detail row.
   ''' </summary>
   Dim TT_Ac_Code As Integer
   'table name
   Private Shared ReadOnly TABLE_NAME As String = "T_CASH_MN"
   ''' <summary>
   ''' Detail table holding one row per bill taken from the grid.
   ''' </summary>
   Private Shared ReadOnly TABLE_NAME_DTL As String = "T_CASH_RPD"
   ''' <summary>
   ''' Tag written to sp_type of every ledger row this class creates; it is also used to limit this
   ''' class's deletes and updates to those rows.
   ''' </summary>
   Private Shared ReadOnly TABLE_SPTYPE As String = "1CB"
   ''' <summary>
   ''' Value written to tr_type of every ledger row created here.
   ''' </summary>
   Private Shared ReadOnly TABLE_TRTYPE As String = "CB"
   ''' <summary>
   ''' Table of older bills; grid rows not marked "N" in col_nw_old point into it.
   ''' </summary>
   Private Shared ReadOnly TABLE_OSBILL As String = "T_OS_BILL"

   ''' <summary>
   ''' Runs P_Query against P_Table through DataAccess and maps only the first returned row,
   ''' ignoring any further rows. The result must contain the book, ac_name and pbank columns as
   ''' well as the T_CASH_MN ones, or the column indexer throws. Numeric columns go through Val, so
   ''' blank or non-numeric text becomes 0. The chq_return text must convert with CBool, for example
   ''' "True", "False" or a number, or an InvalidCastException is raised.
   ''' </summary>
   Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Cash_Mn

      'Query Data
      Dim objTable As DataTable
      objTable = New DataTable

      objTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
      Dim objAddress As New Obj_T_Cash_Mn
      ' With no rows the method returns Nothing rather than an empty object, so callers must test
      ' for Nothing before use.
      If objTable.Rows.Count > 0 Then
         objAddress.T_CO_PATH = objTable.Rows(0)("co_path").ToString
         objAddress.T_ENT_NO = Val(objTable.Rows(0)("ent_no").ToString)
         objAddress.T_SRAL_NO = Val(objTable.Rows(0)("sral_no").ToString)
         objAddress.T_CSRAL_NO = objTable.Rows(0)("csral_no").ToString
         objAddress.T_NCSRAL_NO = objTable.Rows(0)("ncsral_no").ToString
         objAddress.T_REC_PAY = objTable.Rows(0)("rec_pay").ToString
         objAddress.T_TR_CODE = Val(objTable.Rows(0)("tr_code").ToString)
         objAddress.T_AC_CODE = Val(objTable.Rows(0)("ac_code").ToString)
         objAddress.T_REC_DATE = objTable.Rows(0)("rec_date").ToString
         objAddress.T_REC_AMT = Val(objTable.Rows(0)("rec_amt").ToString)
         objAddress.T_ACC_BILL = objTable.Rows(0)("acc_bill").ToString
         objAddress.T_REMARK_1 = objTable.Rows(0)("remark_1").ToString
         objAddress.T_REMARK_2 = objTable.Rows(0)("remark_2").ToString
         objAddress.T_CHQ_NO = objTable.Rows(0)("chq_no").ToString
         objAddress.T_CHQ_DATE = objTable.Rows(0)("chq_date").ToString
         objAddress.T_CHQ_CODE = Val(objTable.Rows(0)("chq_code").ToString)
         objAddress.T_CHQ_STK = objTable.Rows(0)("chq_stk").ToString
         objAddress.T_SLIP_NO = objTable.Rows(0)("slip_no").ToString
         objAddress.T_CHQ_RETURN = CBool(objTable.Rows(0)("chq_return").ToString)
         objAddress.T_RT_DATE = objTable.Rows(0)("rt_date").ToString
         objAddress.T_PEND = objTable.Rows(0)("pend").ToString
         objAddress.T_INT_BRANCH_NO = objTable.Rows(0)("int_branch_no").ToString()
         objAddress.T_OPEN_CLOSE = objTable.Rows(0)("open_close").ToString()
         objAddress.T_CHQ_PAYNAME = objTable.Rows(0)("CHQ_PAYNAME").ToString()

         objAddress.T_BOOK_NAME = objTable.Rows(0)("book").ToString()
         objAddress.T_AC_NAME = objTable.Rows(0)("ac_name").ToString()
         objAddress.T_PARTY_BANK = objTable.Rows(0)("pbank").ToString()
      Else
         objAddress = Nothing
      End If
      Return objAddress
   End Function

   ''' <summary>
   ''' Stages every table for one save and hands them to SaveFinal_ROLL; nothing reaches the
   ''' database before that call. P_BtnClick 2 marks an edit of an existing entry, and p_adls_cd1 to
   ''' p_adls_cd5 are the ledger accounts for add/less slots 1 to 5. Returns -1 when the entry to
   ''' edit no longer exists, 0 when staging throws or the transaction fails, and 1 after a
   ''' committed save.
   ''' </summary>
   Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Cash_Mn, ByVal P_Dgv As Js1_DataGridView, ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer, ByVal P_Receipt_Payment As String, ByVal P_All_Party_True_False As String, ByVal p_adls_cd1 As Integer, ByVal p_adls_cd2 As Integer, ByVal p_adls_cd3 As Integer, ByVal p_adls_cd4 As Integer, ByVal p_adls_cd5 As Integer, ByVal p_adls_cd6 As Integer, ByVal p_adls_cd7 As Integer, ByVal p_old_acc_bill As String, ByVal P_Cash_Adjust As Integer) As Integer

      ' Kept in fields because Save_AddLess_Entery_To_Trandata and SaveFinal_ROLL read these
      ' values instead of taking them as arguments.
      T_Receipt_Payment = P_Receipt_Payment
      T_Old_Acc_Bill = p_old_acc_bill
      T_New_Acc_Bill = objAddress.T_ACC_BILL
      T_Cash_Adjust = P_Cash_Adjust
      TT_Ac_Code = objAddress.T_AC_CODE
      ' Reset on every call so a flag from an earlier save on the same instance does not carry
      ' over. Example: P_BtnClick 2 with old "B" and new "A" gives "Y"; an insert (P_BtnClick 1),
      ' or an old value of "A", gives "N".
      T_Bill_To_OnAccount = "N"
      If P_BtnClick = 2 Then
         If T_Old_Acc_Bill = "B" Then
            If T_New_Acc_Bill = "A" Then
               T_Bill_To_OnAccount = "Y"
            End If
         End If
      End If


      Dim TT_Ent_No As Integer
      Dim dt_Cash_Mn As DataTable = Nothing
      Dim dr As DataRow
      Dim Obj_Da As DataAccess = Nothing
      Obj_Da = New DataAccess

      Try
         ' The Integer is tested as a Boolean, so any nonzero number takes the update path and 0
         ' takes the insert path.
         If objAddress.T_ENT_NO Then ' objAddress.T_ENT_NO has value -> update
            ' Loads the stored header row; changing its columns makes its RowState Modified, so
            ' adapter.Update later issues an UPDATE for it.
            dt_Cash_Mn = Obj_Da.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)

            ' Returns -1 so the caller can tell a missing record apart from the 0 used for
            ' exceptions.
            If dt_Cash_Mn Is Nothing OrElse dt_Cash_Mn.Rows.Count = 0 Then
               Return -1
            End If

            dr = dt_Cash_Mn.Rows(0)
         Else
            ' GetSchema supplies an empty table with the header columns, so NewRow has every
            ' column available to fill.
            dt_Cash_Mn = Obj_Da.GetSchema(TABLE_NAME) ' objAddress.T_ENT_NO is 0 -> insert new record
            dr = dt_Cash_Mn.NewRow
         End If
         ' Both paths assign every column below, so an edit overwrites the whole stored row with
         ' the object's values.
         dr("CO_PATH") = EltaNex.EltaNex.ccc_co_path
         dr("CO_CODE") = EltaNex.EltaNex.ccc_co_code
         dr("ENT_NO") = objAddress.T_ENT_NO
         dr("SRAL_NO") = objAddress.T_SRAL_NO
         dr("CSRAL_NO") = objAddress.T_CSRAL_NO
         dr("NCSRAL_NO") = objAddress.T_NCSRAL_NO
         dr("REC_PAY") = objAddress.T_REC_PAY
         dr("TR_CODE") = objAddress.T_TR_CODE
         dr("AC_CODE") = objAddress.T_AC_CODE
         dr("REC_DATE") = objAddress.T_REC_DATE
         dr("REC_AMT") = objAddress.T_REC_AMT
         dr("ACC_BILL") = objAddress.T_ACC_BILL
         dr("REMARK_1") = objAddress.T_REMARK_1
         dr("REMARK_2") = objAddress.T_REMARK_2
         dr("CHQ_NO") = objAddress.T_CHQ_NO
         dr("CHQ_DATE") = objAddress.T_CHQ_DATE
         dr("CHQ_CODE") = objAddress.T_CHQ_CODE
         dr("CHQ_STK") = objAddress.T_CHQ_STK
         dr("SLIP_NO") = objAddress.T_SLIP_NO
         dr("CHQ_RETURN") = objAddress.T_CHQ_RETURN
         dr("RT_DATE") = objAddress.T_RT_DATE
         dr("PEND") = objAddress.T_PEND
         dr("INT_BRANCH_NO") = objAddress.T_INT_BRANCH_NO
         dr("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
         dr("CHQ_PAYNAME") = objAddress.T_CHQ_PAYNAME

         dr("NewCbForm") = objAddress.T_NewCbForm
         dr("Rec_UnPaid") = objAddress.T_Rec_UnPaid

         ' Fixed values written on every save; on an edit they replace whatever the stored row
         ' held.
         dr("To_Adjusted_EntNo") = 0
         dr("Lock_Entry") = "''"
         dr("BRK_CODE") = 0
         dr("COMMI_PER") = 0
         dr("COMMI_AMT") = 0
         dr("ON_AMOUNT") = "''"

         ' A new entry takes the current maximum plus one: if the highest ENT_NO is 57, the row
         ' gets 58. objAddress.T_ENT_NO is left holding 57, so later code reads the number back
         ' from the row, not from the object. Only new rows are added to the table, because the
         ' edited row already belongs to it.
         If objAddress.T_ENT_NO = 0 Then
            objAddress.T_ENT_NO = Obj_Da.GetMaxID(TABLE_NAME, "ENT_NO")
            dr("ENT_NO") = objAddress.T_ENT_NO + 1
            dt_Cash_Mn.Rows.Add(dr)
         End If
         ' Read from the row so both paths share the final number; T_EntNo carries it into
         ' Save_AddLess_Entery_To_Trandata.
         TT_Ent_No = CInt(dr("ent_no").ToString)
         T_EntNo = CInt(dr("ent_no").ToString)

      Catch ex As Exception
         ' Nothing has been written yet, so returning 0 here leaves the database untouched.
         MsgBox(ex.Message)
         Return 0
      End Try


      'Save data to Table T_CASH_RPD.
      Dim objAddress_Dtl As New Obj_T_Cash_Rpd
      Dim dt_Cash_RPD As DataTable = Nothing

      Try
         ' Stops one short of Rows.Count, so the grid's last row is never saved: with 4 rows,
         ' indices 0 to 2 are read. With a single row the loop does not run and dt_Cash_RPD stays
         ' Nothing, which SaveFinal_ROLL checks for.
         For RwCnt As Integer = 0 To P_Dgv.Rows.Count - 2
            ' The schema is fetched once, on the first row, and reused for the remaining rows.
            If RwCnt = 0 Then
               dt_Cash_RPD = Obj_Da.GetSchema(TABLE_NAME_DTL)
            End If

            Dim dr2 As DataRow = dt_Cash_RPD.NewRow
            dr2("CO_PATH") = EltaNex.EltaNex.ccc_co_path
            dr2("CO_CODE") = EltaNex.EltaNex.ccc_co_code
            dr2("ENT_NO") = TT_Ent_No
            ' The serial is the zero-based grid index, so the detail rows are renumbered from 0 on
            ' every save.
            dr2("NO_SR") = RwCnt
            ' Text columns use .Value.ToString, so an empty cell that holds Nothing throws and the
            ' whole save returns 0. Columns wrapped in Val turn non-numeric text into 0 instead.
            dr2("STATUS") = P_Dgv.Item("col_cp", RwCnt).Value.ToString
            dr2("NEW") = P_Dgv.Item("col_nw_old", RwCnt).Value
            dr2("INVOICE") = P_Dgv.Item("col_invno", RwCnt).Value
            dr2("BILL_DATE") = P_Dgv.Item("col_date", RwCnt).Value
            dr2("BILL_AMT") = Val(P_Dgv.Item("col_invamt", RwCnt).Value)
            dr2("REC_AMT") = Val(P_Dgv.Item("col_part_rec", RwCnt).Value)
            dr2("PART_RECRG") = Val(P_Dgv.Item("col_part_recRg", RwCnt).Value)
            dr2("TDS_AMT") = Val(P_Dgv.Item("col_tds_amt", RwCnt).Value)
            dr2("OUT_AMT") = Val(P_Dgv.Item("col_osamt", RwCnt).Value)
            dr2("ADJUST") = Val(P_Dgv.Item("col_adj", RwCnt).Value)
            dr2("TOT_DISC") = Val(P_Dgv.Item("col_total_Addless", RwCnt).Value)
            dr2("SP_TYPE") = P_Dgv.Item("col_sp_type", RwCnt).Value
            dr2("XX_ENT") = Val(P_Dgv.Item("col_xx_ent", RwCnt).Value)
            dr2("PER_1") = Val(P_Dgv.Item("col_per1", RwCnt).Value)
            dr2("AMT_1") = Val(P_Dgv.Item("col_amt1", RwCnt).Value)
            dr2("PER_2") = Val(P_Dgv.Item("col_per2", RwCnt).Value)
            dr2("AMT_2") = Val(P_Dgv.Item("col_amt2", RwCnt).Value)
            dr2("PER_3") = Val(P_Dgv.Item("col_per3", RwCnt).Value)
            dr2("AMT_3") = Val(P_Dgv.Item("col_amt3", RwCnt).Value)
            dr2("PER_4") = Val(P_Dgv.Item("col_per4", RwCnt).Value)
            dr2("AMT_4") = Val(P_Dgv.Item("col_amt4", RwCnt).Value)
            dr2("PER_5") = Val(P_Dgv.Item("col_per5", RwCnt).Value)
            dr2("AMT_5") = Val(P_Dgv.Item("col_amt5", RwCnt).Value)
            dr2("PER_6") = Val(P_Dgv.Item("col_per6", RwCnt).Value)
            dr2("AMT_6") = Val(P_Dgv.Item("col_amt6", RwCnt).Value)
            dr2("PER_7") = Val(P_Dgv.Item("col_per7", RwCnt).Value)
            dr2("AMT_7") = Val(P_Dgv.Item("col_amt7", RwCnt).Value)

            ' Add/less account codes 6 and 7 are stored per bill row, unlike slots 1 to 5, whose
            ' accounts come from the caller.
            dr2("ac_adls_code6") = Val(P_Dgv.Item("col_addless6_code", RwCnt).Value)
            dr2("ac_adls_code7") = Val(P_Dgv.Item("col_addless7_code", RwCnt).Value)

            dr2("RG_PEND") = P_Dgv.Item("col_rg_pend", RwCnt).Value.ToString
            dr2("RD_PEND") = P_Dgv.Item("col_rd_pend", RwCnt).Value.ToString
            dr2("RC_REM") = P_Dgv.Item("col_note", RwCnt).Value.ToString
            dr2("SELEC") = ""
            dr2("PM_1") = P_Dgv.Item("col_pm1", RwCnt).Value
            dr2("PM_2") = P_Dgv.Item("col_pm2", RwCnt).Value
            dr2("PM_3") = P_Dgv.Item("col_pm3", RwCnt).Value
            dr2("PM_4") = P_Dgv.Item("col_pm4", RwCnt).Value
            dr2("PM_5") = P_Dgv.Item("col_pm5", RwCnt).Value
            dr2("PM_6") = P_Dgv.Item("col_pm6", RwCnt).Value
            dr2("PM_7") = P_Dgv.Item("col_pm7", RwCnt).Value
            ' Fixed defaults written on every detail row.
            dr2("PER_BC") = 0.0
            dr2("AMT_BC") = 0.0
            dr2("CloseBill") = ""
            dr2("From_Adjusted_EntNo") = 0
            dr2("From_Adjusted_SpType") = "''"
            dr2("RD_TO_PCS") = 0
            dr2("RD_TO_QTY") = 0
            dr2("RD_PQ") = "P"

            dr2("TAXABLE_AMT") = 0.0


            ' Every detail row carries the header's party account, whatever the bill's own party
            ' is.
            dr2("AC_CODE") = TT_Ac_Code
            dr2("OS_DAYS") = 0
            dr2("SRAL_NO") = 0
            dt_Cash_RPD.Rows.Add(dr2)

         Next

         'Save data to TranData Table.
      Catch ex As Exception
         MsgBox(ex.Message)
         Return 0
      End Try


      Dim dt_TranData_Table As DataTable = Nothing
      Try
         ' Builds the main double-entry pair for the entry. Row sr_no 0 posts to the tr_code
         ' account against the party; row sr_no 1 swaps the two accounts and the two amounts so
         ' the pair balances.
         dt_TranData_Table = Obj_Da.GetSchema(JS_Validation.TABLE_TRANDATA)

         '=====================Bank Entery =======================
         Dim dr4 As DataRow
         dr4 = dt_TranData_Table.NewRow()
         dr4("co_path") = EltaNex.EltaNex.ccc_co_path
         dr4("co_code") = EltaNex.EltaNex.ccc_co_code
         dr4("ent_no") = TT_Ent_No
         dr4("ent_date") = objAddress.T_REC_DATE 'Rec_Date
         dr4("tr_type") = TABLE_TRTYPE
         dr4("sr_no") = 0
         dr4("ncbill_no") = objAddress.T_NCSRAL_NO
         dr4("tr_code") = objAddress.T_TR_CODE
         dr4("ac_code") = objAddress.T_AC_CODE
         ' Example for a receipt of 5000: sr_no 0 gets cr 5000 and sr_no 1 gets dr 5000. Any other
         ' P_Receipt_Payment value is treated as a payment and gives the opposite sides.
         If P_Receipt_Payment = "R" Then
            dr4("dr_amount") = 0.0
            dr4("cr_amount") = objAddress.T_REC_AMT
         Else
            dr4("dr_amount") = objAddress.T_REC_AMT
            dr4("cr_amount") = 0.0
         End If
         dr4("remark_1") = objAddress.T_REMARK_1
         dr4("remark_2") = objAddress.T_REMARK_2
         dr4("acc_pay") = objAddress.T_ACC_BILL
         dr4("sp_type") = TABLE_SPTYPE
         dr4("chq_dd_no") = objAddress.T_CHQ_NO
         dr4("cbj") = ""
         dr4("pend") = ""
         dr4("bill_no") = objAddress.T_SRAL_NO
         dr4("chq_sele") = 0
         dr4("cr_amt") = 0
         dr4("db_amt") = 0
         dr4("chq_code") = 0
         dr4("cb_ent") = 0
         dr4("tik_un") = 0
         dt_TranData_Table.Rows.Add(dr4)

         '=====================CR / PARTY Entery =======================
         dr4 = dt_TranData_Table.NewRow()
         dr4("co_path") = EltaNex.EltaNex.ccc_co_path
         dr4("co_code") = EltaNex.EltaNex.ccc_co_code
         dr4("ent_no") = TT_Ent_No
         dr4("ent_date") = objAddress.T_REC_DATE 'Rec_Date
         dr4("tr_type") = TABLE_TRTYPE
         dr4("sr_no") = 1
         dr4("ncbill_no") = objAddress.T_NCSRAL_NO
         dr4("tr_code") = objAddress.T_AC_CODE
         dr4("ac_code") = objAddress.T_TR_CODE
         If P_Receipt_Payment = "R" Then
            dr4("dr_amount") = objAddress.T_REC_AMT
            dr4("cr_amount") = 0.0
         Else
            dr4("dr_amount") = 0.0
            dr4("cr_amount") = objAddress.T_REC_AMT
         End If
         dr4("remark_1") = objAddress.T_REMARK_1
         dr4("remark_2") = objAddress.T_REMARK_2
         dr4("acc_pay") = objAddress.T_ACC_BILL
         dr4("sp_type") = TABLE_SPTYPE
         dr4("chq_dd_no") = objAddress.T_CHQ_NO
         dr4("cbj") = ""
         dr4("pend") = ""
         dr4("bill_no") = objAddress.T_SRAL_NO
         dr4("chq_sele") = 0
         dr4("cr_amt") = 0
         dr4("db_amt") = 0
         dr4("chq_code") = 0
         dr4("cb_ent") = 0
         dr4("tik_un") = 0
         dt_TranData_Table.Rows.Add(dr4)


      Catch ex As Exception
         MsgBox(ex.Message)
         Return 0
      End Try

      'Save add/less data to TranData Table.
      Dim dt_TranData1_Table As DataTable = Nothing
      ' Add/less rows go into their own table so SaveFinal_ROLL can write or skip them separately
      ' from the main pair.
      dt_TranData1_Table = Obj_Da.GetSchema(JS_Validation.TABLE_TRANDATA)

      'ADDLESS On Receipt =======================
      Dim T1pm1 As String, T1pm2 As String, T1pm3 As String, T1pm4 As String
      Dim T1pm5 As String, T1pm6 As String, T1pm7 As String
      Dim T1amt1 As Decimal, T1amt2 As Decimal, T1amt3 As Decimal, T1amt4 As Decimal
      Dim T1amt5 As Decimal, T1amt6 As Decimal, T1amt7 As Decimal
      Dim P_Per1 As Decimal, P_Per2 As Decimal, P_Per3 As Decimal, P_Per4 As Decimal
      Dim P_Per5 As Decimal, P_Per6 As Decimal, P_Per7 As Decimal
      Dim tt_ChFormat_InvoiceNo As String = ""
      Dim tt_ChFormat_RgPend As String = ""
      Dim tt_ChFormat_RdPend As String = ""
      Dim tt_ChFormat_Ro_Note As String = ""
      ' Serials for add/less rows start at 2 because the main pair holds 0 and 1. Cheq_Return_Data
      ' relies on this when it deletes rows with sr_no >= 2.
      Dim p_adls_cd As Integer = 2
      Dim T_Adls_Code6 As Integer, T_Adls_Code7 As Integer
      Try
         For Rcnt As Integer = 0 To P_Dgv.Rows.Count - 2
            T1pm1 = P_Dgv.Item("Col_pm1", Rcnt).Value
            T1pm2 = P_Dgv.Item("Col_pm2", Rcnt).Value
            T1pm3 = P_Dgv.Item("Col_pm3", Rcnt).Value
            T1pm4 = P_Dgv.Item("Col_pm4", Rcnt).Value
            T1pm5 = P_Dgv.Item("Col_pm5", Rcnt).Value
            T1pm6 = P_Dgv.Item("Col_pm6", Rcnt).Value
            T1pm7 = P_Dgv.Item("Col_pm7", Rcnt).Value
            T1amt1 = Val(P_Dgv.Item("Col_amt1", Rcnt).Value)
            T1amt2 = Val(P_Dgv.Item("Col_amt2", Rcnt).Value)
            T1amt3 = Val(P_Dgv.Item("Col_amt3", Rcnt).Value)
            T1amt4 = Val(P_Dgv.Item("Col_amt4", Rcnt).Value)
            T1amt5 = Val(P_Dgv.Item("Col_amt5", Rcnt).Value)
            T1amt6 = Val(P_Dgv.Item("Col_amt6", Rcnt).Value)
            T1amt7 = Val(P_Dgv.Item("Col_amt7", Rcnt).Value)
            P_Per1 = Val(P_Dgv.Item("Col_per1", Rcnt).Value)
            P_Per2 = Val(P_Dgv.Item("Col_per2", Rcnt).Value)
            P_Per3 = Val(P_Dgv.Item("Col_per3", Rcnt).Value)
            P_Per4 = Val(P_Dgv.Item("Col_per4", Rcnt).Value)
            P_Per5 = Val(P_Dgv.Item("Col_per5", Rcnt).Value)
            P_Per6 = Val(P_Dgv.Item("Col_per6", Rcnt).Value)
            P_Per7 = Val(P_Dgv.Item("Col_per7", Rcnt).Value)

            tt_ChFormat_InvoiceNo = P_Dgv.Item("col_invno", Rcnt).Value.ToString
            tt_ChFormat_RgPend = P_Dgv.Item("col_rg_pend", Rcnt).Value.ToString
            tt_ChFormat_RdPend = P_Dgv.Item("col_rd_pend", Rcnt).Value.ToString
            tt_ChFormat_Ro_Note = P_Dgv.Item("col_note", Rcnt).Value.ToString

            T_Adls_Code6 = Val(P_Dgv.Item("col_addless6_code", Rcnt).Value)
            ' A blank or zero code 6 falls back to 11, while code 7 has no fallback, so its rows
            ' may carry account 0.
            If T_Adls_Code6 = 0 Then T_Adls_Code6 = 11 '"DISC 1"
            T_Adls_Code7 = Val(P_Dgv.Item("col_addless7_code", Rcnt).Value)

            ' Each call writes two rows, at the given serial and the next one, so the seven slots
            ' use offsets 0 to 13 of this grid row's block. Slots 1 to 5 post to the caller's
            ' account codes, and slots 6 and 7 to the codes read from the grid row.
            Save_AddLess_Entery_To_Trandata(T1amt1, T1pm1, p_adls_cd, p_adls_cd1, dt_TranData1_Table, objAddress, tt_ChFormat_InvoiceNo, P_Per1)
            Save_AddLess_Entery_To_Trandata(T1amt2, T1pm2, p_adls_cd + 2, p_adls_cd2, dt_TranData1_Table, objAddress, tt_ChFormat_InvoiceNo, P_Per2)
            Save_AddLess_Entery_To_Trandata(T1amt3, T1pm3, p_adls_cd + 4, p_adls_cd3, dt_TranData1_Table, objAddress, tt_ChFormat_InvoiceNo, P_Per3)
            Save_AddLess_Entery_To_Trandata(T1amt4, T1pm4, p_adls_cd + 6, p_adls_cd4, dt_TranData1_Table, objAddress, tt_ChFormat_InvoiceNo, P_Per4)
            Save_AddLess_Entery_To_Trandata(T1amt5, T1pm5, p_adls_cd + 8, p_adls_cd5, dt_TranData1_Table, objAddress, tt_ChFormat_InvoiceNo, P_Per5)
            Save_AddLess_Entery_To_Trandata(T1amt6, T1pm6, p_adls_cd + 10, T_Adls_Code6, dt_TranData1_Table, objAddress, tt_ChFormat_InvoiceNo, P_Per6)
            Save_AddLess_Entery_To_Trandata(T1amt7, T1pm7, p_adls_cd + 12, T_Adls_Code7, dt_TranData1_Table, objAddress, tt_ChFormat_InvoiceNo, P_Per7)
            ' Each grid row gets a block of 18 serials: row 0 uses 2 to 15, and row 1 starts at 20
            ' and uses 20 to 33, keeping serials unique across rows.
            p_adls_cd = p_adls_cd + 18
         Next
      Catch ex As Exception
         MsgBox(ex.Message)
         Return 0
      End Try
      Dim HasError As Boolean = False

      'SaveData == >
      SaveFinal_ROLL(dt_Cash_Mn, dt_Cash_RPD, dt_TranData_Table, dt_TranData1_Table, P_Dgv, TT_Ent_No, P_BtnClick, HasError, P_Receipt_Payment, P_All_Party_True_False, objAddress.T_AC_CODE, T_Cash_Adjust)

      ' Returns 1 only when the transaction committed; a rollback leads to the 0 below.
      If HasError = False Then Return 1

      Return 0
   End Function

   ''' <summary>
   ''' Adds the balancing pair of ledger rows for one add/less amount; a zero amount adds nothing.
   ''' The first row posts to the add/less account against the party, and the second swaps both the
   ''' accounts and the amounts. The side is chosen from T_Receipt_Payment, the sign text and the
   ''' amount's own sign. The arguments are untyped and bound late.
   ''' </summary>
   Private Sub Save_AddLess_Entery_To_Trandata(ByRef P_Amount, ByRef P_Plus_Min, ByRef P_NoSr, ByRef P_Ac_Code, ByRef P_Dt_TranData1_Table, ByRef P_objAddress, ByRef P_InvoiceNo, ByRef P_Per_Tag)
      If P_Amount = 0 Then Exit Sub
      Dim T_Dr_Amt As Decimal
      Dim T_Cr_Amt As Decimal
      ' Side rules for the first row: a receipt with "+" puts a positive amount in debit, and a
      ' receipt with any other sign puts it in credit; payments mirror both cases. A negative
      ' amount flips the side and is stored as its absolute value. Example: receipt, "+", -40
      ' gives dr 0 and cr 40 on the first row.
      If T_Receipt_Payment = "R" Then
         If P_Plus_Min = "+" Then
            T_Dr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
            T_Cr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
         Else
            T_Dr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
            T_Cr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
         End If
      Else
         If P_Plus_Min = "+" Then
            T_Dr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
            T_Cr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
         Else
            T_Dr_Amt = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
            T_Cr_Amt = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
         End If
      End If


      Dim dr9_Addless_Data As DataRow
      dr9_Addless_Data = P_Dt_TranData1_Table.NewRow()
      dr9_Addless_Data("co_path") = EltaNex.EltaNex.ccc_co_path
      dr9_Addless_Data("co_code") = EltaNex.EltaNex.ccc_co_code
      ' Uses the T_EntNo field, so SaveData_ROLL must assign it before this method runs.
      dr9_Addless_Data("ent_no") = T_EntNo
      dr9_Addless_Data("ent_date") = P_objAddress.T_REC_DATE 'Rec_Date
      dr9_Addless_Data("tr_type") = TABLE_TRTYPE
      ' sr_no is the slot's serial from SaveData_ROLL, and the partner row below takes the next
      ' one.
      dr9_Addless_Data("sr_no") = P_NoSr
      dr9_Addless_Data("ncbill_no") = P_objAddress.T_NCSRAL_NO
      dr9_Addless_Data("tr_code") = P_Ac_Code
      dr9_Addless_Data("ac_code") = P_objAddress.T_AC_CODE
      dr9_Addless_Data("dr_amount") = T_Dr_Amt
      dr9_Addless_Data("cr_amount") = T_Cr_Amt
      ' remark_1 is the invoice text, two spaces, then the percentage followed by "%" when it is
      ' nonzero. Invoice "A12" with 5 gives "A12  5%"; with 0 it gives "A12  ".
      dr9_Addless_Data("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString & "%", "")
      dr9_Addless_Data("remark_2") = ""
      dr9_Addless_Data("sp_type") = TABLE_SPTYPE
      dr9_Addless_Data("cbj") = ""
      dr9_Addless_Data("pend") = ""
      dr9_Addless_Data("bill_no") = 0
      dr9_Addless_Data("chq_sele") = 0
      dr9_Addless_Data("cr_amt") = 0
      dr9_Addless_Data("db_amt") = 0
      dr9_Addless_Data("chq_code") = 0
      ' cb_ent 2 marks add/less rows, while the main pair and the reversal rows use 0.
      dr9_Addless_Data("cb_ent") = 2
      dr9_Addless_Data("tik_un") = 0
      P_Dt_TranData1_Table.Rows.Add(dr9_Addless_Data)

      dr9_Addless_Data = P_Dt_TranData1_Table.NewRow()
      dr9_Addless_Data("co_path") = EltaNex.EltaNex.ccc_co_path
      dr9_Addless_Data("co_code") = EltaNex.EltaNex.ccc_co_code
      dr9_Addless_Data("ent_no") = T_EntNo
      dr9_Addless_Data("ent_date") = P_objAddress.T_REC_DATE 'Rec_Date
      dr9_Addless_Data("tr_type") = TABLE_TRTYPE
      dr9_Addless_Data("sr_no") = P_NoSr + 1
      dr9_Addless_Data("ncbill_no") = P_objAddress.T_NCSRAL_NO
      dr9_Addless_Data("tr_code") = P_objAddress.T_AC_CODE
      dr9_Addless_Data("ac_code") = P_Ac_Code
      ' The amounts are swapped relative to the first row so the pair nets to zero.
      dr9_Addless_Data("dr_amount") = T_Cr_Amt
      dr9_Addless_Data("cr_amount") = T_Dr_Amt
      dr9_Addless_Data("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString & "%", "")
      dr9_Addless_Data("remark_2") = ""
      dr9_Addless_Data("sp_type") = TABLE_SPTYPE
      dr9_Addless_Data("cbj") = ""
      dr9_Addless_Data("pend") = ""
      dr9_Addless_Data("bill_no") = 0
      dr9_Addless_Data("chq_sele") = 0
      dr9_Addless_Data("cr_amt") = 0
      dr9_Addless_Data("db_amt") = 0
      dr9_Addless_Data("chq_code") = 0
      dr9_Addless_Data("cb_ent") = 2
      dr9_Addless_Data("tik_un") = 0
      P_Dt_TranData1_Table.Rows.Add(dr9_Addless_Data)


   End Sub

   ''' <summary>
   ''' Writes everything staged by SaveData_ROLL on one connection inside one transaction, so either
   ''' all steps commit or all roll back. The order is: header; on edit, removal of old ledger rows;
   ''' new ledger rows; on edit, removal of old detail rows; new detail rows; optional party
   ''' reassignment; bill status updates; and optional open_close updates. A failure sets p_HasError
   ''' and shows the message, and the exception is not rethrown. The Object parameters are bound
   ''' late.
   ''' </summary>
   Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, ByVal P_Dt_Detail_Table As Object, ByVal P_Dt_TranData_Table As Object, ByVal P_Dt_TranData1_Table As Object, ByVal P_Dgv As Object, ByVal P_EntNo As Object, ByVal P_BtnClick As Object, ByRef p_HasError As Object, ByVal P_Receipt_Payment As Object, ByVal P_All_Party_True_False As Object, ByVal P_Ac_Code As Object, ByVal P_Cash_Adjust As Object)

      ' The connection string comes from All_sSQL_Strg; a new connection is opened for every save
      ' and closed in Finally.
      Dim sSQL = All_sSQL_Strg
      Dim adapter As New SqlDataAdapter
      Dim builder As New SqlCommandBuilder
      Dim transaction As SqlTransaction
      Dim myConn_Save As SqlConnection = New SqlConnection(sSQL)

      Dim cmd As SqlCommand
      cmd = myConn_Save.CreateCommand
      myConn_Save.Open()

      transaction = myConn_Save.BeginTransaction()
      Try
         'Transaction
         cmd.Transaction = transaction

         'Save T_CASH_MN
         cmd.CommandType = CommandType.Text
         ' The SELECT only lets SqlCommandBuilder derive INSERT and UPDATE commands for the table.
         ' adapter.Update then inserts Added rows and updates Modified ones, and the table needs a
         ' primary key for UPDATE commands to be generated.
         cmd.CommandText = "select * from " & TABLE_NAME & ""
         adapter = New SqlDataAdapter(cmd)
         builder = New SqlCommandBuilder(adapter)
         adapter.Update(P_Dt_Main_Table)
         ' On an edit, all ledger rows of this entry with this sp_type are deleted first, so
         ' re-saving replaces them instead of adding duplicates. When P_Cash_Adjust is nonzero,
         ' they are deleted and none are written back.
         If P_BtnClick = 2 Then
            cmd.CommandText = "delete from " & TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type = '" & TABLE_SPTYPE & "'"
            cmd.ExecuteNonQuery()
         End If

         If P_Cash_Adjust = 0 Then
            'Save Data to TranData Table
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "select * from " & TABLE_TRANDATA & ""
            adapter = New SqlDataAdapter(cmd)
            builder = New SqlCommandBuilder(adapter)
            adapter.Update(P_Dt_TranData_Table)

            ' Add/less rows are skipped when T_Bill_To_OnAccount is "Y".
            If T_Bill_To_OnAccount = "N" Then
               'Save Add/Less Data to TranData Table
               cmd.CommandType = CommandType.Text
               cmd.CommandText = "select * from " & TABLE_TRANDATA & ""
               adapter = New SqlDataAdapter(cmd)
               builder = New SqlCommandBuilder(adapter)
               adapter.Update(P_Dt_TranData1_Table)
            End If

         End If

         ' On an edit the old detail rows are removed. They are written back only when
         ' T_Bill_To_OnAccount is "N", so a "B" to "A" change leaves the entry with no detail
         ' rows.
         If P_BtnClick = 2 Then
            cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            cmd.ExecuteNonQuery()
         End If

         'Save T_CASH_RPD
         If T_Bill_To_OnAccount = "N" Then
            ' dt_Cash_RPD is Nothing when the grid held no rows to save.
            If Not P_Dt_Detail_Table Is Nothing Then
               cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
               adapter = New SqlDataAdapter(cmd)
               builder = New SqlCommandBuilder(adapter)
               adapter.Update(P_Dt_Detail_Table)
            End If
         End If

         ' For a receipt with P_All_Party_True_False "T", every linked bill is moved to the header
         ' party. "N" rows update T_sales and the bill's ledger pair (ac_code of sr_no 0 and
         ' tr_code of sr_no 1). "O" rows update T_os_bill rows that have spo 'S'.
         If P_Receipt_Payment = "R" And P_All_Party_True_False = "T" Then
            For Rcnt As Integer = 0 To P_Dgv.Rows.Count - 2
               If P_Dgv.Item("col_nw_old", Rcnt).Value = "N" Then
                  cmd.CommandText = "update T_sales set ac_code = " & P_Ac_Code & " where " & ccc_co_query & " and ent_no = "
                  cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                  cmd.ExecuteNonQuery()

                  cmd.CommandText = "update " & TABLE_TRANDATA & " set ac_code = " & P_Ac_Code & " where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no="
                  cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                  ' Parameters are cleared first because cmd is reused across statements; the
                  ' @sp_type added here also serves the next update.
                  cmd.Parameters.Clear()
                  cmd.Parameters.AddWithValue("@sp_type", Convert.ToString(P_Dgv.Item("col_sp_type", Rcnt).Value))
                  cmd.ExecuteNonQuery()

                  cmd.CommandText = "update " & TABLE_TRANDATA & " set tr_code = " & P_Ac_Code & " where " & ccc_co_query & " and sp_type=@sp_type and sr_no=1 and ent_no="
                  cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                  cmd.ExecuteNonQuery()
               End If
               If P_Dgv.Item("col_nw_old", Rcnt).Value = "O" Then
                  cmd.CommandText = "update T_os_bill set ac_code = " & P_Ac_Code & " where " & ccc_co_query & " and spo='S' and ent_no = "
                  cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                  cmd.ExecuteNonQuery()
               End If

            Next
         End If

         ' Second pass over the grid, writing each bill's pend value: "N" rows update ledger sr_no
         ' 0 of the bill's entry, and other rows update T_OS_BILL. The value is the col_cp text,
         ' or 'P' when T_Bill_To_OnAccount is "Y". Rows whose col_cp is "X" skip the pend update
         ' built here.
         For Rcnt As Integer = 0 To P_Dgv.Rows.Count - 2
            If P_Dgv.Item("col_nw_old", Rcnt).Value = "N" Then
               If P_Dgv.Item("col_cp", Rcnt).Value.ToString <> "X" Then
                  If P_Dgv.Item("col_sp_type", Rcnt).Value.ToString.Trim = "1SL" Then
                     ' For sales bills ("1SL"), a non-empty note is copied to REMARK_2 of T_SALES;
                     ' an empty note leaves the stored remark unchanged.
                     If P_Dgv.Item("col_note", Rcnt).Value.ToString.Trim = "" Then
                     Else
                        cmd.CommandText = "update T_SALES set REMARK_2=@remark_2 where " & ccc_co_query & " and ent_no="
                        cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@remark_2", P_Dgv.Item("col_note", Rcnt).Value)
                        cmd.ExecuteNonQuery()
                     End If
                  End If
                  cmd.Parameters.Clear()
                  cmd.Parameters.AddWithValue("@sp_type", Convert.ToString(P_Dgv.Item("col_sp_type", Rcnt).Value))
                  If T_Bill_To_OnAccount = "Y" Then
                     cmd.CommandText = "update " & TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no="
                     cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                  Else
                     cmd.CommandText = "update " & TABLE_TRANDATA & " set pend=@pend where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no="
                     cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                     cmd.Parameters.AddWithValue("@pend", Convert.ToString(P_Dgv.Item("col_cp", Rcnt).Value))
                  End If

               End If
               cmd.ExecuteNonQuery()
            Else
               If P_Dgv.Item("col_cp", Rcnt).Value.ToString <> "X" Then
                  cmd.Parameters.Clear()
                  cmd.Parameters.AddWithValue("@sp_type", Convert.ToString(P_Dgv.Item("col_sp_type", Rcnt).Value))
                  If T_Bill_To_OnAccount = "Y" Then
                     cmd.CommandText = "update " & TABLE_OSBILL & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no="
                     cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                  Else
                     cmd.CommandText = "update " & TABLE_OSBILL & " set pend=@pend where " & ccc_co_query & " and sp_type=@sp_type and ent_no="
                     cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
                     cmd.Parameters.AddWithValue("@pend", Convert.ToString(P_Dgv.Item("col_cp", Rcnt).Value))
                  End If
               End If
               cmd.ExecuteNonQuery()
            End If
         Next


         ' Runs only when TNewForm is "Y" during an insert, copying Col_CloseBill into open_close
         ' of each linked bill. For "N" rows the table follows sp_type: "1SL" T_SALES, "1PU"
         ' T_PURCHASE, "1JB" I_MILL_GP and "1WK" I_JOB_RECEIPT. "O" rows update T_OS_BILL.
         If TNewForm = "Y" And P_BtnClick = 1 Then
            Dim T_tb_upd As String = ""
            For RwCnt As Integer = 0 To P_Dgv.Rows.Count - 2
               If P_Dgv.Item("col_nw_old", RwCnt).Value = "N" Then
                  If P_Dgv.Item("col_sp_type", RwCnt).Value.ToString.Trim = "1SL" Then
                     T_tb_upd = "T_SALES"
                  End If
                  If P_Dgv.Item("col_sp_type", RwCnt).Value.ToString.Trim = "1PU" Then
                     T_tb_upd = "T_PURCHASE"
                  End If
                  If P_Dgv.Item("col_sp_type", RwCnt).Value.ToString.Trim = "1JB" Then
                     T_tb_upd = "I_MILL_GP"
                  End If
                  If P_Dgv.Item("col_sp_type", RwCnt).Value.ToString.Trim = "1WK" Then
                     T_tb_upd = "I_JOB_RECEIPT"
                  End If

                  cmd.CommandText = "Update " & T_tb_upd & " set open_close = @open_close" _
                                     & " where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", RwCnt).Value) & ""
                  cmd.Parameters.Clear()
                  cmd.Parameters.AddWithValue("@open_close", Convert.ToString(P_Dgv.Item("Col_CloseBill", RwCnt).Value))
                  cmd.ExecuteNonQuery()
               Else
                  If P_Dgv.Item("col_nw_old", RwCnt).Value = "O" Then
                     cmd.CommandText = "update T_OS_BILL set open_close = @open_close" _
                                       & "   where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", RwCnt).Value) & ""
                     cmd.Parameters.Clear()
                     cmd.Parameters.AddWithValue("@open_close", Convert.ToString(P_Dgv.Item("Col_CloseBill", RwCnt).Value))
                     cmd.ExecuteNonQuery()
                  End If
               End If
            Next
         End If

         ' Reached only after every statement above succeeded; any exception jumps to the rollback
         ' instead.
         transaction.Commit()

      Catch ex As Exception
         ' The rollback undoes all writes from this call, and because p_HasError is ByRef,
         ' SaveData_ROLL sees the flag and returns 0.
         transaction.Rollback()
         p_HasError = True
         MsgBox(ex.Message)
      Finally
         ' The connection is closed on both success and failure.
         If Not myConn_Save Is Nothing Then
            myConn_Save.Close()
            myConn_Save = Nothing
         End If
      End Try
   End Sub


   ''' <summary>
   ''' Deletes one entry in a single transaction: first its detail rows, then its ledger rows with
   ''' this sp_type, then the header. It then sets pend to 'P' on every bill listed in the grid,
   ''' skipping the grid's last row as the other loops do. Returns 1 on commit and 0 after a
   ''' rollback, without showing the error.
   ''' </summary>
   Public Function DataDelete_ROLL(ByVal P_EntNo As Integer, ByVal P_Dgv As Js1_DataGridView, ByVal P_Receipt_Payment As String) As Integer
      T_Receipt_Payment = P_Receipt_Payment
      Dim sSQL = All_sSQL_Strg
      Dim adapter As New SqlDataAdapter
      Dim builder As New SqlCommandBuilder
      Dim transaction As SqlTransaction
      Dim myConn_del As SqlConnection = New SqlConnection(sSQL)

      Dim cmd As SqlCommand
      cmd = myConn_del.CreateCommand
      myConn_del.Open()

      transaction = myConn_del.BeginTransaction()
      Try
         'Transaction
         cmd.Transaction = transaction

         'Delete T_CASH_RPD
         cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
         cmd.ExecuteNonQuery()
         'Delete TranData
         cmd.CommandText = "delete from " & TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
         cmd.ExecuteNonQuery()
         'Delete T_CASH_MN
         cmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
         cmd.ExecuteNonQuery()

         For Rcnt As Integer = 0 To P_Dgv.Rows.Count - 2
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@sp_type", Convert.ToString(P_Dgv.Item("col_sp_type", Rcnt).Value))
            ' "N" rows update ledger sr_no 0 of the bill's entry; any other value, not only "O",
            ' updates T_OS_BILL.
            If P_Dgv.Item("col_nw_old", Rcnt).Value = "N" Then
               cmd.CommandText = "update " & TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no="
               cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
               cmd.ExecuteNonQuery()

            Else
               cmd.CommandText = "update " & TABLE_OSBILL & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no="
               cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""

               cmd.ExecuteNonQuery()
            End If
         Next
         cmd.Parameters.Clear()

         transaction.Commit()
         Return 1
      Catch ex As Exception
         transaction.Rollback()
         Return 0
      Finally
         If Not myConn_del Is Nothing Then
            myConn_del.Close()
            myConn_del = Nothing
         End If
      End Try
   End Function

   ''' <summary>
   ''' Records a returned cheque, or cancels the return when T_RT_DATE is unusable, in one
   ''' transaction. Both paths drop the entry's detail rows and add/less ledger rows, keep the main
   ''' pair, and set pend 'P' on every bill in the grid. Only the return path adds reversing ledger
   ''' rows. Returns 1 on commit and 0 on failure.
   ''' </summary>
   Public Function Cheq_Return_Data(ByVal P_EntNo As Integer, ByVal P_Dgv As Js1_DataGridView, ByVal P_Receipt_Payment As String, ByVal objAddress As Obj_T_Cash_Mn) As Integer
      T_Receipt_Payment = P_Receipt_Payment
      Dim sSQL = All_sSQL_Strg
      Dim adapter As New SqlDataAdapter
      Dim builder As New SqlCommandBuilder
      Dim transaction As SqlTransaction
      Dim myConn_del As SqlConnection = New SqlConnection(sSQL)

      Dim cmd As SqlCommand
      cmd = myConn_del.CreateCommand
      myConn_del.Open()

      transaction = myConn_del.BeginTransaction()
      Dim T_Date As String = ""
      Try
         ' Swaps the first two three-character parts of T_RT_DATE, turning text shaped like
         ' dd/MM/yyyy into MM/dd/yyyy for the SQL literal. Text shorter than ten characters, or
         ' Nothing, makes Substring throw, and "CANCEL" then selects the cancel path.
         T_Date = objAddress.T_RT_DATE.Substring(3, 3) & objAddress.T_RT_DATE.Substring(0, 3) & objAddress.T_RT_DATE.Substring(6, 4)
      Catch ex As Exception
         T_Date = "CANCEL"
      End Try
      Try
         'Transaction
         cmd.Transaction = transaction

         'Delete T_CASH_RPD
         cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
         cmd.ExecuteNonQuery()
         'Delete TranData add/less entries
         cmd.CommandText = "delete from " & TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "' and sr_no>=2"
         cmd.ExecuteNonQuery()
         ' On the return path, the header gets acc_bill 'A', the return date and chq_return 1, and
         ' every ledger row of the entry gets acc_pay 'X'. The cancel path clears rt_date, sets
         ' chq_return 0 and acc_pay 'A', and adds no rows.
         If T_Date <> "CANCEL" Then
            'update T_CASH_MN
            cmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date='" & T_Date & "',chq_return=1 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            cmd.ExecuteNonQuery()
            'update TranData
            cmd.CommandText = "update " & TABLE_TRANDATA & " set acc_pay='X'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
            cmd.ExecuteNonQuery()
         Else
            'update T_CASH_MN
            cmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date=null,chq_return=0 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            cmd.ExecuteNonQuery()
            'update TranData
            cmd.CommandText = "update " & TABLE_TRANDATA & " set acc_pay='A'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
            cmd.ExecuteNonQuery()
         End If


         ' Same pend reset as DataDelete_ROLL, so the bills the cheque had settled show 'P' again.
         For Rcnt As Integer = 0 To P_Dgv.Rows.Count - 2
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@sp_type", Convert.ToString(P_Dgv.Item("col_sp_type", Rcnt).Value))
            If P_Dgv.Item("col_nw_old", Rcnt).Value = "N" Then
               cmd.CommandText = "update " & TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no="
               cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""
               cmd.ExecuteNonQuery()

            Else
               cmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no="
               cmd.CommandText = cmd.CommandText & "" & Val(P_Dgv.Item("col_xx_ent", Rcnt).Value) & ""

               cmd.ExecuteNonQuery()
            End If
         Next
         cmd.Parameters.Clear()
         'Reverse entries in TranData
         If T_Date <> "CANCEL" Then
            Dim Obj_Da As DataAccess = Nothing
            Obj_Da = New DataAccess
            Dim dt4_Tran As DataTable = Nothing
            Try
               ' Builds a reversal pair dated on the return date, using serials 102 and 103 and
               ' acc_pay 'X'.
               dt4_Tran = Obj_Da.GetSchema(JS_Validation.TABLE_TRANDATA)
               '=====================BANK entery =======================
               Dim dr4 As DataRow
               dr4 = dt4_Tran.NewRow()
               dr4("co_path") = EltaNex.EltaNex.ccc_co_path
               dr4("co_code") = EltaNex.EltaNex.ccc_co_code
               dr4("ent_no") = P_EntNo
               dr4("ent_date") = objAddress.T_RT_DATE 'Rec_Date
               dr4("tr_type") = TABLE_TRTYPE
               dr4("sr_no") = 102
               dr4("ncbill_no") = objAddress.T_NCSRAL_NO
               dr4("tr_code") = objAddress.T_TR_CODE
               dr4("ac_code") = objAddress.T_AC_CODE
               ' The sides are the opposite of those in SaveData_ROLL. For a receipt of 5000,
               ' sr_no 0 held cr 5000, so sr_no 102 gets dr 5000 and sr_no 103 gets cr 5000,
               ' cancelling the original pair. Only "P" counts as a payment here.
               If P_Receipt_Payment = "P" Then
                  dr4("dr_amount") = 0.0
                  dr4("cr_amount") = objAddress.T_REC_AMT
               Else
                  dr4("dr_amount") = objAddress.T_REC_AMT
                  dr4("cr_amount") = 0.0
               End If
               dr4("remark_1") = objAddress.T_REMARK_1
               dr4("remark_2") = objAddress.T_REMARK_2
               dr4("acc_pay") = "X"
               dr4("sp_type") = TABLE_SPTYPE
               dr4("chq_dd_no") = objAddress.T_CHQ_NO
               dr4("cbj") = ""
               dr4("pend") = ""
               dr4("bill_no") = objAddress.T_SRAL_NO
               dr4("chq_sele") = 0
               dr4("cr_amt") = 0
               dr4("db_amt") = 0
               dr4("chq_code") = 0
               dr4("cb_ent") = 0
               dr4("tik_un") = 0
               dt4_Tran.Rows.Add(dr4)

               '=====================CR / PARTY Entery =======================
               dr4 = dt4_Tran.NewRow()
               dr4("co_path") = EltaNex.EltaNex.ccc_co_path
               dr4("co_code") = EltaNex.EltaNex.ccc_co_code
               dr4("ent_no") = P_EntNo
               dr4("ent_date") = objAddress.T_RT_DATE 'Rec_Date
               dr4("tr_type") = TABLE_TRTYPE
               dr4("sr_no") = 103
               dr4("ncbill_no") = objAddress.T_NCSRAL_NO
               dr4("tr_code") = objAddress.T_AC_CODE
               dr4("ac_code") = objAddress.T_TR_CODE
               If P_Receipt_Payment = "P" Then
                  dr4("dr_amount") = objAddress.T_REC_AMT
                  dr4("cr_amount") = 0.0
               Else
                  dr4("dr_amount") = 0.0
                  dr4("cr_amount") = objAddress.T_REC_AMT
               End If
               dr4("remark_1") = objAddress.T_REMARK_1
               dr4("remark_2") = objAddress.T_REMARK_2
               dr4("acc_pay") = "X"
               dr4("sp_type") = TABLE_SPTYPE
               dr4("chq_dd_no") = objAddress.T_CHQ_NO
               dr4("cbj") = ""
               dr4("pend") = ""
               dr4("bill_no") = objAddress.T_SRAL_NO
               dr4("chq_sele") = 0
               dr4("cr_amt") = 0
               dr4("db_amt") = 0
               dr4("chq_code") = 0
               dr4("cb_ent") = 0
               dr4("tik_un") = 0
               dt4_Tran.Rows.Add(dr4)


            Catch ex As Exception
               MsgBox(ex.Message)
               Return 0
            End Try

            'Save data to TranData Table.
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "select * from " & TABLE_TRANDATA & ""
            adapter = New SqlDataAdapter(cmd)
            builder = New SqlCommandBuilder(adapter)
            ' Inserts the two reversal rows through a command builder, in the same way as
            ' SaveFinal_ROLL.
            adapter.Update(dt4_Tran)
         End If

         ' The commit happens only after the deletes, the header and ledger updates, the pend
         ' resets and any reversal rows have all succeeded.
         transaction.Commit()
         Return 1
      Catch ex As Exception
         transaction.Rollback()
         Return 0
      Finally
         If Not myConn_del Is Nothing Then
            myConn_del.Close()
            myConn_del = Nothing
         End If
      End Try
   End Function
End Class
End Namespace
