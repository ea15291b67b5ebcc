' Saves, edits, deletes and reverses cash/bank entries that settle bills. Each entry is stored as
' one header row, one detail row per settled bill line, and balancing ledger rows tagged 1CB.
' GetDataObj loads a header for display. SaveData_ROLL builds the header, detail and ledger rows
' as in-memory DataTables and passes them to SaveFinal_ROLL, which writes them and updates the
' linked bill tables inside a single SQL transaction. DataDelete_ROLL and Cheq_Return_Data each
' open their own transaction to remove or reverse an entry and reopen its bills. SaveData_ROLL
' stores the receipt/payment flag, the entry number and the on-account switch in instance fields,
' which its helpers read later, so they depend on that call order.
Imports System
Imports System.Data
Imports System.Windows.Forms


Imports System.Data.SqlClient


Imports SybeLor
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Utils
Imports Js_DataGridView
Imports EltaNex.EltaNex


Namespace BusinessLogic
''' <summary>
''' Instances keep state between calls. SaveData_ROLL overwrites most of the fields below at its
''' start, and Save_AddLess_Entery_To_Trandata and SaveFinal_ROLL read them afterwards. One instance
''' should therefore run one save at a time, and SaveFinal_ROLL relies on T_Bill_To_OnAccount having
''' been set by a preceding SaveData_ROLL.
''' </summary>
Public Class BLogic_T_Cash_NewMn
    ''' <summary>
    ''' Only GetDataObj uses this instance. The save path creates its own DataAccess for each call.
    ''' </summary>
    Dim Obj_DataAccess As New DataAccess

    ''' <summary>
    ''' "R" makes the save post the party side as a credit, and any other value posts it as a
    ''' payment. Cheq_Return_Data tests for "P" instead, so in that method any value other than "P"
    ''' is treated as a receipt.
    ''' </summary>
    Dim T_Receipt_Payment As String = ""
    Dim T_Old_Acc_Bill As String = ""
    Dim T_New_Acc_Bill As String = ""
    ''' <summary>
    ''' This is "Y" only after an edit changes the bill flag from B to A. In that case
    ''' SaveFinal_ROLL skips both the add/less ledger rows and the detail rows.
    ''' </summary>
    Dim T_Bill_To_OnAccount As String = "N"
    ''' <summary>
    ''' Holds the entry number read back from the header row after numbering.
    ''' Save_AddLess_Entery_To_Trandata stamps it on every add/less ledger row, so it must be set
    ''' before that helper runs.
    ''' </summary>
    Dim T_EntNo As Integer = 0
    ''' <summary>
    ''' Passed on to SaveFinal_ROLL, where any nonzero value stops all ledger rows of this entry
    ''' from being inserted.
    ''' </summary>
    Dim T_Cash_Adjust As Integer = 0

    ''' <summary>
    ''' Used by SaveFinal_ROLL on "O" lines. When it is 0, the previous-path reassignment of sales
    ''' and ledger rows is skipped.
    ''' </summary>
    Dim TT_LastYear_Get_AcCode As Integer = 0

    ''' <summary>
    ''' Nothing in this class assigns this field after its initializer, so the closing-state pass at
    ''' the end of SaveFinal_ROLL always runs.
    ''' </summary>
    Dim TNewForm As String = "Y"

    ''' <summary>
    ''' Party code copied from the header. It is written into the AC_CODE column of every detail
    ''' row.
    ''' </summary>
    Dim TT_Ac_Code As Integer

    ''' <summary>
    ''' Header table. SaveFinal_ROLL also uses it in the adapter's select so the command builder can
    ''' generate the insert or update for the header row.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_CASH_MN"
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_CASH_RPD"

    ''' <summary>
    ''' Tag placed on every ledger row this class writes. The delete statements filter on it, so
    ''' ledger rows of other entry kinds that share the same ent_no are left alone.
    ''' </summary>
    Private Shared ReadOnly TABLE_SPTYPE As String = "1CB"
    Private Shared ReadOnly TABLE_TRTYPE As String = "CB"

    ''' <summary>
    ''' Bill table used for grid lines whose col_nw_old is "O". Lines marked "N" point instead at
    ''' the sales, purchase, mill or job tables.
    ''' </summary>
    Private Shared ReadOnly TABLE_OSBILL As String = "T_OS_BILL"

#Region "GetDataObj"
    ''' <summary>
    ''' Runs the caller's query through DataAccess and copies only the first returned row into an
    ''' Obj_T_Cash_Adjusted_Mn. It returns Nothing when the query finds no rows, so callers must
    ''' test for that before using the result.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Cash_Adjusted_Mn


        Dim Dt_Temp As New DataTable

        Dt_Temp = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim obj As New Obj_T_Cash_Adjusted_Mn


        ' Extra rows beyond the first are ignored, so the query should select a single entry.
        If Dt_Temp.Rows.Count > 0 Then
            obj.T_CO_PATH = Dt_Temp.Rows(0).Item("co_path").ToString
            ' Val reads the leading number and ignores the rest, so a blank cell becomes 0 and
            ' "12A" becomes 12. A database null behaves the same, because ToString gives an empty
            ' string first.
            obj.T_ENT_NO = CInt(Val(Dt_Temp.Rows(0).Item("ent_no").ToString))
            obj.T_SRAL_NO = CInt(Val(Dt_Temp.Rows(0).Item("sral_no").ToString))
            obj.T_CSRAL_NO = Dt_Temp.Rows(0).Item("csral_no").ToString
            obj.T_NCSRAL_NO = Dt_Temp.Rows(0).Item("ncsral_no").ToString
            obj.T_REC_PAY = Dt_Temp.Rows(0).Item("rec_pay").ToString
            obj.T_TR_CODE = CInt(Val(Dt_Temp.Rows(0).Item("tr_code").ToString))
            obj.T_AC_CODE = CInt(Val(Dt_Temp.Rows(0).Item("ac_code").ToString))
            obj.T_REC_DATE = Dt_Temp.Rows(0).Item("rec_date").ToString
            ' REC_AMT, COMMI_PER and COMMI_AMT go through Val without CInt, so their fractional
            ' parts are kept.
            obj.T_REC_AMT = Val(Dt_Temp.Rows(0).Item("rec_amt").ToString)
            obj.T_ACC_BILL = Dt_Temp.Rows(0).Item("acc_bill").ToString
            obj.T_REMARK_1 = Dt_Temp.Rows(0).Item("remark_1").ToString
            obj.T_REMARK_2 = Dt_Temp.Rows(0).Item("remark_2").ToString
            obj.T_CHQ_NO = Dt_Temp.Rows(0).Item("chq_no").ToString
            obj.T_CHQ_DATE = Dt_Temp.Rows(0).Item("chq_date").ToString
            obj.T_CHQ_CODE = CInt(Val(Dt_Temp.Rows(0).Item("chq_code").ToString))
            obj.T_CHQ_STK = Dt_Temp.Rows(0).Item("chq_stk").ToString
            obj.T_SLIP_NO = Dt_Temp.Rows(0).Item("slip_no").ToString
            ' CBool accepts "True", "False" or numeric text only. A blank chq_return value throws
            ' here, and this method does not catch the exception.
            obj.T_CHQ_RETURN = CBool(Dt_Temp.Rows(0).Item("chq_return").ToString)
            obj.T_RT_DATE = Dt_Temp.Rows(0).Item("rt_date").ToString
            obj.T_PEND = Dt_Temp.Rows(0).Item("pend").ToString
            obj.T_INT_BRANCH_NO = Dt_Temp.Rows(0).Item("int_branch_no").ToString
            obj.T_OPEN_CLOSE = Dt_Temp.Rows(0).Item("open_close").ToString
            obj.T_CHQ_PAYNAME = Dt_Temp.Rows(0).Item("CHQ_PAYNAME").ToString
            obj.T_NewCbForm = Dt_Temp.Rows(0).Item("NewCbForm").ToString
            obj.T_Rec_UnPaid = Dt_Temp.Rows(0).Item("Rec_UnPaid").ToString
            obj.T_To_Adjusted_EntNo = Dt_Temp.Rows(0).Item("To_Adjusted_EntNo").ToString
            obj.T_Lock_Entry = Dt_Temp.Rows(0).Item("Lock_Entry").ToString
            obj.T_BRK_CODE = Dt_Temp.Rows(0).Item("brK_code").ToString
            obj.T_COMMI_PER = Val(Dt_Temp.Rows(0).Item("commi_per").ToString)
            obj.T_COMMI_AMT = Val(Dt_Temp.Rows(0).Item("commi_amt").ToString)

            obj.T_EXP_VNO = Dt_Temp.Rows(0).Item("EXP_VNO").ToString
            obj.T_ON_AMOUNT = Dt_Temp.Rows(0).Item("ON_AMOUNT").ToString

            ' Book and party names do not exist in the header table itself. The caller's query
            ' must supply book, ac_name, pbank and BRk_name through joins, or Item throws an
            ' ArgumentException.
            obj.T_BOOK_NAME = Dt_Temp.Rows(0).Item("book").ToString
            obj.T_AC_NAME = Dt_Temp.Rows(0).Item("ac_name").ToString

            obj.T_PARTY_BANK = Dt_Temp.Rows(0).Item("pbank").ToString ' is Not Stored in Database
            obj.T_BRK_NAME = Dt_Temp.Rows(0).Item("BRk_name").ToString ' is Not Stored in Database

        Else
            obj = Nothing
        End If

        Return obj

    End Function
#End Region

#Region "SaveData_ROLL "
    ''' <summary>
    ''' Builds every row for one entry and delegates the database writes to SaveFinal_ROLL. It
    ''' returns -1 when an existing ENT_NO has no header row, 0 when building or saving fails, and 1
    ''' on success. P_BtnClick 2 is the edit path, where old rows are deleted before new ones are
    ''' inserted, and 1 is the new-entry path. p_adls_cd1 to 5 and p_adls_cdBC are ledger codes for
    ''' the add/less columns; codes 6 and 7 come from each grid row.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Cash_Adjusted_Mn, _
                                ByVal P_Dgv As Js1_DataGridView, _
                                ByVal P_Tmp_Data_Table As DataTable, _
                                 ByVal P_BtnClick As Integer, _
                                  ByVal P_Receipt_Payment As String, _
                                  ByVal P_All_Party_True_False As String, _
                                ByVal p_adls_cd1 As Integer, _
                                ByVal p_adls_cd2 As Integer, _
                                ByVal p_adls_cd3 As Integer, _
                                ByVal p_adls_cd4 As Integer, _
                                ByVal p_adls_cd5 As Integer, _
                                ByVal p_adls_cdBC As Integer, _
                                ByVal p_adls_cd6 As Integer, _
                                ByVal p_adls_cd7 As Integer, _
                                ByVal p_old_acc_bill As String, _
                                ByVal P_Cash_Adjust As Integer, _
                                ByVal P_LastYear_Get_AcCode As Integer, _
                                ByVal P_Dgv_RemoveUnadjust As DataGridView) As Integer


        ' Copies the call's settings into fields because the helper and SaveFinal_ROLL read them
        ' rather than taking them as parameters.
        T_Receipt_Payment = P_Receipt_Payment
        T_Old_Acc_Bill = p_old_acc_bill
        T_New_Acc_Bill = objAddress.T_ACC_BILL ' 26.07.2008

        T_Cash_Adjust = P_Cash_Adjust

        TT_LastYear_Get_AcCode = P_LastYear_Get_AcCode

        TT_Ac_Code = objAddress.T_AC_CODE


        ' Resets the flag on every call so that a "Y" from an earlier edit does not carry into
        ' this save.
        T_Bill_To_OnAccount = "N"
        If P_BtnClick = 2 Then

            If T_Old_Acc_Bill = "B" Then
                If T_New_Acc_Bill = "A" Then    ' BILL TO ONACCOUNT DURING EDIT
                    T_Bill_To_OnAccount = "Y"
                End If
            End If
        End If


        Dim Dt_Main_Table As DataTable = Nothing
        Dim Dr_Main_Row As DataRow

        Dim MyDAL As DataAccess = Nothing
        MyDAL = New DataAccess

        Dim N As Integer

        Try


            ' A nonzero ENT_NO means the header already exists. The row is fetched and modified so
            ' the adapter later issues an UPDATE. Zero means a brand-new row is built from the
            ' table schema instead.
            If objAddress.T_ENT_NO <> 0 Then
                Dt_Main_Table = MyDAL.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)

                ' -1 lets the caller tell "entry not found" apart from a save error. Nothing has
                ' been written at this point.
                If Dt_Main_Table Is Nothing OrElse Dt_Main_Table.Rows.Count = 0 Then
                    SaveData_ROLL = -1
                    Exit Function
                End If

                ' assign reference
                Dr_Main_Row = Dt_Main_Table.Rows(0)
            Else
                Dt_Main_Table = MyDAL.GetSchema(TABLE_NAME)
                Dr_Main_Row = Dt_Main_Table.NewRow()
            End If


            Dr_Main_Row.Item("CO_PATH") = ccc_co_path
            Dr_Main_Row.Item("CO_CODE") = ccc_co_code

            Dr_Main_Row.Item("ENT_NO") = objAddress.T_ENT_NO
            Dr_Main_Row.Item("SRAL_NO") = objAddress.T_SRAL_NO
            Dr_Main_Row.Item("CSRAL_NO") = objAddress.T_CSRAL_NO
            Dr_Main_Row.Item("NCSRAL_NO") = objAddress.T_NCSRAL_NO
            Dr_Main_Row.Item("REC_PAY") = objAddress.T_REC_PAY
            Dr_Main_Row.Item("TR_CODE") = objAddress.T_TR_CODE
            Dr_Main_Row.Item("AC_CODE") = objAddress.T_AC_CODE
            Dr_Main_Row.Item("REC_DATE") = objAddress.T_REC_DATE
            Dr_Main_Row.Item("REC_AMT") = objAddress.T_REC_AMT
            Dr_Main_Row.Item("ACC_BILL") = objAddress.T_ACC_BILL
            Dr_Main_Row.Item("REMARK_1") = objAddress.T_REMARK_1

            Dr_Main_Row.Item("REMARK_2") = objAddress.T_REMARK_2
            Dr_Main_Row.Item("CHQ_NO") = objAddress.T_CHQ_NO
            Dr_Main_Row.Item("CHQ_DATE") = objAddress.T_CHQ_DATE
            Dr_Main_Row.Item("CHQ_CODE") = objAddress.T_CHQ_CODE
            Dr_Main_Row.Item("CHQ_STK") = objAddress.T_CHQ_STK
            Dr_Main_Row.Item("SLIP_NO") = objAddress.T_SLIP_NO
            Dr_Main_Row.Item("CHQ_RETURN") = objAddress.T_CHQ_RETURN
            Dr_Main_Row.Item("RT_DATE") = objAddress.T_RT_DATE
            Dr_Main_Row.Item("PEND") = objAddress.T_PEND
            Dr_Main_Row.Item("INT_BRANCH_NO") = objAddress.T_INT_BRANCH_NO
            Dr_Main_Row.Item("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE

            Dr_Main_Row.Item("CHQ_PAYNAME") = objAddress.T_CHQ_PAYNAME
            Dr_Main_Row.Item("NewCbForm") = objAddress.T_NewCbForm
            Dr_Main_Row.Item("Rec_UnPaid") = objAddress.T_Rec_UnPaid
            Dr_Main_Row.Item("To_Adjusted_EntNo") = objAddress.T_To_Adjusted_EntNo
            Dr_Main_Row.Item("Lock_Entry") = objAddress.T_Lock_Entry
            Dr_Main_Row.Item("BRK_CODE") = objAddress.T_BRK_CODE
            Dr_Main_Row.Item("COMMI_PER") = objAddress.T_COMMI_PER
            Dr_Main_Row.Item("COMMI_AMT") = objAddress.T_COMMI_AMT
            Dr_Main_Row.Item("ON_AMOUNT") = objAddress.T_ON_AMOUNT

            Dr_Main_Row.Item("CREATED_BY") = objAddress.T_CREATED_BY
            Dr_Main_Row.Item("MODIFY_BY") = objAddress.T_MODIFY_BY


            ' The time is written only when it is supplied, so an empty string never overwrites a
            ' stored creation time or the column's default.
            If objAddress.T_CREATED_TIME = "" Then
            Else
                Dr_Main_Row.Item("CREATED_TIME") = objAddress.T_CREATED_TIME
            End If


            ' Applies the same rule to the modify time: an empty value leaves the column
            ' untouched.
            If objAddress.T_MODIFY_TIME = "" Then
            Else
                Dr_Main_Row.Item("MODIFY_TIME") = objAddress.T_MODIFY_TIME
            End If

            ' New entries are numbered as GetMaxID's result plus one. For example, if GetMaxID
            ' returns 57, the row gets ENT_NO 58 while objAddress.T_ENT_NO keeps 57. The row is
            ' added to the table only in this branch, because an existing row is already part of
            ' its table.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = MyDAL.GetMaxID(TABLE_NAME, "ENT_NO")
                ' assign the maximum number
                Dr_Main_Row.Item("ENT_NO") = objAddress.T_ENT_NO + 1

                ' add row into table
                Dt_Main_Table.Rows.Add(Dr_Main_Row)
            End If

            ' The number is read back from the row, not from objAddress, so N and T_EntNo hold the
            ' final value (58 in the example above). All detail and ledger rows then share that
            ' value.
            N = Dr_Main_Row.Item("ent_no").ToString
            T_EntNo = Dr_Main_Row.Item("ent_no").ToString

        Catch ex As Exception
            ' Every step before SaveFinal_ROLL only fills in-memory tables, so returning 0 here
            ' leaves the database unchanged.
            MsgBox(ex.Message)
            SaveData_ROLL = 0
            Exit Function

        End Try

        ' for detail table
        Dim Obj_T_Cash_Rpd As New Obj_T_Cash_Rpd
        Dim Dt_Detail_Table As DataTable = Nothing
        Dim Dr_Detail_Row As DataRow

        Try


            For i = 0 To P_Dgv.Rows.Count - 2
                If i = 0 Then
                    Dt_Detail_Table = MyDAL.GetSchema(TABLE_NAME_DTL)
                End If
                Dr_Detail_Row = Dt_Detail_Table.NewRow

                Dr_Detail_Row.Item("CO_PATH") = ccc_co_path
                Dr_Detail_Row.Item("CO_CODE") = ccc_co_code

                Dr_Detail_Row.Item("ENT_NO") = N
                ' NO_SR is the grid index, so detail lines are numbered from 0 in screen order.
                Dr_Detail_Row.Item("NO_SR") = i
                ' Cells read with .Value.ToString must not be Nothing, or a NullReferenceException
                ' is raised. That exception lands in the Catch below and makes the method return
                ' 0.
                Dr_Detail_Row.Item("STATUS") = P_Dgv.Item("col_cp", i).Value.ToString
                Dr_Detail_Row.Item("NEW") = P_Dgv.Item("col_nw_old", i).Value
                Dr_Detail_Row.Item("INVOICE") = P_Dgv.Item("col_invno", i).Value
                Dr_Detail_Row.Item("BILL_DATE") = P_Dgv.Item("col_date", i).Value


                ' Numeric cells pass through Val, so an empty cell is stored as 0 rather than
                ' failing.
                Dr_Detail_Row.Item("BILL_AMT") = Val(P_Dgv.Item("col_invamt", i).Value)
                Dr_Detail_Row.Item("REC_AMT") = Val(P_Dgv.Item("col_part_rec", i).Value)


                Dr_Detail_Row.Item("PART_RECRG") = Val(P_Dgv.Item("col_part_recRg", i).Value)


                Dr_Detail_Row.Item("TDS_AMT") = Val(P_Dgv.Item("col_tds_amt", i).Value)



                Dr_Detail_Row.Item("OUT_AMT") = Val(P_Dgv.Item("col_osamt", i).Value)
                Dr_Detail_Row.Item("ADJUST") = Val(P_Dgv.Item("col_adj", i).Value)
                Dr_Detail_Row.Item("TOT_DISC") = Val(P_Dgv.Item("col_total_Addless", i).Value)
                Dr_Detail_Row.Item("SP_TYPE") = P_Dgv.Item("col_sp_type", i).Value
                Dr_Detail_Row.Item("XX_ENT") = Val(P_Dgv.Item("col_xx_ent", i).Value)
                Dr_Detail_Row.Item("PER_1") = Val(P_Dgv.Item("col_per1", i).Value)
                Dr_Detail_Row.Item("AMT_1") = Val(P_Dgv.Item("col_amt1", i).Value)
                Dr_Detail_Row.Item("PER_2") = Val(P_Dgv.Item("col_per2", i).Value)
                Dr_Detail_Row.Item("AMT_2") = Val(P_Dgv.Item("col_amt2", i).Value)
                Dr_Detail_Row.Item("PER_3") = Val(P_Dgv.Item("col_per3", i).Value)
                Dr_Detail_Row.Item("AMT_3") = Val(P_Dgv.Item("col_amt3", i).Value)
                Dr_Detail_Row.Item("PER_4") = Val(P_Dgv.Item("col_per4", i).Value)
                Dr_Detail_Row.Item("AMT_4") = Val(P_Dgv.Item("col_amt4", i).Value)
                Dr_Detail_Row.Item("PER_5") = Val(P_Dgv.Item("col_per5", i).Value)
                Dr_Detail_Row.Item("AMT_5") = Val(P_Dgv.Item("col_amt5", i).Value)
                Dr_Detail_Row.Item("PER_6") = Val(P_Dgv.Item("col_per6", i).Value)
                Dr_Detail_Row.Item("AMT_6") = Val(P_Dgv.Item("col_amt6", i).Value)
                Dr_Detail_Row.Item("PER_7") = Val(P_Dgv.Item("col_per7", i).Value)
                Dr_Detail_Row.Item("AMT_7") = Val(P_Dgv.Item("col_amt7", i).Value)

                Dr_Detail_Row.Item("ac_adls_code6") = Val(P_Dgv.Item("col_addless6_code", i).Value)
                Dr_Detail_Row.Item("ac_adls_code7") = Val(P_Dgv.Item("col_addless7_code", i).Value)


                Dr_Detail_Row.Item("RG_PEND") = P_Dgv.Item("col_rg_pend", i).Value.ToString
                Dr_Detail_Row.Item("RD_PEND") = P_Dgv.Item("col_rd_pend", i).Value.ToString


                Dr_Detail_Row.Item("RC_REM") = P_Dgv.Item("col_note", i).Value.ToString
                ' SELEC and CloseBill are always stored blank. The grid's close state is written
                ' to the bill tables by SaveFinal_ROLL instead.
                Dr_Detail_Row.Item("SELEC") = ""

                Dr_Detail_Row.Item("PM_1") = P_Dgv.Item("col_pm1", i).Value
                Dr_Detail_Row.Item("PM_2") = P_Dgv.Item("col_pm2", i).Value
                Dr_Detail_Row.Item("PM_3") = P_Dgv.Item("col_pm3", i).Value
                Dr_Detail_Row.Item("PM_4") = P_Dgv.Item("col_pm4", i).Value
                Dr_Detail_Row.Item("PM_5") = P_Dgv.Item("col_pm5", i).Value
                Dr_Detail_Row.Item("PM_6") = P_Dgv.Item("col_pm6", i).Value
                Dr_Detail_Row.Item("PM_7") = P_Dgv.Item("col_pm7", i).Value

                Dr_Detail_Row.Item("Per_BC") = Val(P_Dgv.Item("Col_PerBC", i).Value)
                Dr_Detail_Row.Item("Amt_BC") = Val(P_Dgv.Item("Col_AmtBC", i).Value)

                Dr_Detail_Row.Item("CloseBill") = "" ' 01/01/08
                Dr_Detail_Row.Item("RD_TO_PCS") = Val(P_Dgv.Item("Col_Rd_pcs", i).Value.ToString) ' 29/05/18
                Dr_Detail_Row.Item("RD_TO_QTY") = Val(P_Dgv.Item("Col_Rd_qty", i).Value.ToString) ' 29/05/18
                Dr_Detail_Row.Item("RD_PQ") = P_Dgv.Item("Col_Rd_PQ", i).Value.ToString ' 29/05/18


                Dr_Detail_Row.Item("TAXABLE_AMT") = Val(P_Dgv.Item("col_TaxableAmt", i).Value.ToString)  ' 19/04/2024
                ' Every detail row takes the header's party code, whatever party the bill itself
                ' carries.
                Dr_Detail_Row.Item("AC_CODE") = TT_Ac_Code  ' 10/02/2025
                Dr_Detail_Row.Item("OS_DAYS") = Val(P_Dgv.Item("col_os_days", i).Value.ToString)  ' 10/02/2025

                Dr_Detail_Row.Item("SRAL_NO") = Val(P_Dgv.Item("Col_Sral_no", i).Value.ToString)  ' 20/04/2024


                Dr_Detail_Row.Item("From_Adjusted_EntNo") = Val(P_Dgv.Item("Col_From_Adjusted_EntNo", i).Value.ToString)  ' 26/04/2025
                Dr_Detail_Row.Item("From_Adjusted_SpType") = P_Dgv.Item("Col_From_Adjusted_SpType", i).Value.ToString ' 26/04/2025

                ' add row into table
                Dt_Detail_Table.Rows.Add(Dr_Detail_Row)


            Next

        Catch ex As Exception
            MsgBox(ex.Message)
            SaveData_ROLL = 0
            Exit Function

        End Try

        ' ---------------------------------------------------------------------------------------------------
        ' Insert into Transaction Details
        ' ---------------------------------------------------------------------------------------------------

        Dim Dt_TranData_Table As DataTable = Nothing
        Dim Dr_TranData_Table_Row As DataRow


        Try

            ' Builds the two main ledger rows, with sr_no 0 for the party side and sr_no 1 for the
            ' cash/bank side. Cheq_Return_Data depends on this numbering when it keeps sr_no below
            ' 2.
            Dt_TranData_Table = MyDAL.GetSchema(JS_Validation.TABLE_TRANDATA)
            Dr_TranData_Table_Row = Dt_TranData_Table.NewRow

            ' ---------------------------------------------------------------------------------------------------
            ' Insert the Deposit into the Account Payee
            ' ---------------------------------------------------------------------------------------------------
            Dr_TranData_Table_Row.Item("co_path") = ccc_co_path
            Dr_TranData_Table_Row.Item("co_code") = ccc_co_code

            ' Uses N, the final entry number, so the ledger rows match the header.
            Dr_TranData_Table_Row.Item("ent_no") = N
            Dr_TranData_Table_Row.Item("ent_date") = objAddress.T_REC_DATE
            Dr_TranData_Table_Row.Item("tr_type") = "CB"          ' CASH/BANK VOUCHERS
            Dr_TranData_Table_Row.Item("sr_no") = 0               ' SERAIL NO WITHIN ENTRY
            Dr_TranData_Table_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO ' TRANSSACTION ID
            Dr_TranData_Table_Row.Item("tr_code") = objAddress.T_TR_CODE           ' GROUP LIDGER CODE
            Dr_TranData_Table_Row.Item("ac_code") = objAddress.T_AC_CODE           ' CLIENT LEDGER CODE

            ' For a receipt of 1000, the sr_no 0 row (tr_code = TR_CODE, ac_code = AC_CODE) is
            ' credited 1000. For a payment, the same row is debited 1000.
            If T_Receipt_Payment = "R" Then
                Dr_TranData_Table_Row.Item("dr_amount") = 0
                Dr_TranData_Table_Row.Item("cr_amount") = objAddress.T_REC_AMT
            Else
                Dr_TranData_Table_Row.Item("dr_amount") = objAddress.T_REC_AMT
                Dr_TranData_Table_Row.Item("cr_amount") = 0

            End If

            Dr_TranData_Table_Row.Item("remark_1") = objAddress.T_REMARK_1         ' DESCRIPTION 1
            Dr_TranData_Table_Row.Item("remark_2") = objAddress.T_REMARK_2         ' DESCRIPTION 2


            Dr_TranData_Table_Row.Item("acc_pay") = objAddress.T_ACC_BILL
            Dr_TranData_Table_Row.Item("sp_type") = "1CB"                         ' CB ENTRY INDICATOR
            Dr_TranData_Table_Row.Item("chq_dd_no") = objAddress.T_CHQ_NO          ' CHEQUE NO

            Dr_TranData_Table_Row.Item("cbj") = ""
            Dr_TranData_Table_Row.Item("pend") = ""
            Dr_TranData_Table_Row.Item("bill_no") = objAddress.T_SRAL_NO ' ACCOUNT BILL NO
            Dr_TranData_Table_Row.Item("chq_sele") = 0

            Dr_TranData_Table_Row.Item("cr_amt") = 0                             ' CASH AMOUNT
            Dr_TranData_Table_Row.Item("db_amt") = 0                             ' BANK AMOUNT
            Dr_TranData_Table_Row.Item("chq_code") = 0                           ' CHEQUE CODE
            Dr_TranData_Table_Row.Item("cb_ent") = 0                             ' SAVE VOUCHER NO.

            Dr_TranData_Table_Row.Item("tik_un") = 0


            Dt_TranData_Table.Rows.Add(Dr_TranData_Table_Row)

            ' The second row swaps tr_code and ac_code and takes the opposite side. For the
            ' receipt of 1000 it is debited 1000, so the pair balances.
            Dr_TranData_Table_Row = Dt_TranData_Table.NewRow

            Dr_TranData_Table_Row.Item("co_path") = ccc_co_path
            Dr_TranData_Table_Row.Item("co_code") = ccc_co_code

            Dr_TranData_Table_Row.Item("ent_no") = N
            Dr_TranData_Table_Row.Item("ent_date") = objAddress.T_REC_DATE
            Dr_TranData_Table_Row.Item("tr_type") = "CB"         ' CASH/BANK VOUCHERS
            Dr_TranData_Table_Row.Item("sr_no") = 1              ' SERAIL NO WITHIN ENTRY
            Dr_TranData_Table_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO ' TRANSSACTION ID
            Dr_TranData_Table_Row.Item("tr_code") = objAddress.T_AC_CODE           ' GROUP A/C CODE
            Dr_TranData_Table_Row.Item("ac_code") = objAddress.T_TR_CODE           ' ACCOUNT CODE

            If T_Receipt_Payment = "R" Then
                Dr_TranData_Table_Row.Item("dr_amount") = objAddress.T_REC_AMT
                Dr_TranData_Table_Row.Item("cr_amount") = 0
            Else
                Dr_TranData_Table_Row.Item("dr_amount") = 0
                Dr_TranData_Table_Row.Item("cr_amount") = objAddress.T_REC_AMT

            End If

            Dr_TranData_Table_Row.Item("remark_1") = objAddress.T_REMARK_1         ' DESCRIPTION 1
            Dr_TranData_Table_Row.Item("remark_2") = objAddress.T_REMARK_2         ' DESCRIPTION 2
            Dr_TranData_Table_Row.Item("acc_pay") = objAddress.T_ACC_BILL
            Dr_TranData_Table_Row.Item("sp_type") = "1CB"                          ' CB ENTRY INDICATOR

            Dr_TranData_Table_Row.Item("chq_dd_no") = objAddress.T_CHQ_NO          ' CHQ NUMBER

            Dr_TranData_Table_Row.Item("cbj") = ""
            Dr_TranData_Table_Row.Item("pend") = ""
            Dr_TranData_Table_Row.Item("bill_no") = objAddress.T_SRAL_NO ' ACCOUNT BILL NO
            Dr_TranData_Table_Row.Item("chq_sele") = 0
            Dr_TranData_Table_Row.Item("cr_amt") = 0                             ' CASH AMOUNT
            Dr_TranData_Table_Row.Item("db_amt") = 0                             ' BANK AMOUNT
            Dr_TranData_Table_Row.Item("chq_code") = 0                           ' CHEQUE CODE
            Dr_TranData_Table_Row.Item("cb_ent") = 0                             ' SAVE VOUCHER NO.
            Dr_TranData_Table_Row.Item("tik_un") = 0

            Dt_TranData_Table.Rows.Add(Dr_TranData_Table_Row)
        Catch ex As Exception
            MsgBox(ex.Message)
            SaveData_ROLL = 0
            Exit Function

        End Try


        ' ----------------------------------------------------------------------------------------
        ' Inisert Addless Entery to Trandata
        ' ----------------------------------------------------------------------------------------
        Dim Dt_TranData1_Table As DataTable = Nothing
        Dim Dr_TranData1_Table_Row As DataRow
        ' Add/less rows go into a separate table so SaveFinal_ROLL can leave them out on the
        ' on-account path while still saving the main pair.
        Dt_TranData1_Table = MyDAL.GetSchema(JS_Validation.TABLE_TRANDATA)

        Dim ccc_invoice_no As String = "" ' 02/07/2009
        Dim ccc_rg_pend As String = ""
        Dim ccc_rd_pend As String = ""
        Dim ccc_adls_narr As String = "" ' 28.06.2018

        ' Add/less rows are numbered from sr_no 2 upwards, just after the main pair at 0 and 1.
        Dim nosr As Integer = 2

        Dim ccc_pm_1 As String
        Dim ccc_pm_2 As String
        Dim ccc_pm_3 As String
        Dim ccc_pm_4 As String
        Dim ccc_pm_5 As String
        Dim ccc_pm_6 As String
        Dim ccc_pm_7 As String

        Dim ccc_amt1 As Decimal
        Dim ccc_amt2 As Decimal
        Dim ccc_amt3 As Decimal
        Dim ccc_amt4 As Decimal
        Dim ccc_amt5 As Decimal
        Dim ccc_amt6 As Decimal
        Dim ccc_amt7 As Decimal
        Dim ccc_amtbc As Decimal

        Dim ccc_per1 As Decimal
        Dim ccc_per2 As Decimal
        Dim ccc_per3 As Decimal
        Dim ccc_per4 As Decimal
        Dim ccc_per5 As Decimal
        Dim ccc_per6 As Decimal
        Dim ccc_per7 As Decimal
        Dim ccc_perBC As Decimal


        Dim ccc_adls_code6 As Integer
        Dim ccc_adls_code7 As Integer

        Try

            For I = 0 To P_Dgv.Rows.Count - 2

                ccc_pm_1 = P_Dgv.Item("Col_pm1", I).Value
                ccc_pm_2 = P_Dgv.Item("Col_pm2", I).Value
                ccc_pm_3 = P_Dgv.Item("Col_pm3", I).Value
                ccc_pm_4 = P_Dgv.Item("Col_pm4", I).Value
                ccc_pm_5 = P_Dgv.Item("Col_pm5", I).Value
                ccc_pm_6 = P_Dgv.Item("Col_pm6", I).Value
                ccc_pm_7 = P_Dgv.Item("Col_pm7", I).Value

                ccc_amt1 = Val(P_Dgv.Item("Col_amt1", I).Value)
                ccc_amt2 = Val(P_Dgv.Item("Col_amt2", I).Value)
                ccc_amt3 = Val(P_Dgv.Item("Col_amt3", I).Value)
                ccc_amt4 = Val(P_Dgv.Item("Col_amt4", I).Value)
                ccc_amt5 = Val(P_Dgv.Item("Col_amt5", I).Value)
                ccc_amt6 = Val(P_Dgv.Item("Col_amt6", I).Value)
                ccc_amt7 = Val(P_Dgv.Item("Col_amt7", I).Value)
                ccc_amtbc = Val(P_Dgv.Item("Col_amtBC", I).Value)

                ccc_per1 = Val(P_Dgv.Item("Col_per1", I).Value)
                ccc_per2 = Val(P_Dgv.Item("Col_per2", I).Value)
                ccc_per3 = Val(P_Dgv.Item("Col_per3", I).Value)
                ccc_per4 = Val(P_Dgv.Item("Col_per4", I).Value)
                ccc_per5 = Val(P_Dgv.Item("Col_per5", I).Value)
                ccc_per6 = Val(P_Dgv.Item("Col_per6", I).Value)
                ccc_per7 = Val(P_Dgv.Item("Col_per7", I).Value)
                ccc_perBC = Val(P_Dgv.Item("Col_perBC", I).Value)

                ccc_invoice_no = P_Dgv.Item("col_invno", I).Value.ToString

                ccc_rg_pend = P_Dgv.Item("col_rg_pend", I).Value.ToString
                ccc_rd_pend = P_Dgv.Item("col_rd_pend", I).Value.ToString
                ccc_adls_narr = P_Dgv.Item("col_note", I).Value.ToString

                ccc_adls_code6 = Val(P_Dgv.Item("col_addless6_code", I).Value)
                ' An empty or zero code in the sixth add/less column falls back to ledger code 11.
                ' The seventh column has no fallback, so its rows carry code 0 when the cell is
                ' empty.
                If ccc_adls_code6 = 0 Then
                    ccc_adls_code6 = 11
                End If

                ccc_adls_code7 = Val(P_Dgv.Item("col_addless7_code", I).Value)
                ' ---------------------------------------------------------------------------------------------------
                ' Insert TDS 
                ' ---------------------------------------------------------------------------------------------------

                Call Save_AddLess_Entery_To_Trandata(ccc_amt1, ccc_pm_1, nosr, p_adls_cd1, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_per1)
                ' Each call uses two sr_no values, P_NoSr and P_NoSr+1, which is why the offsets
                ' step by 2. The eight calls for one grid row cover nosr to nosr+15.
                Call Save_AddLess_Entery_To_Trandata(ccc_amt2, ccc_pm_2, nosr + 2, p_adls_cd2, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_per2)

                ' ---------------------------------------------------------------------------------------------------
                ' Insert External0
                ' ---------------------------------------------------------------------------------------------------
                Call Save_AddLess_Entery_To_Trandata(ccc_amt3, ccc_pm_3, nosr + 4, p_adls_cd3, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_per3)

                ' ---------------------------------------------------------------------------------------------------
                ' Insert External1
                ' ---------------------------------------------------------------------------------------------------
                Call Save_AddLess_Entery_To_Trandata(ccc_amt4, ccc_pm_4, nosr + 6, p_adls_cd4, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_per4)

                ' ---------------------------------------------------------------------------------------------------
                ' Insert External2
                ' ---------------------------------------------------------------------------------------------------
                Call Save_AddLess_Entery_To_Trandata(ccc_amt5, ccc_pm_5, nosr + 8, p_adls_cd5, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_per5)

                ' ---------------------------------------------------------------------------------------------------
                ' Insert External3
                ' ---------------------------------------------------------------------------------------------------
                Call Save_AddLess_Entery_To_Trandata(ccc_amt6, ccc_pm_6, nosr + 10, ccc_adls_code6, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_per6)

                ' ---------------------------------------------------------------------------------------------------
                ' Insert External4
                ' ---------------------------------------------------------------------------------------------------
                Call Save_AddLess_Entery_To_Trandata(ccc_amt7, ccc_pm_7, nosr + 12, ccc_adls_code7, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_per7)

                ' ---------------------------------------------------------------------------------------------------
                ' Insert BangaloreCharge
                ' ---------------------------------------------------------------------------------------------------
                Call Save_AddLess_Entery_To_Trandata(ccc_amtbc, "-", nosr + 14, p_adls_cdBC, Dt_TranData1_Table, objAddress, ccc_invoice_no, ccc_perBC)

                ' Advancing by 18 leaves two unused numbers after each grid row. Row 0 uses 2 to
                ' 17, row 1 starts at 20 and uses 20 to 35, and so on, so the numbers stay unique
                ' within the entry.
                nosr = nosr + 18


            Next I

        Catch ex As Exception
            MsgBox(ex.Message)
            SaveData_ROLL = 0
            Exit Function

        End Try


        ' SaveFinal_ROLL reports failure only through this ByRef flag. It is converted here into 0
        ' for a rolled-back save and 1 for a committed one.
        Dim p_HasError As Boolean = False
        SaveFinal_ROLL(Dt_Main_Table, _
                  Dt_Detail_Table, _
                  Dt_TranData_Table, _
                   Dt_TranData1_Table, _
                   P_Dgv, _
                  N, P_BtnClick, p_HasError, _
                  P_Receipt_Payment, P_All_Party_True_False, objAddress.T_AC_CODE, T_Cash_Adjust, Me.TT_LastYear_Get_AcCode, P_Dgv_RemoveUnadjust)

        If p_HasError = True Then
            SaveData_ROLL = 0
        Else
            SaveData_ROLL = 1
        End If

    End Function

    ''' <summary>
    ''' Adds one balancing pair of ledger rows for a single add/less amount. The direction comes
    ''' from three things: receipt or payment, the "+" or other sign marker, and the amount's own
    ''' sign. A zero amount adds nothing. The parameters are late-bound Objects, so the comparisons
    ''' and arithmetic are resolved at run time.
    ''' </summary>
    Private Sub Save_AddLess_Entery_To_Trandata(ByRef P_Amount As Object, _
                                                ByRef P_Plus_Min As Object, _
                                                ByRef P_NoSr As Object, _
                                                ByRef P_Ac_Code As Object, _
                                                ByRef P_Dt_TranData1_Table As Object, _
                                                ByRef P_objAddress As Object, _
                                                ByRef P_InvoiceNo As Object, _
                                                ByRef P_Per_Tag As Object)

        ' 25.02.2009  ' 23.11.2011
        ' ---------------------------------------------------------------------------------------------------

        ' IF TDS Amount is Zero Then Return
        ' ---------------------------------------------------------------------------------------------------
        If P_Amount = 0 Then Exit Sub

        ' For a receipt with "+", 50 gives Dr 50 and Cr 0, while -30 gives Dr 0 and Cr 30. Any
        ' marker other than "+" swaps those, and a payment swaps them again. The BC call always
        ' passes "-".
        Dim TDSAnyLiabPer_Dr As Decimal
        Dim TDSAnyLiabPer_Cr As Decimal

        Dim Dr_TranData1_Table_Row As DataRow

        If T_Receipt_Payment = "R" Then
            If P_Plus_Min = "+" Then
                TDSAnyLiabPer_Dr = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
                TDSAnyLiabPer_Cr = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
            Else
                TDSAnyLiabPer_Dr = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
                TDSAnyLiabPer_Cr = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
            End If
        Else
            If P_Plus_Min = "+" Then
                TDSAnyLiabPer_Dr = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))
                TDSAnyLiabPer_Cr = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)

            Else
                TDSAnyLiabPer_Dr = IIf(P_Amount >= 0, Math.Abs(P_Amount), 0)
                TDSAnyLiabPer_Cr = IIf(P_Amount >= 0, 0, Math.Abs(P_Amount))

            End If
        End If

        ' The first row puts the add/less ledger code in tr_code and the party in ac_code.
        Dr_TranData1_Table_Row = P_Dt_TranData1_Table.NewRow

        ' ---------------------------------------------------------------------------------------------------
        ' TDS Entery
        ' ---------------------------------------------------------------------------------------------------
        Dr_TranData1_Table_Row.Item("co_path") = ccc_co_path
        Dr_TranData1_Table_Row.Item("co_code") = ccc_co_code

        ' This reads the field set by SaveData_ROLL, not a parameter, so calling the helper before
        ' the header is numbered would stamp a stale entry number.
        Dr_TranData1_Table_Row.Item("ent_no") = T_EntNo
        Dr_TranData1_Table_Row.Item("ent_date") = P_objAddress.T_REC_DATE
        Dr_TranData1_Table_Row.Item("tr_type") = "CB"          ' CASH/BANK VOUCHERS
        Dr_TranData1_Table_Row.Item("sr_no") = P_NoSr          ' SERAIL NO WITHIN ENTRY
        Dr_TranData1_Table_Row.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO ' TRANSSACTION ID
        Dr_TranData1_Table_Row.Item("tr_code") = P_Ac_Code             ' GROUP LIDGER CODE   
        Dr_TranData1_Table_Row.Item("ac_code") = P_objAddress.T_AC_CODE           ' CLIENT LEDGER CODE

        Dr_TranData1_Table_Row.Item("dr_amount") = TDSAnyLiabPer_Dr
        Dr_TranData1_Table_Row.Item("cr_amount") = TDSAnyLiabPer_Cr

        ' The description is the invoice number, two spaces, then the percentage when it is
        ' nonzero. Invoice A101 at 2 per cent gives "A101  2%", and at 0 per cent gives "A101  ".
        Dr_TranData1_Table_Row.Item("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString & "%", "") 'DESCRIPTION 1

        Dr_TranData1_Table_Row.Item("remark_2") = ""  ' DESCRIPTION 2

        Dr_TranData1_Table_Row.Item("sp_type") = "1CB"                         ' CB ENTRY INDICATOR
        Dr_TranData1_Table_Row.Item("cbj") = ""
        Dr_TranData1_Table_Row.Item("pend") = ""
        Dr_TranData1_Table_Row.Item("bill_no") = 0              ' ACCOUNT BILL NO
        Dr_TranData1_Table_Row.Item("chq_sele") = 0
        Dr_TranData1_Table_Row.Item("cr_amt") = 0                             ' CASH AMOUNT
        Dr_TranData1_Table_Row.Item("db_amt") = 0                             ' BANK AMOUNT
        Dr_TranData1_Table_Row.Item("chq_code") = 0                           ' CHEQUE CODE
        ' cb_ent is 2 on add/less rows and 0 on the main pair, which keeps the two kinds of row
        ' distinguishable within one entry.
        Dr_TranData1_Table_Row.Item("cb_ent") = 2                             ' CASH/BANK VOUCHER NO.

        Dr_TranData1_Table_Row.Item("tik_un") = 0

        ' add row into table
        P_Dt_TranData1_Table.Rows.Add(Dr_TranData1_Table_Row)

        ' ---------------------------------------------------------------------------------------------------
        ' Other Side A/c TDS Entery 
        ' ---------------------------------------------------------------------------------------------------
        Dr_TranData1_Table_Row = P_Dt_TranData1_Table.NewRow

        ' The second row swaps the codes and the debit/credit amounts. Continuing the receipt
        ' example, Dr 50 on the first row becomes Cr 50 here, so each pair nets to zero.
        Dr_TranData1_Table_Row.Item("co_path") = ccc_co_path
        Dr_TranData1_Table_Row.Item("co_code") = ccc_co_code

        Dr_TranData1_Table_Row.Item("ent_no") = T_EntNo
        Dr_TranData1_Table_Row.Item("ent_date") = P_objAddress.T_REC_DATE
        Dr_TranData1_Table_Row.Item("tr_type") = "CB"            ' CASH/BANK VOUCHERS
        Dr_TranData1_Table_Row.Item("sr_no") = P_NoSr + 1        ' SERAIL NO WITHIN ENTRY
        Dr_TranData1_Table_Row.Item("ncbill_no") = P_objAddress.T_NCSRAL_NO ' TRANSSACTION ID
        Dr_TranData1_Table_Row.Item("tr_code") = P_objAddress.T_AC_CODE             ' GROUP LIDGER CODE
        Dr_TranData1_Table_Row.Item("ac_code") = P_Ac_Code       ' CLIENT LEDGER CODE

        Dr_TranData1_Table_Row.Item("dr_amount") = TDSAnyLiabPer_Cr      ' DEBIT AMOUNT
        Dr_TranData1_Table_Row.Item("cr_amount") = TDSAnyLiabPer_Dr      ' CREDIT AMOUNT
        Dr_TranData1_Table_Row.Item("remark_1") = P_InvoiceNo + "  " + IIf(P_Per_Tag <> 0, P_Per_Tag.ToString & "%", "") 'DESCRIPTION 1

        Dr_TranData1_Table_Row.Item("remark_2") = ""  ' DESCRIPTION 2

        Dr_TranData1_Table_Row.Item("sp_type") = "1CB"                         ' CB ENTRY INDICATOR

        Dr_TranData1_Table_Row.Item("cbj") = ""
        Dr_TranData1_Table_Row.Item("pend") = ""
        Dr_TranData1_Table_Row.Item("bill_no") = 0              ' ACCOUNT BILL NO
        Dr_TranData1_Table_Row.Item("chq_sele") = 0
        Dr_TranData1_Table_Row.Item("cr_amt") = 0                             ' CASH AMOUNT
        Dr_TranData1_Table_Row.Item("db_amt") = 0                             ' BANK AMOUNT
        Dr_TranData1_Table_Row.Item("chq_code") = 0                           ' CHEQUE CODE
        Dr_TranData1_Table_Row.Item("cb_ent") = 2                             ' CASH/BANK VOUCHER NO.
        Dr_TranData1_Table_Row.Item("tik_un") = 0

        ' add row into table
        P_Dt_TranData1_Table.Rows.Add(Dr_TranData1_Table_Row)

    End Sub
#End Region

#Region "SaveFinal_ROLL  "
    ''' <summary>
    ''' Writes the rows prepared by SaveData_ROLL and updates every bill the entry touches, all on
    ''' one connection and one transaction. Any exception rolls everything back, sets p_HasError and
    ''' shows the message. The parameters are untyped, so grid cells and tables are accessed
    ''' late-bound.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, _
                            ByVal P_Dt_Detail_Table, _
                            ByVal P_Dt_TranData_Table, _
                            ByVal P_Dt_TranData1_Table, _
                           ByVal P_Dgv, _
                            ByVal P_EntNo, _
                            ByVal P_BtnClick, _
                            ByRef p_HasError, _
                            ByVal P_Receipt_Payment, _
                            ByVal P_All_Party_True_False, _
                            ByVal P_Ac_Code, ByVal P_Cash_Adjust, ByVal P_LastYear_Get_AcCode, _
                            ByVal P_Dgv_RemoveUnadjust)

        Dim SSQL As String = EltaNex.EltaNex.All_sSQL_Strg
        Dim Conn As New SqlConnection(SSQL)
        Dim Da As New SqlDataAdapter
        Dim Cb As New SqlCommandBuilder
        Dim Trans As SqlTransaction

        Dim cmd As SqlCommand = Conn.CreateCommand()

        ' The connection is opened and the transaction begun before the Try, so a failure to
        ' connect reaches the caller directly and p_HasError is not set.
        Conn.Open()
        Trans = Conn.BeginTransaction()
        Try
            ' A single command object carries the transaction. It is reused for every statement
            ' and for each adapter's select below.
            cmd.Transaction = Trans


            cmd.CommandType = CommandType.Text
            ' Each adapter is rebuilt with a "select *" on the target table so that
            ' SqlCommandBuilder can derive the insert or update commands for that table's rows.
            cmd.CommandText = "select * from " & TABLE_NAME & ""
            Da = New SqlDataAdapter(cmd)
            Cb = New SqlCommandBuilder(Da)

            ' Us no.4
            Da.Update(P_Dt_Main_Table)

            ' On an edit, the old 1CB ledger rows are deleted before any are re-inserted. If the
            ' delete ran afterwards, its ent_no and sp_type filter would also remove the new rows.
            If P_BtnClick = 2 Then
                cmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type = '" & TABLE_SPTYPE & "'"
                cmd.ExecuteNonQuery()

            End If


            ' A nonzero cash-adjust value writes no ledger rows at all. On an edit, the old ones
            ' have still been deleted above.
            If P_Cash_Adjust = 0 Then


                cmd.CommandType = CommandType.Text
                cmd.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
                Da = New SqlDataAdapter(cmd)
                Cb = New SqlCommandBuilder(Da)

                ' Us no.4
                Da.Update(P_Dt_TranData_Table)



                ' When an edit turns a bill entry into an on-account entry, only the main pair is
                ' written and the add/less rows are dropped.
                If T_Bill_To_OnAccount = "N" Then
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
                    Da = New SqlDataAdapter(cmd)
                    Cb = New SqlCommandBuilder(Da)

                    ' Us no.4
                    Da.Update(P_Dt_TranData1_Table)

                End If

            End If



            ' On an edit, old detail rows are cleared before the new set is added, for the same
            ' ordering reason as the ledger delete.
            If P_BtnClick = 2 Then
                cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                cmd.ExecuteNonQuery()
            End If

            ' On the on-account path, detail rows are deleted on edit but not re-inserted, so the
            ' entry is left without detail lines.
            If T_Bill_To_OnAccount = "N" Then

                ' Us no.3
                ' ---------------------------------------------------------------------------------------------------
                ' Detail_Postinfg
                ' ---------------------------------------------------------------------------------------------------
                If P_Dt_Detail_Table IsNot Nothing Then ' 27.08.2018

                    cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
                    Da = New SqlDataAdapter(cmd)
                    Cb = New SqlCommandBuilder(Da)

                    ' Us no.4
                    Da.Update(P_Dt_Detail_Table)
                End If
            End If
            ' ----------------------------------------------------------------------------------------------------------------------------------------
            ' Save_Roll 14-03-2023
            ' ----------------------------------------------------------------------------------------------------------------------------------------


            If P_BtnClick = 1 Then
                ' Only a new receipt with the all-party flag "T" reassigns the settled bills to
                ' this entry's party.
                If P_Receipt_Payment = "R" And P_All_Party_True_False = "T" Then

                    Dim T_Tr_Code As String = ""
                    Dim Ncbill_Amount As Decimal = 0
                    Dim Ncbill_Dt As String = ""
                    Dim Ncbill_Date As String = ""

                    Dim T_To_TrCode As Integer = 0

                    For l = 0 To P_Dgv.Rows.Count - 2

                        If P_Dgv.Item("col_nw_old", l).Value = "N" Then

                            ' For a current-year bill, the sales row is moved to the new party.
                            ' Its ledger pair is then updated by sr_no, with the party in ac_code
                            ' on row 0 and in tr_code on row 1, mirroring how pairs are built in
                            ' this class.
                            cmd.CommandText = "update T_sales set ac_code = " & P_Ac_Code & " where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", l).Value) & ""
                            cmd.ExecuteNonQuery()

                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", l).Value & "")
                            cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set ac_code = " & P_Ac_Code & " where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", l).Value) & ""
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set tr_code = " & P_Ac_Code & " where " & ccc_co_query & " and sp_type=@sp_type and sr_no=1 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", l).Value) & ""
                            cmd.ExecuteNonQuery()

                        End If

                        If P_Dgv.Item("col_nw_old", l).Value = "O" Then

                            ' Previous-path bills are reassigned only when a last-year party code
                            ' was supplied.
                            If P_LastYear_Get_AcCode <> 0 Then

                                T_Tr_Code = P_Dgv.Item("col_invno", l).Value.ToString().Trim()
                                Ncbill_Date = P_Dgv.Item("col_billdate", l).Value.ToString().Trim()
                                Ncbill_Amount = P_Dgv.Item("col_invamt", l).Value.ToString().Trim()
                                T_To_TrCode = P_Dgv.Item("Col_Tr_Code", l).Value.ToString().Trim()

                                Ncbill_Dt = ""

                                ' Reorders a ten-character day-month-year string into
                                ' year-month-day, so "dd-mm-yyyy" becomes "yyyy-mm-dd". A shorter
                                ' string throws, and the whole save rolls back.
                                Ncbill_Dt = Ncbill_Date.ToString.Substring(6, 4) + "-" + Ncbill_Date.ToString.Substring(3, 2) + "-" + Ncbill_Date.ToString.Substring(0, 2)

                                cmd.CommandText = "update T_os_bill set ac_code = " & P_Ac_Code & " where " & ccc_co_query & " and spo='S' and ent_no = " & Val(P_Dgv.Item("col_xx_ent", l).Value) & ""
                                cmd.ExecuteNonQuery()

                                cmd.Parameters.Clear()
                                ' These rows are matched under ccc_co_old_path by bill number,
                                ' date and ledger code, not by entry number.
                                cmd.Parameters.AddWithValue("@co_path", ccc_co_old_path & "")
                                cmd.Parameters.AddWithValue("@ncbill_no", T_Tr_Code)
                                cmd.Parameters.AddWithValue("@bill_date", Ncbill_Dt)

                                cmd.CommandText = "update T_sales set ac_code = " & P_LastYear_Get_AcCode & " where co_path=@co_path and ncbill_no=@ncbill_no and bill_Date=@bill_date and tr_code=" & T_To_TrCode & ""
                                cmd.ExecuteNonQuery()
                                ' Ledger rows are found by ent_date equal to the bill date, and
                                ' the pair is again split by sr_no, with row 0 matched on tr_code
                                ' and row 1 on ac_code.
                                cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set ac_code = " & P_LastYear_Get_AcCode & " where co_path=@co_path and sp_type='1SL' and sr_no=0 and ncbill_no=@ncbill_no and ent_date=@bill_date and tr_code=" & T_To_TrCode & ""
                                cmd.ExecuteNonQuery()
                                cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set tr_code = " & P_LastYear_Get_AcCode & " where co_path=@co_path and sp_type='1SL' and sr_no=1 and ncbill_no=@ncbill_no and ent_date=@bill_date and ac_code=" & T_To_TrCode & ""
                                cmd.ExecuteNonQuery()

                            End If

                        End If

                    Next

                End If

                ' =========================================================================
                ' 18/08/2023 
                ' =========================================================================
                For y = 0 To P_Dgv_RemoveUnadjust.Rows.Count - 2

                    ' Entries the user removed from the adjustment list are released according to
                    ' their type. 1CB is also unlocked, and 1UNLST goes back to status 'P'. Any
                    ' other type is left as it is. This pass runs on new saves only.
                    If P_Dgv_RemoveUnadjust.Item("Unadjust_sp_type", y).Value.ToString() = "1CB" Then

                        cmd.CommandText = "update T_CASH_MN  set to_adjusted_Entno=0,LOCK_ENTRY='' where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv_RemoveUnadjust.Item("Unadjust_XX_Entno", y).Value) & ""
                        cmd.ExecuteNonQuery()


                    ElseIf P_Dgv_RemoveUnadjust.Item("Unadjust_sp_type", y).Value.ToString() = "1JVGST" Then

                        cmd.CommandText = "update T_JV_GST set to_adjusted_Entno=0 where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv_RemoveUnadjust.Item("Unadjust_XX_Entno", y).Value) & ""
                        cmd.ExecuteNonQuery()


                    ElseIf P_Dgv_RemoveUnadjust.Item("Unadjust_sp_type", y).Value.ToString() = "1UNLST" Then

                        cmd.CommandText = "update T_UNADJUST set to_adjusted_Entno=0,status='P' where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv_RemoveUnadjust.Item("Unadjust_XX_Entno", y).Value) & ""
                        cmd.ExecuteNonQuery()


                    End If

                Next

            End If


            ' Holds the table name chosen from the bill type for the open_close update.
            Dim N As String = ""

            For k = 0 To P_Dgv.Rows.Count - 2

                If P_Dgv.Item("col_nw_old", k).Value = "N" Then
                    ' Lines typed "X" skip the open_close update but still get their pend flag
                    ' set.
                    If P_Dgv.Item("col_sp_type", k).Value <> "X" Then
                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1SL" Then
                            N = "T_SALES"
                        End If

                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1PU" Then
                            N = "T_PURCHASE"
                        End If
                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1JB" Then
                            N = "I_MILL_GP"
                        End If
                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1WK" Then
                            N = "I_JOB_RECEIPT"
                        End If

                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@close_bill", P_Dgv.Item("Col_CloseBill", k).Value & "")
                        cmd.CommandText = "Update " & N & " set open_close = @close_bill where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""
                        cmd.ExecuteNonQuery()

                    End If

                    ' Copies the grid's col_cp value into pend on the bill's sr_no 0 ledger row.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@pend", P_Dgv.Item("col_cp", k).Value & "")
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", k).Value & "")
                    cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend=@pend where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""
                    cmd.ExecuteNonQuery()


                ElseIf P_Dgv.Item("col_nw_old", k).Value = "O" Then

                    ' Previous-path bills get their close state in the bill table instead of a
                    ' sales or purchase table.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@close_bill", P_Dgv.Item("Col_CloseBill", k).Value & "")
                    cmd.CommandText = "update " & TABLE_OSBILL & "     set open_close = @close_bill          where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""

                    cmd.ExecuteNonQuery()


                End If


                ' This runs after the col_cp update above, so for "N" lines the pend value finally
                ' left on the sr_no 0 ledger row is 'P'.
                If P_Dgv.Item("col_nw_old", k).Value = "N" Then

                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", k).Value & "")
                    cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""
                    cmd.ExecuteNonQuery()

                ElseIf P_Dgv.Item("col_nw_old", k).Value = "O" Then

                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", k).Value & "")
                    cmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P'   where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""
                    cmd.ExecuteNonQuery()

                End If


                '==========================================================  31/05/18

                'Deallocate Purchase Entry
                If P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value <> 0 Then

                    ' When a line was paid from an earlier entry, that source is marked as used. A
                    ' 1CB source gets this entry number and a lock, 1JVGST gets the number, and
                    ' 1UNLST gets status 'C'. 1PU, 1SL and 1LAST sources are closed.
                    ' DataDelete_ROLL undoes the first four types.
                    If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1CB" Then

                        cmd.CommandText = "update T_CASH_MN  set to_adjusted_Entno=" & P_EntNo & ",LOCK_ENTRY='YES' where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()

                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1JVGST" Then

                        cmd.CommandText = "update T_JV_GST   set to_adjusted_Entno=" & P_EntNo & " where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()
                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1UNLST" Then

                        cmd.CommandText = "update T_UNADJUST set status='C',to_adjusted_Entno=" & P_EntNo & " where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()

                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1PU" Then

                        cmd.CommandText = "update T_PURCHASE set OPEN_CLOSE='C' where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()

                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1SL" Then

                        cmd.CommandText = "update T_SALES set OPEN_CLOSE='C' where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()

                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1LAST" Then

                        cmd.CommandText = "update T_OS_BILL set OPEN_CLOSE='C' where " & ccc_co_query & _
                                        " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()
                    End If

                End If

                cmd.ExecuteNonQuery()


                '============================================================================================

                If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim <> "1UNLST" Then

                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", k).Value & "")
                    ' Marks the source entry's ledger rows with ACC_PAY 'X' for every type except
                    ' 1UNLST. DataDelete_ROLL sets them back to 'A'.
                    cmd.CommandText = "update T_TRANDATA set ACC_PAY='X' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & " AND SP_TYPE=@sp_type"
                    cmd.ExecuteNonQuery()
                End If

            Next

            ' =========================================================================


            If TNewForm = "Y" Then

                ' A second pass writes the close state again, this time only for lines whose
                ' Col_CloseBill is "C" or "P".
                Dim T_Table_Name As String = ""

                For l = 0 To P_Dgv.Rows.Count - 2

                    If P_Dgv.Item("Col_CloseBill", l).Value.ToString() = "C" Or P_Dgv.Item("Col_CloseBill", l).Value.ToString() = "P" Then


                        If P_Dgv.Item("col_nw_old", l).Value = "N" Then

                            If P_Dgv.Item("col_sp_type", l).Value.ToString.Trim = "1SL" Then
                                T_Table_Name = "T_SALES"
                            End If

                            If P_Dgv.Item("col_sp_type", l).Value.ToString.Trim = "1PU" Then
                                T_Table_Name = "T_PURCHASE"
                            End If
                            If P_Dgv.Item("col_sp_type", l).Value.ToString.Trim = "1JB" Then
                                T_Table_Name = "I_MILL_GP"
                            End If

                            If P_Dgv.Item("col_sp_type", l).Value.ToString.Trim = "1WK" Then
                                T_Table_Name = "I_JOB_RECEIPT"
                            End If


                            ' The close value is placed in the SQL text directly, so it must not
                            ' contain a quote.
                            cmd.CommandText = "Update " & T_Table_Name & " set open_close = '" & P_Dgv.Item("Col_CloseBill", l).Value & "' where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", l).Value) & ""
                            cmd.ExecuteNonQuery()


                        ElseIf P_Dgv.Item("col_nw_old", l).Value = "O" Then

                            cmd.CommandText = "update T_OS_BILL set open_close = '" & P_Dgv.Item("Col_CloseBill", l).Value & "'          where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", l).Value) & ""

                            cmd.ExecuteNonQuery()

                        End If

                    End If

                Next


            End If


            ' Commit is reached only if every statement above succeeded. Until then, no change is
            ' visible to other connections.
            Trans.Commit()

        Catch ex As Exception
            ' Rolls back the header, detail, ledger and bill updates together, so a failed save
            ' leaves no partial entry.
            Trans.Rollback()

            p_HasError = True

            MsgBox(ex.Message)
        Finally
            ' Closes the connection whether the save committed or not.
            If Conn IsNot Nothing Then
                Conn.Close()
                Conn = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "DataDelete_ROLL "
    ''' <summary>
    ''' Deletes one entry and undoes its effects on the bills and adjusted entries, all in one
    ''' transaction. It returns 1 when committed and 0 when rolled back, and it shows no message on
    ''' failure.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Integer, _
                                       ByVal P_Dgv As Js1_DataGridView, _
                                       ByVal P_Receipt_Payment As String) As Integer
        T_Receipt_Payment = P_Receipt_Payment

        Dim SSQL As String = EltaNex.EltaNex.All_sSQL_Strg
        Dim Conn As New SqlConnection(SSQL)
        Dim Da As New SqlDataAdapter
        Dim Cb As New SqlCommandBuilder
        Dim Trans As SqlTransaction

        Dim cmd As SqlCommand = Conn.CreateCommand()
        ' -------------------------------------------------------------------------------------
        ' Call Connection
        ' -------------------------------------------------------------------------------------
        Conn.Open()
        Trans = Conn.BeginTransaction()
        Try
            cmd.Transaction = Trans
            Dim Cash_Adjust As Integer


            ' Detail rows, then the entry's 1CB ledger rows, then the header are removed. Ledger
            ' rows of other types with the same ent_no survive because of the sp_type filter.
            cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            cmd.ExecuteNonQuery()


            cmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
            cmd.ExecuteNonQuery()


            cmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            cmd.ExecuteNonQuery()

            Dim Strr As String
            ' Records whether the current line released a source entry. The ACC_PAY reset below
            ' then runs only for those lines.
            Cash_Adjust = 0
            Dim N As String = ""

            For k = 0 To P_Dgv.Rows.Count - 2
                Strr = P_Dgv.Item("col_sp_type", k).Value.ToString.Trim
                ' Lines with no adjusted entry number skip the release step, but their pending flag
                ' and close state are still reset below.
                If Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) = 0 Then
                Else
                    ' Each release reverses what SaveFinal_ROLL set. 1CB is unlocked and cleared,
                    ' 1JVGST is cleared, and 1UNLST goes back to status 'P'.
                    If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1CB" Then
                        cmd.CommandText = "update T_CASH_MN  set to_adjusted_Entno=0,LOCK_ENTRY='' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()
                        Cash_Adjust = 1
                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1JVGST" Then

                        cmd.CommandText = "update T_JV_GST   set to_adjusted_Entno=0 where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()
                        Cash_Adjust = 1
                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1UNLST" Then

                        cmd.CommandText = "update T_UNADJUST set status='P',to_adjusted_Entno=0 where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                        cmd.ExecuteNonQuery()

                    ElseIf P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1PU" Then

                        ' A purchase source is reopened only when the line's col_nw_old is blank.
                        If P_Dgv.Item("col_nw_old", k).Value.ToString.Trim = "" Then
                            cmd.CommandText = "update T_PURCHASE set OPEN_CLOSE='P' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & ""
                            cmd.ExecuteNonQuery()
                            Cash_Adjust = 1
                        End If

                    End If


                    ' Restores ACC_PAY 'A' on the released source's ledger rows. 1UNLST never sets
                    ' the flag, so its ledger rows are not touched here.
                    If Cash_Adjust = 1 Then
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", k).Value & "")
                        cmd.CommandText = "update T_TRANDATA set ACC_PAY='A' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_From_Adjusted_EntNo", k).Value) & " AND SP_TYPE=@sp_type"
                        cmd.ExecuteNonQuery()
                        ' Reset after each use so one line's release cannot trigger the ACC_PAY
                        ' update on the next line.
                        Cash_Adjust = 0

                    End If

                End If

                Strr = P_Dgv.Item("col_nw_old", k).Value.ToString.Trim
                ' Puts pend back to 'P' on each settled bill, using the same table choice as the
                ' save path.
                If P_Dgv.Item("col_nw_old", k).Value = "N" Then
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", k).Value & "")
                    cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""
                    cmd.ExecuteNonQuery()

                ElseIf P_Dgv.Item("col_nw_old", k).Value = "O" Then
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", k).Value & "")
                    cmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P'   where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""
                    cmd.ExecuteNonQuery()

                End If

                ' Only bills that this entry closed are reopened to 'P'. Lines marked "P" or blank
                ' are left as they are.
                If P_Dgv.Item("Col_CloseBill", k).Value.ToString = "C" Then
                    If P_Dgv.Item("col_nw_old", k).Value = "N" Then
                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1SL" Then
                            N = "T_SALES"
                        End If

                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1PU" Then
                            N = "T_PURCHASE"
                        End If

                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1JB" Then
                            N = "I_MILL_GP"
                        End If

                        If P_Dgv.Item("col_sp_type", k).Value.ToString.Trim = "1WK" Then
                            N = "I_JOB_RECEIPT"
                        End If

                        cmd.CommandText = "Update " & N & " set open_close = 'P' where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""
                        cmd.ExecuteNonQuery()

                    ElseIf P_Dgv.Item("col_nw_old", k).Value = "O" Then

                        cmd.CommandText = "update T_OS_BILL set open_close = 'P'          where " & ccc_co_query & " and ent_no = " & Val(P_Dgv.Item("col_xx_ent", k).Value) & ""

                        cmd.ExecuteNonQuery()
                    End If
                End If

            Next k


            ' Commit runs only after every delete and update succeeded. Any exception before this
            ' point rolls all of them back.
            Trans.Commit()

            DataDelete_ROLL = 1
            Exit Function
        Catch ex As Exception
            Trans.Rollback()
            DataDelete_ROLL = 0

        Finally
            If Conn IsNot Nothing Then
                Conn.Close()
                Conn = Nothing
            End If
        End Try

    End Function
#End Region

#Region "Cheq_Return_Data "
    ''' <summary>
    ''' Records a returned cheque when RT_DATE holds a date, or cancels an earlier return when it
    ''' does not. It removes the entry's bill settlement, reopens the bills, and for a return posts
    ''' a reversing ledger pair. It returns 1 when committed and 0 otherwise.
    ''' </summary>
    Public Function Cheq_Return_Data(ByVal P_EntNo As Integer, _
                                       ByVal P_Dgv As Js1_DataGridView, _
                                       ByVal P_Receipt_Payment As String, _
                                       ByVal objAddress As Obj_T_Cash_Adjusted_Mn) As Integer


        T_Receipt_Payment = P_Receipt_Payment

        Dim SSQL As String = EltaNex.EltaNex.All_sSQL_Strg

        Dim Conn As New SqlConnection(SSQL)
        Dim Da As New SqlDataAdapter
        Dim Cb As New SqlCommandBuilder
        Dim Trans As SqlTransaction

        Dim cmd As SqlCommand = Conn.CreateCommand()

        Conn.Open()
        Trans = Conn.BeginTransaction()

        Dim T_RTDate As String = ""

        Try
            ' Swaps the first two three-character groups, so "dd/mm/yyyy" becomes "mm/dd/yyyy" for
            ' the @rt_date parameter.
            T_RTDate = objAddress.T_RT_DATE.Substring(3, 3) & objAddress.T_RT_DATE.Substring(0, 3) & objAddress.T_RT_DATE.Substring(6, 4)
        Catch ex As Exception
            ' A missing or short return date makes Substring throw. The "CANCEL" marker then
            ' selects the undo path below instead of the return path.
            T_RTDate = "CANCEL"
        End Try


        Try
            cmd.Transaction = Trans

            cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
            cmd.ExecuteNonQuery()

            ' Keeps the main pair at sr_no 0 and 1 and removes the add/less rows, which start at
            ' sr_no 2.
            cmd.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "' and sr_no>=2"
            cmd.ExecuteNonQuery()

            ' A return sets the entry to on-account with the return date, clears its brokerage,
            ' and marks its ledger rows ACC_PAY 'X'.
            If T_RTDate <> "CANCEL" Then

                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@rt_date", T_RTDate)
                cmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date=@rt_date,brk_code=0,commi_per=0,commi_amt=0,chq_return=1 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                cmd.ExecuteNonQuery()

                cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set acc_pay='X'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'"
                cmd.ExecuteNonQuery()
            Else

                ' Cancelling a return clears the date and flag and sets ACC_PAY back to 'A'. Any
                ' reversing rows written by an earlier return (sr_no 102 and 103) are already
                ' gone, because they fall under the sr_no>=2 delete above.
                cmd.CommandText = "update " & TABLE_NAME & "     set acc_bill='A',rt_date=null,chq_return=0 where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                cmd.ExecuteNonQuery()

                cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set acc_pay='A'  where " & ccc_co_query & " and ent_no=" & P_EntNo & " and sp_type='" & TABLE_SPTYPE & "'" ' 11/06/18
                cmd.ExecuteNonQuery()

            End If

            ' Reopens pend on each settled bill. Unlike the save and delete paths, every value
            ' other than "N" is sent to the bill table here, not only "O".
            For j = 0 To P_Dgv.Rows.Count - 2

                If P_Dgv.Item("col_nw_old", j).Value = "N" Then

                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", j).Value & "")
                    cmd.CommandText = "update " & JS_Validation.TABLE_TRANDATA & " set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and sr_no=0 and ent_no=" & Val(P_Dgv.Item("col_xx_ent", j).Value) & ""
                    cmd.ExecuteNonQuery()

                Else

                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@sp_type", P_Dgv.Item("col_sp_type", j).Value & "")
                    cmd.CommandText = "update " & TABLE_OSBILL & "   set pend='P' where " & ccc_co_query & " and sp_type=@sp_type and ent_no=" & Val(P_Dgv.Item("col_xx_ent", j).Value) & ""
                    cmd.ExecuteNonQuery()

                End If

            Next


            ' Only a real return posts new ledger rows. A cancel ends with the updates above.
            If T_RTDate <> "CANCEL" Then


                ' ---------------------------------------------------------------------------------------------------
                ' Insert into Transaction Details
                ' ---------------------------------------------------------------------------------------------------

                Dim MyDAL As DataAccess = Nothing
                MyDAL = New DataAccess
                Dim Dt_TranData_Table As DataTable = Nothing
                Try

                    Dt_TranData_Table = MyDAL.GetSchema(JS_Validation.TABLE_TRANDATA)
                    Dim Dr_TranData_Table_Row As DataRow = Dt_TranData_Table.NewRow

                    Dr_TranData_Table_Row.Item("co_path") = ccc_co_path
                    Dr_TranData_Table_Row.Item("co_code") = ccc_co_code

                    Dr_TranData_Table_Row.Item("ent_no") = P_EntNo
                    Dr_TranData_Table_Row.Item("ent_date") = objAddress.T_RT_DATE
                    Dr_TranData_Table_Row.Item("tr_type") = TABLE_TRTYPE
                    ' Reversing rows use sr_no 102 and 103 and are dated on the return date, which
                    ' keeps them apart from the main pair at 0 and 1.
                    Dr_TranData_Table_Row.Item("sr_no") = 102
                    Dr_TranData_Table_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO
                    Dr_TranData_Table_Row.Item("tr_code") = objAddress.T_TR_CODE
                    Dr_TranData_Table_Row.Item("ac_code") = objAddress.T_AC_CODE
                    ' Each row takes the opposite side of its original. For a receipt of 1000,
                    ' sr_no 0 was credited 1000, so sr_no 102 is debited 1000.
                    If T_Receipt_Payment = "P" Then
                        Dr_TranData_Table_Row.Item("dr_amount") = 0
                        Dr_TranData_Table_Row.Item("cr_amount") = objAddress.T_REC_AMT
                    Else
                        Dr_TranData_Table_Row.Item("dr_amount") = objAddress.T_REC_AMT
                        Dr_TranData_Table_Row.Item("cr_amount") = 0
                    End If
                    Dr_TranData_Table_Row.Item("remark_1") = objAddress.T_REMARK_1       ' DESCRIPTION 1
                    Dr_TranData_Table_Row.Item("remark_2") = objAddress.T_REMARK_2       ' DESCRIPTION 2

                    Dr_TranData_Table_Row.Item("acc_pay") = "X"      ' BILL STATUS WHEN NO STATUS
                    Dr_TranData_Table_Row.Item("sp_type") = TABLE_SPTYPE
                    Dr_TranData_Table_Row.Item("chq_dd_no") = objAddress.T_CHQ_NO        ' CHQ NUMBER

                    Dr_TranData_Table_Row.Item("cbj") = ""
                    Dr_TranData_Table_Row.Item("pend") = ""
                    Dr_TranData_Table_Row.Item("bill_no") = objAddress.T_SRAL_NO           ' ACCOUNT BILL NO
                    Dr_TranData_Table_Row.Item("chq_sele") = 0

                    Dr_TranData_Table_Row.Item("cr_amt") = 0                             ' CASH AMOUNT
                    Dr_TranData_Table_Row.Item("db_amt") = 0                             ' BANK AMOUNT
                    Dr_TranData_Table_Row.Item("chq_code") = 0                           ' CHEQUE CODE
                    Dr_TranData_Table_Row.Item("cb_ent") = 0                             ' SAVE VOUCHER NO.
                    Dr_TranData_Table_Row.Item("tik_un") = 0
                    Dt_TranData_Table.Rows.Add(Dr_TranData_Table_Row)

                    ' Bank Details
                    ' ------------
                    Dr_TranData_Table_Row = Dt_TranData_Table.NewRow

                    Dr_TranData_Table_Row.Item("co_path") = ccc_co_path
                    Dr_TranData_Table_Row.Item("co_code") = ccc_co_code

                    Dr_TranData_Table_Row.Item("ent_no") = P_EntNo
                    Dr_TranData_Table_Row.Item("ent_date") = objAddress.T_RT_DATE
                    Dr_TranData_Table_Row.Item("tr_type") = TABLE_TRTYPE

                    Dr_TranData_Table_Row.Item("sr_no") = 103
                    Dr_TranData_Table_Row.Item("ncbill_no") = objAddress.T_NCSRAL_NO

                    ' Matches sr_no 1 with the same swapped codes. For the receipt example it is
                    ' credited 1000, so the return cancels the original pair.
                    Dr_TranData_Table_Row.Item("tr_code") = objAddress.T_AC_CODE        ' GROUP LIDGER CODE
                    Dr_TranData_Table_Row.Item("ac_code") = objAddress.T_TR_CODE        ' CLIENT LEDGER CODE

                    If T_Receipt_Payment = "P" Then
                        Dr_TranData_Table_Row.Item("dr_amount") = objAddress.T_REC_AMT
                        Dr_TranData_Table_Row.Item("cr_amount") = 0
                    Else
                        Dr_TranData_Table_Row.Item("dr_amount") = 0
                        Dr_TranData_Table_Row.Item("cr_amount") = objAddress.T_REC_AMT
                    End If

                    Dr_TranData_Table_Row.Item("remark_1") = objAddress.T_REMARK_1        ' DESCRIPTION 1
                    Dr_TranData_Table_Row.Item("remark_2") = objAddress.T_REMARK_2          ' DESCRIPTION 2

                    Dr_TranData_Table_Row.Item("acc_pay") = "X"      ' BILL STATUS WHEN NO STATUS
                    Dr_TranData_Table_Row.Item("sp_type") = TABLE_SPTYPE
                    Dr_TranData_Table_Row.Item("chq_dd_no") = objAddress.T_CHQ_NO        ' CHQ NUMBER
                    Dr_TranData_Table_Row.Item("cbj") = ""
                    Dr_TranData_Table_Row.Item("pend") = ""
                    Dr_TranData_Table_Row.Item("bill_no") = objAddress.T_SRAL_NO           ' ACCOUNT BILL NO
                    Dr_TranData_Table_Row.Item("chq_sele") = 0

                    Dr_TranData_Table_Row.Item("cr_amt") = 0                             ' CASH AMOUNT
                    Dr_TranData_Table_Row.Item("db_amt") = 0                             ' BANK AMOUNT
                    Dr_TranData_Table_Row.Item("chq_code") = 0                           ' CHEQUE CODE
                    Dr_TranData_Table_Row.Item("cb_ent") = 0                             ' SAVE VOUCHER NO.
                    Dr_TranData_Table_Row.Item("tik_un") = 0

                    Dt_TranData_Table.Rows.Add(Dr_TranData_Table_Row)

                Catch ex As Exception
                    MsgBox(ex.Message)
                    Cheq_Return_Data = 0
                    Exit Function

                End Try

                ' Clears the @sp_type parameter left by the loop before the command is reused as
                ' the adapter's select.
                cmd.Parameters.Clear()
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""

                Da = New SqlDataAdapter(cmd)
                Cb = New SqlCommandBuilder(Da)

                ' Us no.4
                Da.Update(Dt_TranData_Table)

            End If

            ' The deletes, updates and reversing rows become visible together only at this commit.
            Trans.Commit()

            Cheq_Return_Data = 1
        Catch ex As Exception
            Trans.Rollback()
            Cheq_Return_Data = 0
        Finally
            If Conn IsNot Nothing Then
                Conn.Close()
                Conn = Nothing
            End If
        End Try


    End Function
#End Region

End Class
End Namespace
