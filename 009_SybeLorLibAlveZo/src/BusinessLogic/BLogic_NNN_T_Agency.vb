' Loads, saves and deletes one agency bill, which is spread over a header row in T_AGENCY, item
' rows in T_AGENCY_ITEM and a pair of ledger rows in T_AGENCY_TRANDATA. GetDataObj maps the first
' row of a query result onto an Obj_T_Agency. SaveData_ROLL first settles the entry number, then
' builds all three sets of rows in memory and hands them to SaveFinal_ROLL, which writes them in
' one SQL transaction. DataDelete_ROLL removes the same three sets in one transaction. The entry
' number (lEntno) is the only link between the three tables, so it must be fixed before any item
' or ledger row is built.
Imports SybeLor.LibAlveZo.Objects
Imports EltaNex
Namespace BusinessLogic
Public Class BLogic_NNN_T_Agency

#Region "Variables"
    ''' <summary>
    ''' Used only by GetDataObj; the save path creates its own DataAccess instance.
    ''' </summary>
    Dim Obj_DataAccess As New DataAccess
    ''' <summary>
    ''' Header and item table names, used both for schema loading and in the generated SQL.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "T_AGENCY"
    Private Shared ReadOnly TABLE_NAME_DTL As String = "T_AGENCY_ITEM"
    ''' <summary>
    ''' The SL and PU values are written to sp_type, tr_type and cbj of the two ledger rows. Both
    ''' delete filters match on the two sp_type values, so a change here must keep saving and
    ''' deleting in agreement.
    ''' </summary>
    Private Shared ReadOnly TABLE_SL_SPTYPE As String = "1SL"
    Private Shared ReadOnly TABLE_SL_TRTYPE As String = "SL"
    Private Shared ReadOnly TABLE_SL_CBJ As String = "SL"
    Private Shared ReadOnly TABLE_PU_SPTYPE As String = "1PU"
    Private Shared ReadOnly TABLE_PU_TRTYPE As String = "PU"
    Private Shared ReadOnly TABLE_PU_CBJ As String = "PU"
    Private Shared ReadOnly TABLE_T_AGENCY_TRANDATA As String = "T_AGENCY_TRANDATA"

#End Region

    ''' <summary>
    ''' P_Table and P_Query are untyped and are passed straight to GetRecordsByQuery. Only row 0 is
    ''' read and any further rows are ignored. When the query returns no rows the result is Nothing,
    ''' so callers must check for it before use.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Agency
        ' This empty table is replaced at once by the query result.
        Dim tblData As New DataTable
        tblData = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim Obj_T_Agency As New Obj_T_Agency
        If tblData.Rows.Count > 0 Then
            ' Numeric fields go through Val on the text form. A DBNull or blank cell therefore
            ' becomes 0, and "12.5x" becomes 12.5. Text and date fields are kept as strings, so a
            ' null becomes an empty string.
            Obj_T_Agency.T_ENT_NO = Val(tblData.Rows(0)("ent_no").ToString)
            Obj_T_Agency.T_CO_PATH = tblData.Rows(0)("co_path").ToString
            Obj_T_Agency.T_TR_CODE = Val(tblData.Rows(0)("tr_code").ToString)
            Obj_T_Agency.T_SRAL_NO = Val(tblData.Rows(0)("sral_no").ToString)
            Obj_T_Agency.T_NCBILL_NO = tblData.Rows(0)("ncbill_no").ToString
            Obj_T_Agency.T_BILL_DATE = tblData.Rows(0)("bill_date").ToString
            Obj_T_Agency.T_NCCHLN_NO = tblData.Rows(0)("ncchln_no").ToString
            Obj_T_Agency.T_CHLN_DATE = tblData.Rows(0)("chln_date").ToString
            Obj_T_Agency.T_ORD_NO = tblData.Rows(0)("ord_no").ToString
            Obj_T_Agency.T_ORD_DATE = tblData.Rows(0)("ord_date").ToString
            Obj_T_Agency.T_LOT_NO = tblData.Rows(0)("lot_no").ToString
            Obj_T_Agency.T_DL_CODE = Val(tblData.Rows(0)("dl_code").ToString)
            Obj_T_Agency.T_AC_CODE = Val(tblData.Rows(0)("ac_code").ToString)
            Obj_T_Agency.T_BR_CODE = Val(tblData.Rows(0)("br_code").ToString)
            Obj_T_Agency.T_TRNS_CODE = Val(tblData.Rows(0)("trns_code").ToString)
            Obj_T_Agency.T_ST_CODE = Val(tblData.Rows(0)("st_code").ToString)
            Obj_T_Agency.T_HASTE = tblData.Rows(0)("haste").ToString
            Obj_T_Agency.T_TO_PCS = Val(tblData.Rows(0)("to_pcs").ToString)
            Obj_T_Agency.T_TO_QTY = Val(tblData.Rows(0)("to_qty").ToString)
            Obj_T_Agency.T_TO_QTY1 = Val(tblData.Rows(0)("to_qty1").ToString)
            Obj_T_Agency.T_TO_KGS = Val(tblData.Rows(0)("to_kgs").ToString)
            Obj_T_Agency.T_SUB_TOT = Val(tblData.Rows(0)("sub_tot").ToString)
            Obj_T_Agency.T_NET_TOT = Val(tblData.Rows(0)("net_tot").ToString)
            Obj_T_Agency.T_ROUND_OFF = Val(tblData.Rows(0)("round_off").ToString)
            Obj_T_Agency.T_LR_NO = tblData.Rows(0)("lr_no").ToString
            Obj_T_Agency.T_LR_DATE = tblData.Rows(0)("lr_date").ToString
            Obj_T_Agency.T_WEIGHT = Val(tblData.Rows(0)("weight").ToString)
            Obj_T_Agency.T_FREIGHT = Val(tblData.Rows(0)("freight").ToString)
            Obj_T_Agency.T_DUE_DAYS = Val(tblData.Rows(0)("due_days").ToString)
            Obj_T_Agency.T_DUE_DATE = tblData.Rows(0)("due_date").ToString
            Obj_T_Agency.T_STATUS = tblData.Rows(0)("status").ToString
            Obj_T_Agency.T_REMARK_1 = tblData.Rows(0)("remark_1").ToString
            Obj_T_Agency.T_REMARK_2 = tblData.Rows(0)("remark_2").ToString
            Obj_T_Agency.T_AL_HEAD1 = tblData.Rows(0)("al_head1").ToString
            Obj_T_Agency.T_AL_HEAD2 = tblData.Rows(0)("al_head2").ToString
            Obj_T_Agency.T_PM_1 = tblData.Rows(0)("pm_1").ToString
            Obj_T_Agency.T_PM_2 = tblData.Rows(0)("pm_2").ToString
            Obj_T_Agency.T_PER_1 = Val(tblData.Rows(0)("per_1").ToString)
            Obj_T_Agency.T_AMT_1 = Val(tblData.Rows(0)("amt_1").ToString)
            Obj_T_Agency.T_PER_2 = Val(tblData.Rows(0)("per_2").ToString)
            Obj_T_Agency.T_AMT_2 = Val(tblData.Rows(0)("amt_2").ToString)
            Obj_T_Agency.T_OPEN_CLOSE = tblData.Rows(0)("open_close").ToString
            Obj_T_Agency.T_GST_PER = Val(tblData.Rows(0)("GST_PER").ToString)
            Obj_T_Agency.T_GST_AMT = Val(tblData.Rows(0)("GST_AMT").ToString)
            Obj_T_Agency.T_OTH_PER = Val(tblData.Rows(0)("OTH_PER").ToString)
            Obj_T_Agency.T_OTH_AMT = Val(tblData.Rows(0)("OTH_AMT").ToString)
            Obj_T_Agency.T_COMMI_PER = Val(tblData.Rows(0)("COMMI_PER").ToString)
            Obj_T_Agency.T_COMMI_AMT = Val(tblData.Rows(0)("COMMI_AMT").ToString)
            Obj_T_Agency.T_TAXABLE_AMT = Val(tblData.Rows(0)("TAXABLE_AMT").ToString)
            Obj_T_Agency.T_TCS_PER = Val(tblData.Rows(0)("TCS_PER").ToString)
            Obj_T_Agency.T_TCS_AMT = Val(tblData.Rows(0)("TCS_AMT").ToString)
            Obj_T_Agency.T_RD_RATE = Val(tblData.Rows(0)("RD_RATE").ToString)
            Obj_T_Agency.T_RD_AMT = Val(tblData.Rows(0)("RD_AMT").ToString)

            ' These columns are not header fields. The query passed in must return them, or the
            ' row lookup throws an ArgumentException.
            Obj_T_Agency.T_BOOK_NAME = tblData.Rows(0)("BOOK").ToString
            Obj_T_Agency.T_AC_NAME = tblData.Rows(0)("BUYER").ToString
            Obj_T_Agency.T_DL_NAME = tblData.Rows(0)("SUPPLIER").ToString
            Obj_T_Agency.T_BR_NAME = tblData.Rows(0)("b_name").ToString
            Obj_T_Agency.T_ST_NAME = tblData.Rows(0)("st_name").ToString
            Obj_T_Agency.T_TRNS_NAME = tblData.Rows(0)("trns_name").ToString
        Else
            Obj_T_Agency = Nothing
        End If
        Return Obj_T_Agency
    End Function
#Region "Save/Update Data"
    ''' <summary>
    ''' Saves the bill header, its item lines and the sales/purchase transaction rows.
    ''' </summary>
    ''' <param name="objAddress"></param>
    ''' <param name="P_Dgv"></param>
    ''' <param name="P_Tmp_Data_Table"></param>
    ''' <param name="P_BtnClick"></param>
    ''' <param name="P_SerialAuto"></param>
    ''' <returns>1 when saved, 0 on error, -1 when the record to update is not found</returns>
    Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Agency,
                           ByVal P_Dgv As Js_DataGridView.Js1_DataGridView,
                           ByVal P_Tmp_Data_Table As DataTable,
                             ByVal P_BtnClick As Integer,
                           ByVal P_SerialAuto As String) As Integer


        ' P_BtnClick = 1 turns on the serial renumbering below, and P_BtnClick = 2 makes
        ' SaveFinal_ROLL delete the entry's old item and ledger rows before inserting new ones.
        ' Any other value does neither.
        Dim dt_Main_Table As DataTable = Nothing
        Dim dr_Main_Table As DataRow
        ' The entry number that the header, item and ledger rows all share. It is set either from
        ' the fetched entry or from the new maximum.
        Dim lEntno As Integer 'Edit on 28/04/2011
        Dim tmp_tr_code As Integer
        Dim tmp_NcBill_no As String
        Dim tmp_Bill_Date As String
        Dim Obj_DataAccess_FR_Auto As DataAccess = Nothing
        Obj_DataAccess_FR_Auto = New DataAccess
        Dim tblAuto As DataTable
        Dim rAuto As Integer

        '*************FOR AUTO SRNO
        'For Duplicate Sral No. in Edit Mode 
        If P_BtnClick = 1 Then
            ' Reads the highest serial for the current co_path. With no rows, MAX yields NULL, Val
            ' turns it into 0, and an automatic serial then starts at 1.
            tblAuto = New DataTable
            tblAuto = Obj_DataAccess_FR_Auto.GetDataByReader("SELECT MAX(SRAL_NO) MAX_SRAL_NO FROM T_AGENCY " &
                                                             "WHERE CO_PATH='" & EltaNex.EltaNex.ccc_co_path & "'", Nothing)
            If tblAuto.Rows.Count > 0 Then
                rAuto = Val(tblAuto.Rows(0)("MAX_SRAL_NO").ToString)
            End If
            tblAuto = Nothing

            'Added on 24/05/2011 
            If P_SerialAuto = "A" Then
                ' Only in automatic mode. A serial above the current maximum is kept, and anything
                ' else is replaced by max + 1. Example: with a maximum of 40, an entered 38
                ' becomes 41 while an entered 45 stays 45.
                If objAddress.T_SRAL_NO > rAuto Then
                Else
                    objAddress.T_SRAL_NO = rAuto + 1
                End If
            End If
        End If
        '***********END


        '*******Start Main Table*******
        Try
            'If .T_ENT_NO = 0 The Bill is new.so check Bill by NcBilll_No.
            'if .T_ENT_NO <> 0 then bill exist cant be check Ncbill_No because Ncbill_No can be change(for angle number)
            'in Exist bill so check by Ent_No
            If objAddress.T_ENT_NO <> 0 Then
                'Fetch and Store Existing Data into datatable to update.
                dt_Main_Table = Obj_DataAccess_FR_Auto.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                ' An existing entry that can no longer be found returns -1 before anything is
                ' written.
                If dt_Main_Table Is Nothing OrElse dt_Main_Table.Rows.Count = 0 Then
                    Return -1
                Else
                    ' The fetched row is edited in place, so the adapter will send an UPDATE for
                    ' it. A row from NewRow is added to the table below and goes out as an INSERT.
                    dr_Main_Table = dt_Main_Table.Rows(0)
                End If
            Else
                'Create new datatable to Insert into Table
                dt_Main_Table = Obj_DataAccess_FR_Auto.GetSchema(TABLE_NAME)
                'Create new record to insert in table.
                dr_Main_Table = dt_Main_Table.NewRow
            End If

            tmp_tr_code = objAddress.T_TR_CODE
            ' Bill number and date are captured here and reused for every item row.
            tmp_NcBill_no = objAddress.T_NCBILL_NO
            tmp_Bill_Date = objAddress.T_BILL_DATE

            ' CO_PATH always comes from the shared ccc_co_path value, never from the object.
            dr_Main_Table("CO_PATH") = EltaNex.EltaNex.ccc_co_path
            ' ''Added/Modified for Save Post/ Save button.

            dr_Main_Table("ENT_NO") = objAddress.T_ENT_NO
            dr_Main_Table("TR_CODE") = objAddress.T_TR_CODE
            dr_Main_Table("SRAL_NO") = objAddress.T_SRAL_NO
            dr_Main_Table("NCBILL_NO") = objAddress.T_NCBILL_NO
            dr_Main_Table("BILL_DATE") = objAddress.T_BILL_DATE
            dr_Main_Table("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            dr_Main_Table("CHLN_DATE") = objAddress.T_CHLN_DATE
            dr_Main_Table("ORD_NO") = objAddress.T_ORD_NO
            dr_Main_Table("ORD_DATE") = objAddress.T_ORD_DATE
            dr_Main_Table("LOT_NO") = objAddress.T_LOT_NO

            dr_Main_Table("DL_CODE") = objAddress.T_DL_CODE
            dr_Main_Table("AC_CODE") = objAddress.T_AC_CODE
            dr_Main_Table("BR_CODE") = objAddress.T_BR_CODE
            dr_Main_Table("TRNS_CODE") = objAddress.T_TRNS_CODE
            dr_Main_Table("ST_CODE") = objAddress.T_ST_CODE
            dr_Main_Table("HASTE") = objAddress.T_HASTE

            dr_Main_Table("TO_PCS") = objAddress.T_TO_PCS
            dr_Main_Table("TO_QTY") = objAddress.T_TO_QTY
            dr_Main_Table("TO_QTY1") = objAddress.T_TO_QTY1
            dr_Main_Table("TO_KGS") = objAddress.T_TO_KGS
            dr_Main_Table("SUB_TOT") = objAddress.T_SUB_TOT
            dr_Main_Table("NET_TOT") = objAddress.T_NET_TOT
            dr_Main_Table("ROUND_OFF") = objAddress.T_ROUND_OFF

            dr_Main_Table("LR_NO") = objAddress.T_LR_NO
            dr_Main_Table("LR_DATE") = objAddress.T_LR_DATE
            dr_Main_Table("WEIGHT") = objAddress.T_WEIGHT
            dr_Main_Table("FREIGHT") = objAddress.T_FREIGHT
            dr_Main_Table("DUE_DAYS") = objAddress.T_DUE_DAYS
            dr_Main_Table("DUE_DATE") = objAddress.T_DUE_DATE

            dr_Main_Table("STATUS") = objAddress.T_STATUS
            dr_Main_Table("REMARK_1") = objAddress.T_REMARK_1
            dr_Main_Table("REMARK_2") = objAddress.T_REMARK_2
            dr_Main_Table("AL_HEAD1") = objAddress.T_AL_HEAD1
            dr_Main_Table("AL_HEAD2") = objAddress.T_AL_HEAD2

            dr_Main_Table("PM_1") = objAddress.T_PM_1
            dr_Main_Table("PM_2") = objAddress.T_PM_2
            dr_Main_Table("PER_1") = objAddress.T_PER_1
            dr_Main_Table("AMT_1") = objAddress.T_AMT_1
            dr_Main_Table("PER_2") = objAddress.T_PER_2
            dr_Main_Table("AMT_2") = objAddress.T_AMT_2

            dr_Main_Table("GST_PER") = objAddress.T_GST_PER
            dr_Main_Table("GST_AMT") = objAddress.T_GST_AMT

            dr_Main_Table("OTH_PER") = objAddress.T_OTH_PER
            dr_Main_Table("OTH_AMT") = objAddress.T_OTH_AMT

            dr_Main_Table("COMMI_PER") = objAddress.T_COMMI_PER
            dr_Main_Table("COMMI_AMT") = objAddress.T_COMMI_AMT

            dr_Main_Table("TCS_PER") = objAddress.T_TCS_PER
            dr_Main_Table("TCS_AMT") = objAddress.T_TCS_AMT

            dr_Main_Table("RD_RATE") = objAddress.T_RD_RATE
            dr_Main_Table("RD_AMT") = objAddress.T_RD_AMT

            dr_Main_Table("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT

            dr_Main_Table("T_ADD") = objAddress.T_T_ADD
            dr_Main_Table("T_LESS") = objAddress.T_T_LESS

            dr_Main_Table("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            ' BOOK_NO and STATUS_SUPPLIER are reset to these fixed values on every save, updates
            ' included.
            dr_Main_Table("BOOK_NO") = 0
            dr_Main_Table("STATUS_SUPPLIER") = "P"
            If objAddress.T_ENT_NO = 0 Then
                ' A new entry takes the table maximum plus one. Example: with a maximum of 120,
                ' the row and lEntno get 121 while objAddress.T_ENT_NO keeps 120. From here on,
                ' lEntno holds the saved number.
                objAddress.T_ENT_NO = Obj_DataAccess_FR_Auto.GetMaxID(TABLE_NAME, "ENT_NO")
                dr_Main_Table("ENT_NO") = objAddress.T_ENT_NO + 1
                lEntno = objAddress.T_ENT_NO + 1
                ' Only a new row needs adding, because the fetched row already belongs to
                ' dt_Main_Table.
                dt_Main_Table.Rows.Add(dr_Main_Table)

            Else
                lEntno = objAddress.T_ENT_NO
            End If
        Catch ex As Exception
            ' Nothing has been written to the database yet, since every write happens in
            ' SaveFinal_ROLL.
            MsgBox(ex.Message)
            Return 0
        End Try

        '*****Main table End*******

        ''''''''''''''''''''''''''''''''''''''''''''
        '----Item Detail Data Table-------''
        ''''''''''''''''''''''''''''''''''''''''''''

        Dim Obj_TrnItem As New Obj_T_Ag_Item
        ' Stays Nothing when the grid has no data rows.
        Dim dt_Detail_Table As DataTable = Nothing
        Dim dr_Detail_Table As DataRow
        Try
            ' The grid's last row is always left out. Example: with 4 grid rows, indexes 0 to 2
            ' are saved as SR_NO 1 to 3, and a grid with 1 row saves none.
            For Dtl_Row As Integer = 0 To P_Dgv.Rows.Count - 2
                ' The item schema is loaded once, on the first pass.
                If Dtl_Row = 0 Then
                    'Create new datatable to Insert into Table
                    dt_Detail_Table = Obj_DataAccess_FR_Auto.GetSchema(TABLE_NAME_DTL)
                End If

                'Create new record to insert in table.
                dr_Detail_Table = dt_Detail_Table.NewRow

                dr_Detail_Table("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                dr_Detail_Table("ENT_NO") = lEntno
                ' Serials are renumbered from grid position on every save, so they do not keep
                ' earlier values.
                dr_Detail_Table("SR_NO") = Dtl_Row + 1
                dr_Detail_Table("TR_TYPE") = "SL"

                dr_Detail_Table("TR_CODE") = objAddress.T_TR_CODE
                dr_Detail_Table("NCBILL_NO") = tmp_NcBill_no.ToString
                dr_Detail_Table("BILL_DATE") = tmp_Bill_Date.ToString

                ' Code and text cells are copied as raw cell values, while the numeric cells below
                ' go through Val.
                dr_Detail_Table("ITEM_CODE") = P_Dgv.Item("col_item_cd", Dtl_Row).Value
                dr_Detail_Table("IT_DISC1") = P_Dgv.Item("col_rem1", Dtl_Row).Value
                dr_Detail_Table("IT_DISC2") = P_Dgv.Item("col_rem2", Dtl_Row).Value

                dr_Detail_Table("IT_FLD") = Val(P_Dgv.Item("col_fold", Dtl_Row).Value)
                dr_Detail_Table("IT_CUT") = Val(P_Dgv.Item("col_cut", Dtl_Row).Value)
                dr_Detail_Table("IT_PCS") = Val(P_Dgv.Item("col_pcs", Dtl_Row).Value)
                dr_Detail_Table("IT_QTY") = Val(P_Dgv.Item("col_qty", Dtl_Row).Value)
                dr_Detail_Table("IT_QTY1") = Val(P_Dgv.Item("col_qty1", Dtl_Row).Value)
                ' IT_KGS, FOLD_PER and FOLD_AMT are always saved as 0.
                dr_Detail_Table("IT_KGS") = 0
                dr_Detail_Table("IT_RATE") = Val(P_Dgv.Item("col_rate", Dtl_Row).Value)
                dr_Detail_Table("UNIT_CODE") = Val(P_Dgv.Item("col_unit_cd", Dtl_Row).Value)

                dr_Detail_Table("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", Dtl_Row).Value)
                dr_Detail_Table("XX_ENT_NO") = Val(P_Dgv.Item("col_xx_ent_no", Dtl_Row).Value)
                dr_Detail_Table("XX_SR_NO") = Val(P_Dgv.Item("col_xx_sr_no", Dtl_Row).Value)
                dr_Detail_Table("IT_NET_AMOUNT") = Val(P_Dgv.Item("col_net_amt", Dtl_Row).Value)

                dr_Detail_Table("FOLD_PER") = 0
                dr_Detail_Table("FOLD_AMT") = 0


                dr_Detail_Table("STOCK_CP") = P_Dgv.Item("col_stock_cp", Dtl_Row).Value
                dr_Detail_Table("RD_RATE1") = Val(P_Dgv.Item("col_rd_rate1", Dtl_Row).Value)
                dr_Detail_Table("RD_AMT1") = Val(P_Dgv.Item("col_rd_amt1", Dtl_Row).Value)
                dr_Detail_Table("DIS_PER1") = Val(P_Dgv.Item("col_dis_per1", Dtl_Row).Value)
                dr_Detail_Table("DIS_AMT1") = Val(P_Dgv.Item("col_dis_amt1", Dtl_Row).Value)
                dr_Detail_Table("DIS_PER2") = Val(P_Dgv.Item("col_dis_per2", Dtl_Row).Value)
                dr_Detail_Table("DIS_AMT2") = Val(P_Dgv.Item("col_dis_amt2", Dtl_Row).Value)
                dr_Detail_Table("ADD_PER1") = Val(P_Dgv.Item("col_add_per1", Dtl_Row).Value)
                dr_Detail_Table("ADD_AMT1") = Val(P_Dgv.Item("col_add_amt1", Dtl_Row).Value)
                '-------------------
                dr_Detail_Table("IT_CASES") = Val(P_Dgv.Item("COL_IT_CASES", Dtl_Row).Value)
                dr_Detail_Table("IT_PACKING") = P_Dgv.Item("COL_it_Packing", Dtl_Row).Value
                dr_Detail_Table("IT_PACK_PCS") = Val(P_Dgv.Item("COL_it_PackPcs", Dtl_Row).Value)
                ' If the grid lacks either order-reference column, the lookup throws and is
                ' swallowed. Those fields are then left unset (the second one as well when the
                ' first fails), and the row is still saved.
                Try
                    dr_Detail_Table("XX_SL_ORD_NO") = P_Dgv.Item("col_ref_Orderno", Dtl_Row).Value
                    dr_Detail_Table("XX_SL_ORD_SRNO") = P_Dgv.Item("col_ref_OrderSrno", Dtl_Row).Value
                Catch ex As Exception
                End Try

                dt_Detail_Table.Rows.Add(dr_Detail_Table)
            Next

        Catch ex As Exception
            ' As above, no database write has happened yet at this point.
            MsgBox(ex.Message)
            Return 0
        End Try

        '**End Detail Data

        '***Transaction Data***

        Dim varPEND As String

        ' The ledger status defaults to "P" and becomes "C" only when the net total equals the sum
        ' of adjust minus the sum of tot_disc over the 1SL cash rows for this entry with new =
        ' 'N'. Example: net 5000, adjust 5200, discount 200 gives 5000, so the status is "C".
        varPEND = "P"
        Dim dt_TblSl_Pd As New DataTable

        dt_TblSl_Pd = Obj_DataAccess_FR_Auto.GetDataByReader("select sum(adjust)-sum(tot_disc) as Adjust_Amt " &
                                                     "from T_AGENCY_CASH_RPD " &
                                                     "where co_path='" & EltaNex.EltaNex.ccc_co_path & "' and sp_type = '" & TABLE_SL_SPTYPE & "' and xx_ent = " & lEntno & " and new='N'", Nothing)

        If dt_TblSl_Pd.Rows.Count > 0 Then
            ' An exact Double comparison. For a new entry there are no cash rows, the SUM is NULL
            ' and reads as 0, so the status becomes "C" only when the net total is 0.
            If CType(objAddress.T_NET_TOT, Double) = Val(dt_TblSl_Pd.Rows(0)("Adjust_Amt").ToString) Then
                varPEND = "C"
            End If
        End If

        dt_TblSl_Pd = Nothing


        '***End Transaction Data***

        Dim dt_Data As DataTable = Nothing
        Dim dr_Data As DataRow
        Try
            ' Both ledger rows are built in one table from the same schema, so a single adapter
            ' call inserts them together.
            dt_Data = Obj_DataAccess_FR_Auto.GetSchema(TABLE_T_AGENCY_TRANDATA)

            ''''''''''''''''''''''''''''''
            '''Sales Transaction Data"""''
            ''''''''''''''''''''''''''''''

            'Create new record to insert in table.
            dr_Data = dt_Data.NewRow()
            ' Sales side: the net total is on the debit, tr_code is the DL code and ac_code is the
            ' AC code.
            dr_Data("co_path") = EltaNex.EltaNex.ccc_co_path
            dr_Data("co_code") = EltaNex.EltaNex.ccc_co_code
            dr_Data("ent_no") = lEntno
            dr_Data("ent_date") = objAddress.T_BILL_DATE
            dr_Data("tr_type") = TABLE_SL_TRTYPE   '"SL"
            ' Both ledger rows carry sr_no 0 and share the same pend status.
            dr_Data("sr_no") = 0
            dr_Data("ncbill_no") = objAddress.T_NCBILL_NO
            dr_Data("tr_code") = objAddress.T_DL_CODE
            dr_Data("ac_code") = objAddress.T_AC_CODE
            dr_Data("dr_amount") = objAddress.T_NET_TOT
            dr_Data("cr_amount") = 0.0
            dr_Data("remark_1") = objAddress.T_REMARK_1
            dr_Data("remark_2") = ""


            dr_Data("sp_type") = TABLE_SL_SPTYPE  '"1SL"
            dr_Data("cbj") = TABLE_SL_CBJ    '"SL"

            dr_Data("pend") = varPEND    '"P"

            dr_Data("bill_no") = 0
            dr_Data("chq_sele") = 0
            dr_Data("cr_amt") = 0
            dr_Data("db_amt") = 0
            dr_Data("chq_code") = 0
            dr_Data("cb_ent") = 0
            dr_Data("tik_un") = 0

            dt_Data.Rows.Add(dr_Data)

            ''''''''''''''''''''''''''''
            '''Purchase Transaction Data"""''
            ''''''''''''''''''''''''''''
            'Create new record to insert in table.
            dr_Data = dt_Data.NewRow()
            ' Purchase side: a mirror of the sales row, with the two codes swapped and the net
            ' total moved to the credit column, so the pair balances.
            dr_Data("co_path") = EltaNex.EltaNex.ccc_co_path
            dr_Data("co_code") = EltaNex.EltaNex.ccc_co_code
            dr_Data("ent_no") = lEntno
            dr_Data("ent_date") = objAddress.T_BILL_DATE
            dr_Data("tr_type") = TABLE_PU_TRTYPE   '"PU"
            dr_Data("sr_no") = 0
            dr_Data("ncbill_no") = objAddress.T_NCBILL_NO
            dr_Data("tr_code") = objAddress.T_AC_CODE
            dr_Data("ac_code") = objAddress.T_DL_CODE
            dr_Data("dr_amount") = 0.0
            dr_Data("cr_amount") = objAddress.T_NET_TOT
            dr_Data("remark_1") = objAddress.T_REMARK_1
            dr_Data("remark_2") = ""


            dr_Data("sp_type") = TABLE_PU_SPTYPE  '"1PU"
            dr_Data("cbj") = TABLE_PU_CBJ    '"PU"

            dr_Data("pend") = varPEND    '"P"

            dr_Data("bill_no") = 0
            dr_Data("chq_sele") = 0
            dr_Data("cr_amt") = 0
            dr_Data("db_amt") = 0
            dr_Data("chq_code") = 0
            dr_Data("cb_ent") = 0
            dr_Data("tik_un") = 0

            dt_Data.Rows.Add(dr_Data)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ' Passed ByRef. SaveFinal_ROLL sets it only when its transaction fails.
        Dim hasError As Boolean = False

        ' Every database write for the save happens in this one call.
        SaveFinal_ROLL(dt_Main_Table, dt_Detail_Table, dt_Data, lEntno, P_BtnClick, hasError)
        If hasError Then
            Return 0
        Else
            Return 1
        End If
    End Function

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Parameters are untyped, so the adapter calls bind late. The order is: header update; for
    ''' P_BtnClick 2, delete the entry's old ledger rows and insert the new pair; for 2, delete the
    ''' old item rows and insert the new ones; then commit. Everything runs on one connection and
    ''' one transaction, so a failure at any step rolls back all of them.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_TranData_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)
        Dim sSQL_Strg As String

        ' The connection string is taken from All_sSQL_Strg.
        sSQL_Strg = All_sSQL_Strg
        Dim myConnection As New SqlClient.SqlConnection(sSQL_Strg)
        Dim myDataAdapter As New SqlClient.SqlDataAdapter
        Dim myCommandBuilder As New SqlClient.SqlCommandBuilder

        Dim myTrans As SqlClient.SqlTransaction
        Dim myCommand As SqlClient.SqlCommand = myConnection.CreateCommand
        ' Open and BeginTransaction sit outside the Try, so a failure here reaches the caller as
        ' an exception and p_HasError is not set.
        myConnection.Open()
        myTrans = myConnection.BeginTransaction()
        Try
            'Save the datatable information to Main table. 
            myCommand.Transaction = myTrans
            myCommand.CommandType = CommandType.Text
            ' The command builder derives INSERT and UPDATE commands from this select. The same
            ' myCommand, already enlisted in myTrans, is reused for every step.
            myCommand.CommandText = "select * from " & TABLE_NAME & ""
            myDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
            myCommandBuilder = New SqlClient.SqlCommandBuilder(myDataAdapter)
            ' Only changed rows are sent: an added header becomes an INSERT and an edited one an
            ' UPDATE.
            myDataAdapter.Update(P_Dt_Main_Table)

            If P_BtnClick = 2 Then
                ' This parameter stays on myCommand and is reused by the item delete further down,
                ' which runs under the same P_BtnClick condition.
                myCommand.Parameters.AddWithValue("@ENT_NO", P_EntNo)
                ' Removes only this entry's 1PU and 1SL ledger rows, with ccc_co_query appended as
                ' a where condition.
                myCommand.CommandText = "delete from " & TABLE_T_AGENCY_TRANDATA & " where " & ccc_co_query & " and ent_no=@ENT_NO and sp_type IN ('" & TABLE_PU_SPTYPE & "','" & TABLE_SL_SPTYPE & "')"
                myCommand.ExecuteNonQuery()
            End If

            myCommand.CommandType = CommandType.Text
            myCommand.CommandText = "select * from " & TABLE_T_AGENCY_TRANDATA & ""
            myDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
            myCommandBuilder = New SqlClient.SqlCommandBuilder(myDataAdapter)
            ' All rows in this table are new and are inserted. An edit saved without P_BtnClick 2
            ' keeps the old pair and adds a new pair beside it.
            myDataAdapter.Update(P_Dt_TranData_Table)

            'Added on 25/04/2011 for Add problem....
            If P_BtnClick = 2 Then
                ' Old item rows are cleared so that the renumbered grid rows can be inserted
                ' without clashing.
                myCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
                myCommand.ExecuteNonQuery()
            End If
            'Save the datatable information to Detail table
            myCommand.CommandText = "select * from " & TABLE_NAME_DTL & ""
            myDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
            myCommandBuilder = New SqlClient.SqlCommandBuilder(myDataAdapter)
            ' When the grid had no data rows the table is Nothing and this call throws, so the
            ' whole save rolls back and at least one item row is needed.
            myDataAdapter.Update(P_Dt_Detail_Table)

            myTrans.Commit()

        Catch ex As Exception
            ' Rolls back the header and ledger writes as well, flags the caller and shows the
            ' error.
            myTrans.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' Runs on success and on failure, so the connection is always closed.
            If myConnection IsNot Nothing Then
                myConnection.Close()
                myConnection = Nothing
            End If
        End Try
    End Sub
#End Region


#Region "Delete Data"
    ''' <summary>
    ''' Deletes item rows first, then ledger rows, then the header, all in one transaction. It
    ''' returns 1 after the commit and 0 on any failure, without showing a message.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer

        'Delete record from the Main  Table. 

        Dim sSQL_Strg As String
        sSQL_Strg = All_sSQL_Strg
        Dim myConnection As New SqlClient.SqlConnection(sSQL_Strg)
        Dim myDataAdapter As New SqlClient.SqlDataAdapter
        Dim myCommandBuilder As New SqlClient.SqlCommandBuilder

        Dim myTrans As SqlClient.SqlTransaction
        Dim myCommand As SqlClient.SqlCommand = myConnection.CreateCommand
        myConnection.Open()
        myTrans = myConnection.BeginTransaction()
        Try
            myCommand.Transaction = myTrans
            ' One parameter serves all three deletes.
            myCommand.Parameters.AddWithValue("@ENT_NO", P_EntNo)

            'Delete the Detail table rows
            myCommand.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
            myCommand.ExecuteNonQuery()
            'Delete the Transaction table rows
            myCommand.CommandText = "delete from " & TABLE_T_AGENCY_TRANDATA & " where " & ccc_co_query & " and ent_no=@ENT_NO and sp_type IN ('" & TABLE_PU_SPTYPE & "','" & TABLE_SL_SPTYPE & "')"
            myCommand.ExecuteNonQuery()

            ' The header goes last, once its item and ledger rows are gone.
            myCommand.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ENT_NO"
            myCommand.ExecuteNonQuery()

            myTrans.Commit()

            Return 1

        Catch ex As Exception
            myTrans.Rollback()
            ' A failed delete leaves all three tables unchanged.
            Return 0
        Finally
            If myConnection IsNot Nothing Then
                myConnection.Close()
                myConnection = Nothing
            End If
        End Try

    End Function
#End Region

End Class
End Namespace
