' Saves and deletes a single sales entry, identified by an entry number, as a header row, one
' summary item row and a set of paired ledger rows. SaveData_ROLL builds all three DataTables in
' memory from an Obj_T_Sales object. It sets a pending flag from cash adjustments already recorded
' against the entry, then hands the tables to SaveFinal_ROLL. SaveFinal_ROLL writes them inside
' one SQL transaction: it updates or inserts the header and replaces the item and ledger rows by
' delete-then-insert. DataDelete_ROLL removes the same three sets of rows in one transaction. Rows
' are stamped with ccc_co_path and ccc_co_code, and deletes are narrowed by ccc_co_query.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports SybeLor.LibAlveZo.Utils
Imports EltaNex
Imports Microsoft.VisualBasic

Namespace BusinessLogic
''' <summary>
''' Each save or delete opens its own SqlConnection from All_sSQL_Strg and closes it in a Finally
''' block, so no connection or transaction outlives a call.
''' </summary>
Public Class BLogic_T_Sales_CommiAgcy


    Dim Obj_DataAccess As DataAccess = New DataAccess()
    ''' <summary>
    ''' Header table, whose rows are located and updated by ENT_NO.
    ''' </summary>
    Shared ReadOnly TABLE_NAME As String = "T_SALES"
    ''' <summary>
    ''' Item table; every save replaces the entry's item rows with a single line.
    ''' </summary>
    Shared ReadOnly TABLE_NAME_DTL As String = "T_SL_ITEM"
    ''' <summary>
    ''' Stamped on every ledger row written here. It also limits both the ledger delete and the
    ''' cash-adjustment lookup, so ledger rows with other sp_type values under the same ent_no
    ''' survive a save or delete.
    ''' </summary>
    Shared ReadOnly TABLE_SPTYPE As String = "1SL"
    ''' <summary>
    ''' Written to tr_type of the item row and of every ledger row.
    ''' </summary>
    Shared ReadOnly TABLE_TRTYPE As String = "SL"

    ''' <summary>
    ''' Builds the header, item and ledger tables for entry PAgencyEntNo from objAddress and saves
    ''' them through SaveFinal_ROLL. Returns 1 when SaveFinal_ROLL reports no error. Returns 0 when
    ''' building the header or ledger table throws (after a message box) or when the transaction
    ''' rolls back.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal objAddress As Objects.Obj_T_Sales, PAgencyEntNo As Integer) As Integer
        Dim v_Save_Mode As String = ""
        Dim Dt_zMainTable As DataTable = Nothing
        Dim Dt_zSlIt_Table As DataTable = Nothing
        Dim Dr_zMainRow As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Obj_DataAccess = New DataAccess()
        Dim Field_zTr_Code As Integer
        Dim Obj_SlIt_value As Objects.Obj_T_Sl_Item
        Dim Field_zNcBill_No As String
        Dim Field_zBill_Date As String
        Dim Field_zSGC As String
        Dim Dr_zSlIt_Row As DataRow
        Dim VorN As Integer
        Try
            ' An existing header for this entry number switches to EDIT mode. The fetched row is
            ' then changed in place, so the data adapter later issues an UPDATE for it rather than
            ' an INSERT.
            Dt_zMainTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", PAgencyEntNo.ToString)
            If Dt_zMainTable.Rows.Count > 0 Then
                Dr_zMainRow = Dt_zMainTable.Rows.Item(0)
                v_Save_Mode = "EDIT"

            Else
                Dt_zMainTable = Nothing
                ' No header exists yet, so an empty table with the header's schema supplies a
                ' fresh row. That row is only attached to the table at the end of this block.
                Dt_zMainTable = Obj_DataAccess.GetSchema(TABLE_NAME)

                Dr_zMainRow = Dt_zMainTable.NewRow
                v_Save_Mode = "NEW"
            End If

            ' Copied before the header assignments so the item row built after the Try block can
            ' reuse the bill number, bill date and SGC.
            Field_zTr_Code = objAddress.T_TR_CODE
            Field_zNcBill_No = objAddress.T_NCBILL_NO
            Field_zBill_Date = objAddress.T_BILL_DATE
            Field_zSGC = objAddress.T_SGC

            ' Every header column below is overwritten from objAddress in both NEW and EDIT mode,
            ' so an edit keeps none of the previously stored values for these columns.
            Dr_zMainRow("CO_PATH") = ccc_co_path
            Dr_zMainRow("CO_CODE") = ccc_co_code

            ' The entry number comes from the parameter, not from objAddress, so the caller alone
            ' decides which header is created or replaced.
            Dr_zMainRow("ENT_NO") = PAgencyEntNo
            Dr_zMainRow("TR_CODE") = objAddress.T_TR_CODE
            Dr_zMainRow("BOOK_NO") = objAddress.T_BOOK_NO
            Dr_zMainRow("SRAL_NO") = objAddress.T_SRAL_NO
            Dr_zMainRow("BILL_NO") = objAddress.T_BILL_NO
            Dr_zMainRow("CBILL_NO") = objAddress.T_CBILL_NO
            Dr_zMainRow("NCBILL_NO") = objAddress.T_NCBILL_NO
            Dr_zMainRow("BILL_DATE") = objAddress.T_BILL_DATE
            Dr_zMainRow("CHLN_NO") = objAddress.T_CHLN_NO
            Dr_zMainRow("CCHLN_NO") = objAddress.T_CCHLN_NO
            Dr_zMainRow("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            Dr_zMainRow("CHLN_DATE") = objAddress.T_CHLN_DATE
            Dr_zMainRow("ORD_NO") = objAddress.T_ORD_NO
            Dr_zMainRow("ORD_DATE") = objAddress.T_ORD_DATE
            Dr_zMainRow("LOT_NO") = objAddress.T_LOT_NO
            Dr_zMainRow("DL_CODE") = objAddress.T_DL_CODE
            Dr_zMainRow("AC_CODE") = objAddress.T_AC_CODE
            Dr_zMainRow("BR_CODE") = objAddress.T_BR_CODE
            Dr_zMainRow("TRNS_CODE") = objAddress.T_TRNS_CODE
            Dr_zMainRow("ST_CODE") = objAddress.T_ST_CODE
            Dr_zMainRow("TY_CODE") = objAddress.T_TY_CODE
            Dr_zMainRow("HASTE") = objAddress.T_HASTE

            ' These totals also feed the item line and the ledger: TO_PCS and TO_QTY go to the
            ' item quantities, and NET_TOT becomes the ledger amount.
            Dr_zMainRow("TO_PCS") = objAddress.T_TO_PCS
            Dr_zMainRow("TO_QTY") = objAddress.T_TO_QTY
            Dr_zMainRow("TO_QTY1") = objAddress.T_TO_QTY1
            Dr_zMainRow("TO_KGS") = objAddress.T_TO_KGS

            Dr_zMainRow("SUB_TOT") = objAddress.T_SUB_TOT
            Dr_zMainRow("NET_TOT") = objAddress.T_NET_TOT
            Dr_zMainRow("ROUND_OFF") = objAddress.T_ROUND_OFF


            Dr_zMainRow("LR_NO") = objAddress.T_LR_NO
            Dr_zMainRow("LR_DATE") = objAddress.T_LR_DATE

            Dr_zMainRow("WEIGHT") = objAddress.T_WEIGHT
            Dr_zMainRow("FREIGHT") = objAddress.T_FREIGHT

            Dr_zMainRow("DUE_DAYS") = objAddress.T_DUE_DAYS
            Dr_zMainRow("DUE_DATE") = objAddress.T_DUE_DATE

            Dr_zMainRow("STATUS") = objAddress.T_STATUS
            Dr_zMainRow("REMARK_1") = objAddress.T_REMARK_1
            Dr_zMainRow("REMARK_2") = objAddress.T_REMARK_2
            Dr_zMainRow("REMARK_3") = objAddress.T_REMARK_3
            Dr_zMainRow("PER_1") = objAddress.T_PER_1
            Dr_zMainRow("AMT_1") = objAddress.T_AMT_1

            Dr_zMainRow("PER_2") = objAddress.T_PER_2
            Dr_zMainRow("AMT_2") = objAddress.T_AMT_2
            Dr_zMainRow("PER_3") = objAddress.T_PER_3
            Dr_zMainRow("AMT_3") = objAddress.T_AMT_3
            Dr_zMainRow("PER_4") = objAddress.T_PER_4
            Dr_zMainRow("AMT_4") = objAddress.T_AMT_4
            Dr_zMainRow("PER_5") = objAddress.T_PER_5
            Dr_zMainRow("AMT_5") = objAddress.T_AMT_5
            Dr_zMainRow("PER_6") = objAddress.T_PER_6
            Dr_zMainRow("AMT_6") = objAddress.T_AMT_6


            Dr_zMainRow("AL_HEAD1") = objAddress.T_AL_HEAD1
            Dr_zMainRow("AL_HEAD2") = objAddress.T_AL_HEAD2

            Dr_zMainRow("AL_HEAD3_RD") = objAddress.T_AL_HEAD3_RD
            Dr_zMainRow("SGC") = objAddress.T_SGC
            Dr_zMainRow("SEND_ENTNO") = objAddress.T_SEND_ENTNO

            Dr_zMainRow("T_ADD") = objAddress.T_T_ADD
            Dr_zMainRow("T_LESS") = objAddress.T_T_LESS
            Dr_zMainRow("PM_1") = objAddress.T_PM_1
            Dr_zMainRow("PM_2") = objAddress.T_PM_2
            Dr_zMainRow("PM_3") = objAddress.T_PM_3
            Dr_zMainRow("PM_4") = objAddress.T_PM_4
            Dr_zMainRow("PM_5") = objAddress.T_PM_5
            Dr_zMainRow("PM_6") = objAddress.T_PM_6
            Dr_zMainRow("PM_7") = objAddress.T_PM_7
            Dr_zMainRow("PER_7") = objAddress.T_PER_7
            Dr_zMainRow("AMT_7") = objAddress.T_AMT_7
            Dr_zMainRow("PRINT_COPY") = objAddress.T_PRINT_COPY
            Dr_zMainRow("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            Dr_zMainRow("DOLLAR_RATE") = objAddress.T_DOLLAR_RATE
            Dr_zMainRow("SGST_PER") = objAddress.T_SGST_PER
            Dr_zMainRow("CGST_PER") = objAddress.T_CGST_PER
            Dr_zMainRow("IGST_PER") = objAddress.T_IGST_PER
            Dr_zMainRow("CESS_PER") = objAddress.T_CESS_PER

            Dr_zMainRow("SGST_AMT") = objAddress.T_SGST_AMT
            Dr_zMainRow("CGST_AMT") = objAddress.T_CGST_AMT
            Dr_zMainRow("IGST_AMT") = objAddress.T_IGST_AMT
            Dr_zMainRow("CESS_AMT") = objAddress.T_CESS_AMT
            Dr_zMainRow("TXA_GST_AMT") = objAddress.T_TXA_GST_AMT
            Dr_zMainRow("RD_AMT1") = objAddress.T_RD_AMT1
            Dr_zMainRow("ADD_AMT1") = objAddress.T_ADD_AMT1
            Dr_zMainRow("ADD_AMT1_HEAD") = objAddress.T_ADD_AMT1_HEAD
            Dr_zMainRow("ADD_AMT3_HEAD") = objAddress.T_ADD_AMT3_HEAD

            Dr_zMainRow("EWAY_NO") = objAddress.T_EWAY_NO
            Dr_zMainRow("EWAY_DATE") = objAddress.T_EWAY_DATE
            Dr_zMainRow("EWAY_DATE_UPTO") = objAddress.T_EWAY_DATE_UPTO
            Dr_zMainRow("BALE_NO_INT") = objAddress.T_BALE_NO_INT
            Dr_zMainRow("SL_STATE_CODE") = objAddress.T_SL_STATE_CODE
            Dr_zMainRow("T_TDS_PER") = objAddress.T_TDS_PER
            Dr_zMainRow("T_TDS_AMT") = objAddress.T_TDS_AMT

            Dr_zMainRow("SLAB_CODE") = objAddress.T_SLAB_CODE
            Dr_zMainRow("TOT_GST_PER") = objAddress.T_TOT_GST_PER
            ' TAXABLE_AMT is reused as the item row's IT_AMOUNT and IT_TAXABLE.
            Dr_zMainRow("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
            Dr_zMainRow("TCS_PER") = objAddress.T_TCS_PER
            Dr_zMainRow("TCS_AMT") = objAddress.T_TCS_AMT
            Dr_zMainRow("BRKCOMMI_PER") = objAddress.T_BRKCOMMI_PER

            ' VorN carries the entry number past the Try block. The item row, the ledger rows, the
            ' cash lookup and the final save all key on it.
            VorN = PAgencyEntNo

            ' A new row must be added to its table before the adapter can insert it. In EDIT mode
            ' the row already belongs to the fetched table, and the assignments above mark it
            ' Modified.
            If v_Save_Mode = "NEW" Then
                Dr_zMainRow("ENT_NO") = PAgencyEntNo
                Dt_zMainTable.Rows.Add(Dr_zMainRow)
            End If
        Catch ex As Exception
            ' Nothing has been written to the database at this point, so returning 0 leaves stored
            ' data unchanged.
            MsgBox(ex.Message)
            Return 0
        End Try

        ' The item table gets one summary line per entry (SR_NO 1) that carries the header's
        ' totals and tax figures, with item-specific columns set to zero or empty. SaveFinal_ROLL
        ' deletes the entry's earlier item rows before inserting this one.
        Obj_SlIt_value = New Objects.Obj_T_Sl_Item()
        Dt_zSlIt_Table = Nothing
        Dt_zSlIt_Table = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
        Dr_zSlIt_Row = Dt_zSlIt_Table.NewRow()

        Dr_zSlIt_Row("CO_PATH") = ccc_co_path
        Dr_zSlIt_Row("CO_CODE") = ccc_co_code
        Dr_zSlIt_Row("ENT_NO") = VorN

        Dr_zSlIt_Row("SR_NO") = 1
        Dr_zSlIt_Row("TR_TYPE") = TABLE_TRTYPE
        Dr_zSlIt_Row("TR_CODE") = objAddress.T_TR_CODE
        Dr_zSlIt_Row("NCBILL_NO") = Field_zNcBill_No.ToString
        Dr_zSlIt_Row("BILL_DATE") = Field_zBill_Date.ToString

        Dr_zSlIt_Row("SGC") = Field_zSGC.ToString

        Dr_zSlIt_Row("ITEM_CODE") = 0
        Dr_zSlIt_Row("IT_DISC1") = ""
        Dr_zSlIt_Row("IT_DISC2") = ""
        Dr_zSlIt_Row("IT_DISC3") = ""
        Dr_zSlIt_Row("IT_DISC4") = ""
        Dr_zSlIt_Row("IT_DISC5") = ""
        Dr_zSlIt_Row("IT_DISC6") = ""
        Dr_zSlIt_Row("IT_FLD") = 0
        Dr_zSlIt_Row("IT_CUT") = 0
        Dr_zSlIt_Row("IT_PCS") = objAddress.T_TO_PCS
        Dr_zSlIt_Row("IT_QTY") = objAddress.T_TO_QTY 'broker commision base on Qty
        ' IT_QTY1 takes T_TO_QTY as well, so both quantity columns of the line hold the same
        ' value.
        Dr_zSlIt_Row("IT_QTY1") = objAddress.T_TO_QTY

        Dr_zSlIt_Row("IT_KGS") = 0
        Dr_zSlIt_Row("IT_MRP") = 0
        Dr_zSlIt_Row("IT_RATE") = 0

        Dr_zSlIt_Row("UNIT_CODE") = 0
        ' IT_AMOUNT and IT_TAXABLE both take the header's taxable amount, while IT_NET_AMOUNT and
        ' IT_FINAL both take its net total.
        Dr_zSlIt_Row("IT_AMOUNT") = objAddress.T_TAXABLE_AMT
        Dr_zSlIt_Row("DISC_PER1") = 0
        Dr_zSlIt_Row("DISC_AMT1") = 0
        Dr_zSlIt_Row("DISC_PER2") = 0
        Dr_zSlIt_Row("DISC_AMT2") = 0
        Dr_zSlIt_Row("DISC_PER3") = 0.0
        Dr_zSlIt_Row("DISC_AMT3") = 0.0
        Dr_zSlIt_Row("VAT_PER1") = 0
        Dr_zSlIt_Row("VAT_AMT1") = 0
        Dr_zSlIt_Row("VAT_PER2") = 0
        Dr_zSlIt_Row("VAT_AMT2") = 0
        Dr_zSlIt_Row("XX_ENT_NO") = 0
        Dr_zSlIt_Row("XX_SR_NO") = 0

        Dr_zSlIt_Row("IT_NET_AMOUNT") = objAddress.T_NET_TOT
        Dr_zSlIt_Row("IT_RT_PCS") = 0
        Dr_zSlIt_Row("IT_BL_PCS") = 0
        Dr_zSlIt_Row("FOLD_PER") = 0
        Dr_zSlIt_Row("FOLD_AMT") = 0
        Dr_zSlIt_Row("STOCK_CP") = "P"
        Dr_zSlIt_Row("PU_CODE") = 0
        Dr_zSlIt_Row("PU_BILLNO") = 0
        Dr_zSlIt_Row("PU_SRALNO") = 0
        Dr_zSlIt_Row("PU_LESSPER1") = 0
        Dr_zSlIt_Row("PU_LESSAMT1") = 0
        ' The GST percentages and amounts are copied one-to-one from the header, so the single
        ' line's tax always equals the bill's tax.
        Dr_zSlIt_Row("SGST_P") = objAddress.T_SGST_PER
        Dr_zSlIt_Row("SGST_A") = objAddress.T_SGST_AMT
        Dr_zSlIt_Row("CGST_P") = objAddress.T_CGST_PER
        Dr_zSlIt_Row("CGST_A") = objAddress.T_CGST_AMT
        Dr_zSlIt_Row("IGST_P") = objAddress.T_IGST_PER
        Dr_zSlIt_Row("IGST_A") = objAddress.T_IGST_AMT
        Dr_zSlIt_Row("TOT_GST_P") = objAddress.T_TOT_GST_PER
        Dr_zSlIt_Row("TOT_GST_A") = objAddress.T_TOT_GST_AMT
        Dr_zSlIt_Row("DIS_PER1") = 0
        Dr_zSlIt_Row("DIS_AMT1") = 0
        Dr_zSlIt_Row("DIS_PER2") = 0
        Dr_zSlIt_Row("DIS_AMT2") = 0
        Dr_zSlIt_Row("RD_RATE1") = 0
        Dr_zSlIt_Row("RD_AMT1") = 0
        Dr_zSlIt_Row("ADD_PER1") = 0
        Dr_zSlIt_Row("ADD_AMT1") = 0
        Dr_zSlIt_Row("IT_ROUND_OFF") = 0.0
        Dr_zSlIt_Row("NET_MRP") = 0
        Dr_zSlIt_Row("HSN_CODE") = ""
        Dr_zSlIt_Row("CESS_P") = 0
        Dr_zSlIt_Row("CESS_A") = 0
        Dr_zSlIt_Row("REF_LOTNO") = ""
        Dr_zSlIt_Row("INWARD_QTY") = 0

        Dr_zSlIt_Row("SHTG_QTY") = 0
        Dr_zSlIt_Row("IT_ADLS") = 0
        Dr_zSlIt_Row("IT_TAXABLE") = objAddress.T_TAXABLE_AMT
        Dr_zSlIt_Row("IT_FINAL") = objAddress.T_NET_TOT
        Dr_zSlIt_Row("REF_CHLNNO") = ""
        Dr_zSlIt_Row("IT_CHADTI") = 0
        Dr_zSlIt_Row("REF_ORDNO") = ""
        Dr_zSlIt_Row("IT_BALE") = 0.0
        Dr_zSlIt_Row("IT_GRS_PCS") = 0
        Dr_zSlIt_Row("IT_GRS_KGS") = 0.0
        Dr_zSlIt_Row("IT_LESS_KGS") = 0.0

        Dt_zSlIt_Table.Rows.Add(Dr_zSlIt_Row)

        ' Defaults to "P". It becomes "C" only when the recorded adjustments for this entry
        ' exactly equal the net total, and it is written only to the first ledger row.
        Dim pending As String = "P"

        Dim Ford As New DataTable

        ' Sums adjust minus tot_disc over the t_cash_rpd rows that point at this entry through
        ' xx_ent, carry this sp_type and have new='N'. The values are joined directly into the SQL
        ' text.
        Ford = Obj_DataAccess.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path='" & ccc_co_path & "' and sp_type = '" & TABLE_SPTYPE & "' and xx_ent = " & VorN & " and new='N'", Nothing)
        If Ford.Rows.Count > 0 Then
            ' Example: NET_TOT 1180, adjustments summing to 1200 and discounts summing to 20 give
            ' 1180, so the flag becomes "C". Any difference, such as 1100, leaves it "P".
            If objAddress.T_NET_TOT = Val(Ford.Rows(0).Item("Adjust_Amt").ToString) Then
                pending = "C"
            End If
        End If

        Ford = Nothing

        Dim Dt_zTranData_Table As DataTable = Nothing
        Dim Dr_zTranData_Row As DataRow
        Try
            ' Ledger rows are built in a fresh table from the ledger schema. SaveFinal_ROLL first
            ' deletes this entry's rows for this sp_type and then inserts all of these.
            Dt_zTranData_Table = Obj_DataAccess.GetSchema(JS_Validation.TABLE_TRANDATA)
            Dr_zTranData_Row = Dt_zTranData_Table.NewRow

            ' Row sr_no 0 debits the net total, with tr_code set to T_TR_CODE and ac_code set to
            ' T_AC_CODE.
            Dr_zTranData_Row("co_path") = ccc_co_path
            Dr_zTranData_Row("co_code") = ccc_co_code
            Dr_zTranData_Row("ent_no") = VorN
            Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
            Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
            Dr_zTranData_Row("sr_no") = 0
            Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
            Dr_zTranData_Row("tr_code") = objAddress.T_TR_CODE
            Dr_zTranData_Row("ac_code") = objAddress.T_AC_CODE
            Dr_zTranData_Row("dr_amount") = objAddress.T_NET_TOT
            Dr_zTranData_Row("cr_amount") = 0.0
            Dr_zTranData_Row("remark_1") = objAddress.T_REMARK_1
            Dr_zTranData_Row("remark_2") = ""
            Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
            Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
            Dr_zTranData_Row("pend") = pending
            Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
            Dr_zTranData_Row("chq_sele") = 0
            Dr_zTranData_Row("cr_amt") = 0
            Dr_zTranData_Row("db_amt") = 0
            Dr_zTranData_Row("chq_code") = 0
            Dr_zTranData_Row("cb_ent") = 0
            Dr_zTranData_Row("tik_un") = 0
            Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)

            ' Row sr_no 1 mirrors row 0: the same net total is credited, with tr_code and ac_code
            ' swapped, so the pair balances.
            Dr_zTranData_Row = Dt_zTranData_Table.NewRow
            Dr_zTranData_Row("co_path") = ccc_co_path
            Dr_zTranData_Row("co_code") = ccc_co_code
            Dr_zTranData_Row("ent_no") = VorN
            Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
            Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
            Dr_zTranData_Row("sr_no") = 1

            Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
            Dr_zTranData_Row("tr_code") = objAddress.T_AC_CODE
            Dr_zTranData_Row("ac_code") = objAddress.T_TR_CODE
            Dr_zTranData_Row("dr_amount") = 0.0
            Dr_zTranData_Row("cr_amount") = objAddress.T_NET_TOT

            Dr_zTranData_Row("remark_1") = objAddress.T_REMARK_1
            Dr_zTranData_Row("remark_2") = ""
            Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
            Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
            ' Only the sr_no 0 row carries the pending flag; this row and every tax row store an
            ' empty pend.
            Dr_zTranData_Row("pend") = ""
            Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
            Dr_zTranData_Row("chq_sele") = 0
            Dr_zTranData_Row("cr_amt") = 0
            Dr_zTranData_Row("db_amt") = 0
            Dr_zTranData_Row("chq_code") = 0
            Dr_zTranData_Row("cb_ent") = 0
            Dr_zTranData_Row("tik_un") = 0
            Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)

            ' Tax postings are added only for nonzero amounts. Each one is again a credit/debit
            ' pair between T_TR_CODE and a fixed account code. For example, an IGST of 18 gives
            ' sr_no 2 crediting 18 and sr_no 3 debiting 18.
            Dim zSgst_Amt As Decimal = objAddress.T_SGST_AMT
            Dim zCgst_Amt As Decimal = objAddress.T_CGST_AMT
            Dim zIgst_Amt As Decimal = objAddress.T_IGST_AMT

            ' IGST pair, sr_no 2 and 3, against account code 77.
            If zIgst_Amt <> 0 Then
                Dr_zTranData_Row = Dt_zTranData_Table.NewRow()
                Dr_zTranData_Row("co_path") = ccc_co_path
                Dr_zTranData_Row("co_code") = ccc_co_code
                Dr_zTranData_Row("ent_no") = VorN
                Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
                Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
                Dr_zTranData_Row("sr_no") = 2

                Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_zTranData_Row("tr_code") = objAddress.T_TR_CODE
                Dr_zTranData_Row("ac_code") = 77 ''GST input cr side Ac_code 77
                Dr_zTranData_Row("dr_amount") = 0.0
                Dr_zTranData_Row("cr_amount") = zIgst_Amt

                ' The remark joins the trimmed account name with " BlNo." and the trimmed bill
                ' number, and the same text is used on every tax row.
                Dr_zTranData_Row("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_zTranData_Row("remark_2") = ""
                Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
                Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
                Dr_zTranData_Row("pend") = ""
                Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
                Dr_zTranData_Row("chq_sele") = 0
                Dr_zTranData_Row("cr_amt") = 0
                Dr_zTranData_Row("db_amt") = 0
                Dr_zTranData_Row("chq_code") = 0
                Dr_zTranData_Row("cb_ent") = 0
                Dr_zTranData_Row("tik_un") = 0
                Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)

                Dr_zTranData_Row = Dt_zTranData_Table.NewRow()
                Dr_zTranData_Row("co_path") = ccc_co_path
                Dr_zTranData_Row("co_code") = ccc_co_code
                Dr_zTranData_Row("ent_no") = VorN
                Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
                Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
                Dr_zTranData_Row("sr_no") = 3
                Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
                ' Counter-entry of the row above: the codes are swapped and the IGST amount moves
                ' to the debit side.
                Dr_zTranData_Row("tr_code") = 77
                Dr_zTranData_Row("ac_code") = objAddress.T_TR_CODE
                Dr_zTranData_Row("dr_amount") = zIgst_Amt

                Dr_zTranData_Row("cr_amount") = 0.0
                Dr_zTranData_Row("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_zTranData_Row("remark_2") = ""
                Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
                Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
                Dr_zTranData_Row("pend") = ""
                Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
                Dr_zTranData_Row("chq_sele") = 0
                Dr_zTranData_Row("cr_amt") = 0
                Dr_zTranData_Row("db_amt") = 0
                Dr_zTranData_Row("chq_code") = 0
                Dr_zTranData_Row("cb_ent") = 0
                Dr_zTranData_Row("tik_un") = 0
                Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)
            End If

            ' The SGST pair (sr_no 13 and 14, account 71) and the CGST pair (sr_no 15 and 16,
            ' account 74) both sit in this branch. CGST rows are therefore written only when the
            ' SGST amount is nonzero.
            If zSgst_Amt <> 0 Then
                Dr_zTranData_Row = Dt_zTranData_Table.NewRow()
                Dr_zTranData_Row("co_path") = ccc_co_path
                Dr_zTranData_Row("co_code") = ccc_co_code
                Dr_zTranData_Row("ent_no") = VorN
                Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
                Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
                Dr_zTranData_Row("sr_no") = 13
                Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_zTranData_Row("tr_code") = objAddress.T_TR_CODE
                Dr_zTranData_Row("ac_code") = 71
                Dr_zTranData_Row("dr_amount") = 0.0
                Dr_zTranData_Row("cr_amount") = zSgst_Amt
                Dr_zTranData_Row("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_zTranData_Row("remark_2") = ""
                Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
                Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
                Dr_zTranData_Row("pend") = ""
                Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
                Dr_zTranData_Row("chq_sele") = 0
                Dr_zTranData_Row("cr_amt") = 0
                Dr_zTranData_Row("db_amt") = 0
                Dr_zTranData_Row("chq_code") = 0
                Dr_zTranData_Row("cb_ent") = 0
                Dr_zTranData_Row("tik_un") = 0
                Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)

                Dr_zTranData_Row = Dt_zTranData_Table.NewRow()
                Dr_zTranData_Row("co_path") = ccc_co_path
                Dr_zTranData_Row("co_code") = ccc_co_code
                Dr_zTranData_Row("ent_no") = VorN
                Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
                Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
                Dr_zTranData_Row("sr_no") = 14
                Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
                ' Counter-entry of sr_no 13: the codes are swapped and the SGST amount is debited.
                Dr_zTranData_Row("tr_code") = 71
                Dr_zTranData_Row("ac_code") = objAddress.T_TR_CODE
                Dr_zTranData_Row("dr_amount") = zSgst_Amt

                Dr_zTranData_Row("cr_amount") = 0.0
                Dr_zTranData_Row("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_zTranData_Row("remark_2") = ""
                Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
                Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
                Dr_zTranData_Row("pend") = ""
                Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
                Dr_zTranData_Row("chq_sele") = 0
                Dr_zTranData_Row("cr_amt") = 0
                Dr_zTranData_Row("db_amt") = 0
                Dr_zTranData_Row("chq_code") = 0
                Dr_zTranData_Row("cb_ent") = 0
                Dr_zTranData_Row("tik_un") = 0
                Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)

                Dr_zTranData_Row = Dt_zTranData_Table.NewRow()
                Dr_zTranData_Row("co_path") = ccc_co_path
                Dr_zTranData_Row("co_code") = ccc_co_code
                Dr_zTranData_Row("ent_no") = VorN
                Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
                Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
                Dr_zTranData_Row("sr_no") = 15
                Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
                Dr_zTranData_Row("tr_code") = objAddress.T_TR_CODE
                ' The CGST credit uses account 74, with the same layout as the SGST rows.
                Dr_zTranData_Row("ac_code") = 74
                Dr_zTranData_Row("dr_amount") = 0.0
                Dr_zTranData_Row("cr_amount") = zCgst_Amt

                Dr_zTranData_Row("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_zTranData_Row("remark_2") = ""
                Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
                Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
                Dr_zTranData_Row("pend") = ""
                Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
                Dr_zTranData_Row("chq_sele") = 0
                Dr_zTranData_Row("cr_amt") = 0
                Dr_zTranData_Row("db_amt") = 0
                Dr_zTranData_Row("chq_code") = 0
                Dr_zTranData_Row("cb_ent") = 0
                Dr_zTranData_Row("tik_un") = 0
                Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)

                Dr_zTranData_Row = Dt_zTranData_Table.NewRow()
                Dr_zTranData_Row("co_path") = ccc_co_path
                Dr_zTranData_Row("co_code") = ccc_co_code
                Dr_zTranData_Row("ent_no") = VorN
                Dr_zTranData_Row("ent_date") = objAddress.T_BILL_DATE
                Dr_zTranData_Row("tr_type") = TABLE_TRTYPE
                Dr_zTranData_Row("sr_no") = 16
                Dr_zTranData_Row("ncbill_no") = objAddress.T_NCBILL_NO
                ' Counter-entry of sr_no 15: the codes are swapped and the CGST amount is debited.
                Dr_zTranData_Row("tr_code") = 74
                Dr_zTranData_Row("ac_code") = objAddress.T_TR_CODE
                Dr_zTranData_Row("dr_amount") = zCgst_Amt

                Dr_zTranData_Row("cr_amount") = 0.0
                Dr_zTranData_Row("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                Dr_zTranData_Row("remark_2") = ""
                Dr_zTranData_Row("sp_type") = TABLE_SPTYPE
                Dr_zTranData_Row("cbj") = JS_Validation.TABLE_SL
                Dr_zTranData_Row("pend") = ""
                Dr_zTranData_Row("bill_no") = objAddress.T_BILL_NO
                Dr_zTranData_Row("chq_sele") = 0
                Dr_zTranData_Row("cr_amt") = 0
                Dr_zTranData_Row("db_amt") = 0
                Dr_zTranData_Row("chq_code") = 0
                Dr_zTranData_Row("cb_ent") = 0
                Dr_zTranData_Row("tik_un") = 0
                Dt_zTranData_Table.Rows.Add(Dr_zTranData_Row)
            End If
        Catch ex As Exception
            ' The ledger table failed to build; nothing has been saved yet, so 0 means stored data
            ' is untouched.
            MsgBox(ex.Message)
            Return 0
        End Try

        ' Starts False and is set to True by reference inside SaveFinal_ROLL only if the
        ' transaction rolls back.
        Dim p_HasError As Boolean = False

        ' All three tables are written together here, and the return value reflects only this
        ' call's outcome.
        SaveFinal_ROLL(Dt_zMainTable, Dt_zSlIt_Table, Dt_zTranData_Table, Ford, VorN, p_HasError)

        If p_HasError = False Then : Return 1
        Else : Return 0
        End If

    End Function

    ''' <summary>
    ''' Writes the header, ledger and item tables in one transaction on a new connection. Ledger and
    ''' item rows are replaced by delete-then-insert for P_EntNo. On any exception it rolls back
    ''' everything, shows the message and sets p_HasError to True. The caller's flag is left as it
    ''' was on success.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_Tmp_Data_Table, ByVal P_EntNo, ByRef p_HasError)

        Dim CnStr As String = All_sSQL_Strg
        Dim Cn As New SqlClient.SqlConnection(CnStr)
        Dim Da As New SqlClient.SqlDataAdapter
        Dim Cb As New SqlClient.SqlCommandBuilder
        Dim Tr As SqlClient.SqlTransaction
        ' A single command object is reused for every select and delete, always bound to the
        ' transaction set on it below.
        Dim Cm As SqlClient.SqlCommand = Cn.CreateCommand

        ' The connection opens and the transaction starts before the Try block, so a failure here
        ' reaches the caller without a rollback or a message.
        Cn.Open()
        Tr = Cn.BeginTransaction

        Try
            Cm.Transaction = Tr
            Cm.CommandType = CommandType.Text
            ' The command builder derives INSERT/UPDATE/DELETE statements from this select.
            ' Da.Update then inserts Added rows and updates Modified rows, which covers both NEW
            ' and EDIT headers.
            Cm.CommandText = "select * from " & TABLE_NAME & ""
            Da = New SqlClient.SqlDataAdapter(Cm)
            Cb = New SqlClient.SqlCommandBuilder(Da)
            Da.Update(P_Dt_Main_Table)

            ' Clears this entry's ledger rows for this sp_type so that re-saving an edited entry
            ' replaces rather than duplicates them.
            Cm.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type = '" & TABLE_SPTYPE & "'"
            Cm.Parameters.AddWithValue("@ent_no", P_EntNo)
            Cm.ExecuteNonQuery()
            ' Cleared so the next delete can add @ent_no again without the command holding two
            ' parameters of the same name.
            Cm.Parameters.Clear()

            Cm.CommandType = CommandType.Text
            Cm.CommandText = "select * from " & JS_Validation.TABLE_TRANDATA & ""
            Da = New SqlClient.SqlDataAdapter(Cm)
            Cb = New SqlClient.SqlCommandBuilder(Da)
            ' Every row in the ledger table is Added, so this update issues only inserts.
            Da.Update(P_Dt_TranData_Table)

            ' Removes all item rows for the entry before the single new line is inserted.
            Cm.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
            Cm.Parameters.AddWithValue("@ent_no", P_EntNo)
            Cm.ExecuteNonQuery()
            Cm.Parameters.Clear()

            Cm.CommandText = "select * from " & TABLE_NAME_DTL & ""
            Da = New SqlClient.SqlDataAdapter(Cm)
            Cb = New SqlClient.SqlCommandBuilder(Da)
            ' Inserts the item line built in SaveData_ROLL.
            Da.Update(P_Dt_Detail_Table)

            ' The header, ledger and item changes become visible together only here.
            Tr.Commit()

        Catch ex As Exception
            ' Undoes the header update as well as the deletes and inserts, so a failed save leaves
            ' the previous entry intact.
            Tr.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally

            ' Runs on success and failure alike, so the connection is closed before the method
            ' returns.
            If Cn IsNot Nothing Then
                Cn.Close()
                Cn = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the entry's ledger rows for this sp_type, its item line and then its header, in one transaction.
    ''' Returns 1 on commit and 0 on any error, without showing a message.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer

        Dim CnStr As String = All_sSQL_Strg
        Dim Cn As New SqlClient.SqlConnection(CnStr)
        Dim Da As New SqlClient.SqlDataAdapter
        Dim Cb As New SqlClient.SqlCommandBuilder
        Dim Tr As SqlClient.SqlTransaction
        Dim Cm As SqlClient.SqlCommand = Cn.CreateCommand
        Cn.Open()
        Tr = Cn.BeginTransaction

        Try
            Cm.Transaction = Tr
            ' The single parameter added here serves every delete statement, since the command
            ' object is shared.
            Cm.Parameters.AddWithValue("@ent_no", P_EntNo)

            ' Ledger rows go first and are limited to this sp_type; rows with other sp_type values
            ' under the same ent_no are kept.
            Cm.CommandText = "delete from " & JS_Validation.TABLE_TRANDATA & " where " & ccc_co_query & " and ent_no=@ent_no and sp_type='" & TABLE_SPTYPE & "'"
            Cm.ExecuteNonQuery()

            ' Every item row for the entry is removed, with no sp_type filter.
            Cm.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
            Cm.ExecuteNonQuery()

            ' The header row goes last, after its dependent ledger and item rows.
            Cm.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
            Cm.ExecuteNonQuery()

            Tr.Commit()
            Return 1
        Catch ex As Exception
            ' Any failed delete undoes the earlier ones in this call, so either all three row sets
            ' remain or none do.
            Tr.Rollback()
            Return 0

        Finally

            If Cn IsNot Nothing Then
                Cn.Close()
                Cn = Nothing
            End If
        End Try

    End Function


End Class
End Namespace
