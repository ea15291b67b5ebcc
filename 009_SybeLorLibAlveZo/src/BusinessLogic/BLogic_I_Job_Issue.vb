' Reads and writes job-issue entries kept as rows of I_JOB_ISSUE, with per-piece detail rows in
' I_JOB_DT. GetDataObj copies the first row of a query result into an Obj_I_Job_Issue. SaveDataObj
' settles the entry number, builds one new I_JOB_ISSUE row per grid line and one I_JOB_DT row per
' row of a temporary table, then passes them to SaveFinal_ROLL. SaveFinal_ROLL writes everything
' in one SQL transaction, first deleting the entry's old rows when an edit is saved, and
' DataDelete_ROLL removes an entry from both tables the same way. All of them depend on the shared
' values ccc_co_path, ccc_co_code, the filter clause ccc_co_query and the connection string
' All_sSQL_Strg, which must be set before any call.
Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.Objects
Imports EltaNex.EltaNex
Imports Js_DataGridView
Namespace BusinessLogic
Public Class BLogic_I_Job_Issue
    ''' <summary>
    ''' Data access helper used only by GetDataObj; SaveDataObj creates its own instance.
    ''' </summary>
    Private Obj_DataAccess As New DataAccess
    ''' <summary>
    ''' Table name, also concatenated directly into the SQL text built in SaveFinal_ROLL and
    ''' DataDelete_ROLL.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "I_JOB_ISSUE"
    ''' <summary>
    ''' Runs P_Query against P_Table and copies only the first returned row. The query must return
    ''' every column read below, including J_NAME, P_NAME, B_NAME and TRNS_NAME, or the column
    ''' lookup throws. Returns Nothing when no row matches, so callers must check before use.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_I_Job_Issue
        Dim dt As New DataTable
        ' The empty DataTable created above is replaced by the one returned here.
        dt = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim rObj_I_Job_Issue As New Obj_I_Job_Issue
        If dt.Rows.Count > 0 Then
            rObj_I_Job_Issue.T_CO_PATH = dt.Rows(0)("CO_PATH").ToString
            rObj_I_Job_Issue.T_ENT_NO = dt.Rows(0)("ENT_NO").ToString
            rObj_I_Job_Issue.T_TR_CODE = dt.Rows(0)("TR_CODE").ToString
            rObj_I_Job_Issue.T_RE_FINISH = dt.Rows(0)("RE_FINISH").ToString
            rObj_I_Job_Issue.T_CHLN_NO = dt.Rows(0)("CHLN_NO").ToString
            rObj_I_Job_Issue.T_CCHLN_NO = dt.Rows(0)("CCHLN_NO").ToString
            rObj_I_Job_Issue.T_NCCHLN_NO = dt.Rows(0)("NCCHLN_NO").ToString
            rObj_I_Job_Issue.T_CHLN_DATE = dt.Rows(0)("CHLN_DATE").ToString
            rObj_I_Job_Issue.T_AC_CODE = dt.Rows(0)("AC_CODE").ToString
            rObj_I_Job_Issue.T_PU_CODE = dt.Rows(0)("PU_CODE").ToString
            rObj_I_Job_Issue.T_ITEM_CODE = dt.Rows(0)("ITEM_CODE").ToString
            rObj_I_Job_Issue.T_ISS_PCS = dt.Rows(0)("ISS_PCS").ToString
            rObj_I_Job_Issue.T_ISS_QTY = dt.Rows(0)("ISS_QTY").ToString
            rObj_I_Job_Issue.T_PU_RATE = dt.Rows(0)("PU_RATE").ToString
            rObj_I_Job_Issue.T_PU_AMOUNT = dt.Rows(0)("PU_AMOUNT").ToString
            rObj_I_Job_Issue.T_LOT_NO = dt.Rows(0)("LOT_NO").ToString
            rObj_I_Job_Issue.T_REMARK_1 = dt.Rows(0)("REMARK_1").ToString
            rObj_I_Job_Issue.T_REMARK_2 = dt.Rows(0)("REMARK_2").ToString
            rObj_I_Job_Issue.T_REMARK_3 = dt.Rows(0)("REMARK_3").ToString
            rObj_I_Job_Issue.T_REMARK_B = dt.Rows(0)("REMARK_B").ToString
            rObj_I_Job_Issue.T_PU_BILLNO = dt.Rows(0)("PU_BILLNO").ToString
            ' Only PU_SRAL_NO goes through Val, so an empty or non-numeric value becomes 0 instead
            ' of failing; for example "12abc" gives 12.
            rObj_I_Job_Issue.T_PU_SRAL_NO = Val(dt.Rows(0)("PU_SRAL_NO").ToString)
            rObj_I_Job_Issue.T_PU_ENTNO = dt.Rows(0)("PU_ENTNO").ToString
            rObj_I_Job_Issue.T_PENDING = dt.Rows(0)("PENDING").ToString
            rObj_I_Job_Issue.T_LAST_YEAR = dt.Rows(0)("LAST_YEAR").ToString
            rObj_I_Job_Issue.T_REC_PCS = dt.Rows(0)("REC_PCS").ToString
            rObj_I_Job_Issue.T_REC_QTY = dt.Rows(0)("REC_QTY").ToString
            rObj_I_Job_Issue.T_BAL_PCS = dt.Rows(0)("BAL_PCS").ToString
            rObj_I_Job_Issue.T_BAL_QTY = dt.Rows(0)("BAL_QTY").ToString
            rObj_I_Job_Issue.T_FLT_CODE = dt.Rows(0)("FLT_CODE").ToString
            rObj_I_Job_Issue.T_JOB_RATE = dt.Rows(0)("JOB_RATE").ToString
            rObj_I_Job_Issue.T_BR_CODE = dt.Rows(0)("BR_CODE").ToString
            rObj_I_Job_Issue.T_TRNS_CODE = dt.Rows(0)("TRNS_CODE").ToString
            rObj_I_Job_Issue.T_HSN_CODE = dt.Rows(0)("HSN_CODE").ToString
            rObj_I_Job_Issue.T_ISS_KGS = dt.Rows(0)("ISS_KGS").ToString
            rObj_I_Job_Issue.T_REC_KGS = dt.Rows(0)("REC_KGS").ToString
            rObj_I_Job_Issue.T_BAL_KGS = dt.Rows(0)("BAL_KGS").ToString
            rObj_I_Job_Issue.T_REF_NO = dt.Rows(0)("REF_NO").ToString
            rObj_I_Job_Issue.T_InwardLinkNo = dt.Rows(0)("InwardLinkNo").ToString
            rObj_I_Job_Issue.T_LR_NO = dt.Rows(0)("LR_NO").ToString
            rObj_I_Job_Issue.T_BALE_NO = dt.Rows(0)("BALE_NO").ToString
            ' The name properties are filled from result columns whose names differ from the
            ' property names, for example J_NAME into T_AC_NAME.
            rObj_I_Job_Issue.T_AC_NAME = dt.Rows(0)("J_NAME").ToString
            rObj_I_Job_Issue.T_PU_NAME = dt.Rows(0)("P_NAME").ToString
            rObj_I_Job_Issue.T_ITEM_NAME = dt.Rows(0)("ITEM_NAME").ToString
            rObj_I_Job_Issue.T_BR_NAME = dt.Rows(0)("B_NAME").ToString
            rObj_I_Job_Issue.T_TRNS_NAME = dt.Rows(0)("TRNS_NAME").ToString
            rObj_I_Job_Issue.T_XX_ENTNO = dt.Rows(0)("XX_ENTNO").ToString
            rObj_I_Job_Issue.T_IT_CUT = dt.Rows(0)("IT_CUT").ToString

        Else
            ' No matching row, so the caller receives Nothing rather than an empty object.
            rObj_I_Job_Issue = Nothing
        End If
        Return rObj_I_Job_Issue
    End Function
    ''' <summary>
    ''' Saves one job-issue entry. Returns -1 when an existing entry number is not found, 0 when any
    ''' step fails (after showing a message), and 1 on success. P_BtnClick = 2 makes SaveFinal_ROLL
    ''' delete the entry's old rows first, P_T_Last_New = 1 takes challan numbers from the header
    ''' and marks lines "LAST", and only P_Multi_Entry = "MULTI" builds per-line rows.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As Obj_I_Job_Issue, ByVal P_Dgv1 As Js1_DataGridView _
          , ByVal P_BtnClick As Integer, ByVal P_T_Last_New As Integer, ByVal P_TmpTable As DataTable, Optional ByVal P_Multi_Entry As String = "NULL") As Integer
        Dim dt As DataTable = Nothing : Dim dr As DataRow
        Dim objDataAccess As DataAccess = Nothing
        objDataAccess = New DataAccess

        Dim EntNo As Integer
        Try
            ' A nonzero entry number means an edit, so the stored row is loaded; zero means a new
            ' entry built on an empty row from the table schema.
            If objAddress.T_ENT_NO <> 0 Then

                dt = objDataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    ' -1 lets the caller tell a missing entry apart from other failures, which
                    ' return 0.
                    Return -1
                Else
                    dr = dt.Rows(0)
                End If

            Else
                dt = objDataAccess.GetSchema(TABLE_NAME)
                dr = dt.NewRow()

            End If

            If objAddress.T_ENT_NO = 0 Then
                ' The new number is one more than what GetMaxID returns, e.g. 57 gives 58.
                ' objAddress.T_ENT_NO keeps the returned value itself, not the new number, and the
                ' caller's object sees that change.
                objAddress.T_ENT_NO = objDataAccess.GetMaxID(TABLE_NAME, "ENT_NO")

                dr("ENT_NO") = objAddress.T_ENT_NO + 1
            End If

            ' EntNo is read back from the row so new and edited entries use one value for every
            ' detail row; the text is converted to Integer implicitly.
            EntNo = dr("ent_no").ToString

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ' Default flag, recalculated for every grid line below.
        Dim z_Pending As String = "P"
        Dim Obj_I_Job_Issue_Detail As New Obj_I_Job_Issue
        Dim Dt_I_Job_Issue_Detail As DataTable = Nothing : Dim Dr_I_Job_Issue_Detail As DataRow
        Dim Dt_I_Job_Dt As DataTable = Nothing

        ' Outside MULTI mode both detail tables stay Nothing, and SaveFinal_ROLL then updates the
        ' header table dt instead.
        If P_Multi_Entry = "MULTI" Then
            Try

                Dim loopCtr As Integer
                ' Stops one row before the last grid row, so that row is never saved. A grid with
                ' 0 or 1 rows builds nothing and leaves Dt_I_Job_Issue_Detail as Nothing.
                For loopCtr = 0 To P_Dgv1.Rows.Count - 2
                    If loopCtr = 0 Then
                        ' The schema is loaded once, on the first pass, so every line is added to
                        ' the same table.
                        Dt_I_Job_Issue_Detail = objDataAccess.GetSchema(TABLE_NAME)
                    End If

                    Dr_I_Job_Issue_Detail = Dt_I_Job_Issue_Detail.NewRow()

                    Dr_I_Job_Issue_Detail("CO_PATH") = ccc_co_path
                    Dr_I_Job_Issue_Detail("CO_CODE") = ccc_co_code

                    ' Every line shares the entry number; NO_SR from the grid's serial column
                    ' tells the lines apart.
                    Dr_I_Job_Issue_Detail("ENT_NO") = EntNo

                    Dr_I_Job_Issue_Detail("NO_SR") = Val(P_Dgv1.Item("col_srno", loopCtr).Value)
                    ' These header fields are copied unchanged onto every line.
                    Dr_I_Job_Issue_Detail("TR_CODE") = objAddress.T_TR_CODE
                    Dr_I_Job_Issue_Detail("RE_FINISH") = objAddress.T_RE_FINISH
                    Dr_I_Job_Issue_Detail("CHLN_DATE") = objAddress.T_CHLN_DATE
                    Dr_I_Job_Issue_Detail("AC_CODE") = objAddress.T_AC_CODE
                    Dr_I_Job_Issue_Detail("BR_CODE") = objAddress.T_BR_CODE
                    Dr_I_Job_Issue_Detail("TRNS_CODE") = objAddress.T_TRNS_CODE
                    Dr_I_Job_Issue_Detail("REMARK_2") = objAddress.T_REMARK_2
                    Dr_I_Job_Issue_Detail("REMARK_3") = objAddress.T_REMARK_3
                    Dr_I_Job_Issue_Detail("HSN_CODE") = objAddress.T_HSN_CODE
                    Dr_I_Job_Issue_Detail("CHLN_NO") = objAddress.T_CHLN_NO
                    Dr_I_Job_Issue_Detail("REF_NO") = objAddress.T_REF_NO
                    Dr_I_Job_Issue_Detail("InwardLinkNo") = objAddress.T_InwardLinkNo
                    Dr_I_Job_Issue_Detail("LR_NO") = objAddress.T_LR_NO
                    Dr_I_Job_Issue_Detail("BALE_NO") = objAddress.T_BALE_NO

                    Dr_I_Job_Issue_Detail("CREATED_BY") = objAddress.T_CREATED_BY

                    Dr_I_Job_Issue_Detail("MODIFY_BY") = objAddress.T_MODIFY_BY
                    ' A blank time is skipped, so the column keeps whatever the new row holds by
                    ' default.
                    If objAddress.T_CREATED_TIME = "" Then
                    Else
                        Dr_I_Job_Issue_Detail("CREATED_TIME") = objAddress.T_CREATED_TIME
                    End If
                    If objAddress.T_MODIFY_TIME = "" Then
                    Else
                        Dr_I_Job_Issue_Detail("MODIFY_TIME") = objAddress.T_MODIFY_TIME
                    End If

                    ' For last-year entries the header's challan numbers are used as they are.
                    ' Otherwise the grid's challan number is appended to the trimmed header
                    ' NCCHLN_NO, e.g. "A" and "15" give "A15", which is stored in both NCCHLN_NO
                    ' and LOT_NO.
                    If P_T_Last_New = 1 Then
                        Dr_I_Job_Issue_Detail("CCHLN_NO") = objAddress.T_CCHLN_NO.ToString.Trim
                        Dr_I_Job_Issue_Detail("NCCHLN_NO") = objAddress.T_NCCHLN_NO.ToString.Trim
                        Dr_I_Job_Issue_Detail("LOT_NO") = objAddress.T_NCCHLN_NO.ToString.Trim

                    Else
                        Dr_I_Job_Issue_Detail("CCHLN_NO") = P_Dgv1.Item("Col_cchlnNo", loopCtr).Value
                        Dr_I_Job_Issue_Detail("NCCHLN_NO") = objAddress.T_NCCHLN_NO.ToString.Trim & P_Dgv1.Item("Col_cchlnNo", loopCtr).Value.ToString.Trim
                        Dr_I_Job_Issue_Detail("LOT_NO") = objAddress.T_NCCHLN_NO.ToString.Trim & P_Dgv1.Item("Col_cchlnNo", loopCtr).Value.ToString.Trim

                    End If
                    Dr_I_Job_Issue_Detail("ITEM_CODE") = Val(P_Dgv1.Item("col_item_cd", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("ISS_PCS") = Val(P_Dgv1.Item("col_pcs", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("JOB_RATE") = Val(P_Dgv1.Item("col_rate", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("ISS_QTY") = Val(P_Dgv1.Item("col_qty", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("REC_PCS") = Val(P_Dgv1.Item("col_r_pcs", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("REC_QTY") = Val(P_Dgv1.Item("col_r_qty", loopCtr).Value)
                    ' Balances are issued minus received, e.g. 10 pieces issued and 4 received
                    ' give 6; the same holds for quantity and kgs.
                    Dr_I_Job_Issue_Detail("BAL_PCS") = Val(P_Dgv1.Item("col_pcs", loopCtr).Value) - Val(P_Dgv1.Item("col_r_pcs", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("BAL_QTY") = Val(P_Dgv1.Item("col_qty", loopCtr).Value) - Val(P_Dgv1.Item("col_r_qty", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("IT_CUT") = Val(P_Dgv1.Item("col_cut", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("REMARK_1") = P_Dgv1.Item("col_rem1", loopCtr).Value

                    Dr_I_Job_Issue_Detail("REMARK_B") = P_Dgv1.Item("col_remB", loopCtr).Value
                    Dr_I_Job_Issue_Detail("ISS_KGS") = Val(P_Dgv1.Item("col_kgs", loopCtr).Value)

                    Dr_I_Job_Issue_Detail("REC_KGS") = Val(P_Dgv1.Item("col_r_kgs", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("BAL_KGS") = Val(P_Dgv1.Item("col_kgs", loopCtr).Value) - Val(P_Dgv1.Item("col_r_kgs", loopCtr).Value)
                    ' Every new line starts with XX_ENTNO at 0.
                    Dr_I_Job_Issue_Detail("XX_ENTNO") = 0
                    Dr_I_Job_Issue_Detail("DGV_REMARK_4") = P_Dgv1.Item("col_Dgv_rem4", loopCtr).Value.ToString
                    ' These overwrite the REF_NO and InwardLinkNo copied from the header above, so
                    ' the grid values are the ones stored.
                    Dr_I_Job_Issue_Detail("REF_NO") = P_Dgv1.Item("ColDtlRefno", loopCtr).Value
                    Dr_I_Job_Issue_Detail("InwardLinkNo") = P_Dgv1.Item("ColDtlInwardLinkNo", loopCtr).Value

                    ''''pending  condition

                    z_Pending = "P"

                    ' A line is "C" only when the piece, quantity and kgs balances are all exactly
                    ' zero; any other balance, including a negative one, keeps "P". For example
                    ' 10/10 pieces, 5/5 qty and 2/1.5 kgs stays "P".
                    If Val(P_Dgv1.Item("col_pcs", loopCtr).Value) - Val(P_Dgv1.Item("col_r_pcs", loopCtr).Value) = 0 And _
                Val(P_Dgv1.Item("col_qty", loopCtr).Value) - Val(P_Dgv1.Item("col_r_qty", loopCtr).Value) = 0 And _
                Val(P_Dgv1.Item("col_kgs", loopCtr).Value) - Val(P_Dgv1.Item("col_r_kgs", loopCtr).Value) = 0 Then
                        z_Pending = "C"
                    End If
                    Dr_I_Job_Issue_Detail("PENDING") = z_Pending

                    Dr_I_Job_Issue_Detail("PU_CODE") = Val(P_Dgv1.Item("ColPurPartyCode", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("PU_BILLNO") = P_Dgv1.Item("ColPurNcBillno", loopCtr).Value.ToString
                    Dr_I_Job_Issue_Detail("PU_SRAL_NO") = Val(P_Dgv1.Item("ColPurSral_no", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("PU_NOSR") = Val(P_Dgv1.Item("ColPurNoSr", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("PU_RATE") = Val(P_Dgv1.Item("ColPurRate", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("PU_AMOUNT") = Val(P_Dgv1.Item("ColPurAmt", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("PU_ENTNO") = objAddress.T_PU_ENTNO

                    Dr_I_Job_Issue_Detail("JOB_CARDNO") = Val(P_Dgv1.Item("Col_Jobcard_no", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("FLT_CODE") = objAddress.T_FLT_CODE

                    Dr_I_Job_Issue_Detail("SGST_P") = Val(P_Dgv1.Item("col_sgst_p", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("SGST_A") = Val(P_Dgv1.Item("col_sgst_a", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("CGST_P") = Val(P_Dgv1.Item("col_cgst_p", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("CGST_A") = Val(P_Dgv1.Item("col_cgst_a", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("IGST_P") = Val(P_Dgv1.Item("col_igst_p", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("IGST_A") = Val(P_Dgv1.Item("col_igst_a", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("TOT_GST_P") = Val(P_Dgv1.Item("col_tot_gst_p", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("TOT_GST_A") = Val(P_Dgv1.Item("col_tot_gst_a", loopCtr).Value)

                    Dr_I_Job_Issue_Detail("IT_TAXABLE") = Val(P_Dgv1.Item("Col_IT_TAXABLE", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("Narration_3") = P_Dgv1.Item("col_narr3", loopCtr).Value
                    Dr_I_Job_Issue_Detail("Narration_4") = P_Dgv1.Item("col_narr4", loopCtr).Value

                    Dr_I_Job_Issue_Detail("IT_FINAL") = Val(P_Dgv1.Item("Col_IT_FINAL", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("UNIT_CODE") = Val(P_Dgv1.Item("col_unit_cd", loopCtr).Value)

                    ' LINK_JOBCARD_RNO is always stored as 0.
                    Dr_I_Job_Issue_Detail("LINK_JOBCARD_RNO") = 0
                    ' Unlike its neighbours this value is not passed through Val, so the raw grid
                    ' value is stored.
                    Dr_I_Job_Issue_Detail("LINK_JOBCARD_SRALNO") = P_Dgv1.Item("col_LINK_JOBCARD_SRALNO", loopCtr).Value
                    Dr_I_Job_Issue_Detail("LINK_JOBCARD_SRNO") = Val(P_Dgv1.Item("col_LINK_JOBCARD_SRNO", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("INWARD_VOUNO") = Val(P_Dgv1.Item("Col_InwardVouNo", loopCtr).Value)
                    Dr_I_Job_Issue_Detail("INWARD_SRNO") = Val(P_Dgv1.Item("Col_InwardSrNo", loopCtr).Value)


                    ' P_T_Last_New = 1 stores "LAST"; any other value stores an empty string.
                    If P_T_Last_New = 1 Then
                        Dr_I_Job_Issue_Detail("LAST_YEAR") = "LAST"
                    Else
                        Dr_I_Job_Issue_Detail("LAST_YEAR") = ""
                    End If

                    ' Rows are added in the Added state, so the adapter update in SaveFinal_ROLL
                    ' turns them into inserts.
                    Dt_I_Job_Issue_Detail.Rows.Add(Dr_I_Job_Issue_Detail)
                Next
                '''''''''''''''''''''''taka detail''''''''''''''''''''''''''

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0

            End Try
            Try
                ' Each row of the temporary table becomes one I_JOB_DT row under the same entry
                ' number. When the table is Nothing or empty, Dt_I_Job_Dt stays Nothing and
                ' nothing is written to I_JOB_DT.
                If Not P_TmpTable Is Nothing Then
                    Dim Temp_I_Job_dtl_Dt_dt As DataTable
                    Dim Temp_I_Job_dtl_Dr_Dr As DataRow

                    Temp_I_Job_dtl_Dt_dt = New DataTable
                    ' The new DataTable above is discarded; the variable just refers to
                    ' P_TmpTable.
                    Temp_I_Job_dtl_Dt_dt = P_TmpTable
                    Dim Loopctr1 As Integer

                    For Loopctr1 = 0 To Temp_I_Job_dtl_Dt_dt.Rows.Count - 1
                        If Loopctr1 = 0 Then
                            Dt_I_Job_Dt = objDataAccess.GetSchema("I_JOB_DT")
                        End If

                        Temp_I_Job_dtl_Dr_Dr = Dt_I_Job_Dt.NewRow()
                        Temp_I_Job_dtl_Dr_Dr("CO_PATH") = ccc_co_path
                        Temp_I_Job_dtl_Dr_Dr("ENT_NO") = EntNo
                        Temp_I_Job_dtl_Dr_Dr("TR_CODE") = objAddress.T_TR_CODE
                        ' Values are copied as text and converted to each I_JOB_DT column's type
                        ' when assigned.
                        Temp_I_Job_dtl_Dr_Dr("SR_NO") = Temp_I_Job_dtl_Dt_dt.Rows(Loopctr1)("col_Dgvsrno").ToString
                        Temp_I_Job_dtl_Dr_Dr("NO_SR") = Temp_I_Job_dtl_Dt_dt.Rows(Loopctr1)("col_dtlsrno").ToString
                        Temp_I_Job_dtl_Dr_Dr("DTLQTY") = Temp_I_Job_dtl_Dt_dt.Rows(Loopctr1)("col_dtlqty").ToString
                        Temp_I_Job_dtl_Dr_Dr("DTLKGS") = Temp_I_Job_dtl_Dt_dt.Rows(Loopctr1)("col_dtlKgs").ToString
                        Temp_I_Job_dtl_Dr_Dr("REMARK_1") = Temp_I_Job_dtl_Dt_dt.Rows(Loopctr1)("col_dtlRemark").ToString
                        Dt_I_Job_Dt.Rows.Add(Temp_I_Job_dtl_Dr_Dr)
                    Next

                    ' Only the local references are cleared; P_TmpTable itself is not changed.
                    Temp_I_Job_dtl_Dt_dt = Nothing
                    Temp_I_Job_dtl_Dr_Dr = Nothing
                End If

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0

            End Try
        End If
        Dim HasError As Boolean = False
        ' HasError is passed ByRef and set to True on any failure inside the save.
        SaveFinal_ROLL(dt, Dt_I_Job_Issue_Detail, Dt_I_Job_Dt, EntNo, P_BtnClick, HasError)
        If HasError = True Then
            Return 0
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Writes the prepared tables in one transaction on a fresh connection. With P_BtnClick = 2 it
    ''' first deletes the entry's I_JOB_DT rows, and its I_JOB_ISSUE rows too when replacement lines
    ''' exist. It then inserts the detail lines if present, otherwise updates the main table, and
    ''' finally inserts the piece rows. On an exception it rolls back, sets p_HasError and shows the
    ''' message; p_HasError is never set to False here, so callers must start it False.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_DetailTaka_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)
        Dim myconnstring As String = All_sSQL_Strg
        Dim con As New SqlConnection(myconnstring)
        Dim sdr As New SqlDataAdapter
        Dim cmdBuild As New SqlCommandBuilder

        Dim selCommand As SqlCommand = con.CreateCommand
        Dim sTran As SqlTransaction = Nothing

        Try
            con.Open()

            ' Every command runs inside this transaction, so the deletes and inserts commit or
            ' roll back together.
            sTran = con.BeginTransaction

            selCommand.Transaction = sTran

            If P_BtnClick = 2 Then
                ' One parameter serves both delete statements; the ccc_co_query filter is joined
                ' in as plain text.
                selCommand.Parameters.AddWithValue("@ent_no", P_EntNo)

                ' Header rows are deleted only when replacement lines were built; in single mode
                ' the existing row is updated in place instead.
                If Not P_Dt_Detail_Table Is Nothing Then
                    selCommand.CommandText = "delete from " & TABLE_NAME & "   " & _
                    " where " & ccc_co_query & " and ent_no=@ent_no"
                    selCommand.ExecuteNonQuery()
                End If


                selCommand.CommandText = "delete from I_JOB_DT  " & _
                " where " & ccc_co_query & " and ent_no=@ent_no"
                selCommand.ExecuteNonQuery()

            End If

            If Not P_Dt_Detail_Table Is Nothing Then
                ' SqlCommandBuilder derives the insert, update and delete commands from this
                ' select, and the adapter applies one to each changed row according to its row
                ' state.
                selCommand.CommandText = "select * from " & TABLE_NAME & ""
                sdr = New SqlDataAdapter(selCommand)
                cmdBuild = New SqlCommandBuilder(sdr)
                sdr.Update(P_Dt_Detail_Table)
            Else
                selCommand.CommandType = CommandType.Text
                selCommand.CommandText = "select * from " & TABLE_NAME & ""
                sdr = New SqlDataAdapter(selCommand)
                cmdBuild = New SqlCommandBuilder(sdr)
                sdr.Update(P_Dt_Main_Table)
            End If


            ' Piece details are written last, still inside the same transaction.
            If Not P_Dt_DetailTaka_Table Is Nothing Then
                selCommand.CommandText = "select * from I_JOB_DT"
                sdr = New SqlDataAdapter(selCommand)
                cmdBuild = New SqlCommandBuilder(sdr)
                sdr.Update(P_Dt_DetailTaka_Table)
            End If

            ' Reached only if every statement above succeeded.
            sTran.Commit()

        Catch ex As Exception
            If Not sTran Is Nothing Then
                sTran.Rollback()
            End If
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' Runs on both success and failure, so the connection is always closed.
            If Not con Is Nothing Then
                con.Close()
                con = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes an entry's rows from both tables in one transaction. Returns 1 on commit and 0 after
    ''' a rollback, without a message. Opening the connection and starting the transaction happen
    ''' before Try, so an exception there reaches the caller. An entry with no rows still returns 1.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo) As Integer
        Dim myconnstring As String = All_sSQL_Strg
        Dim con As New SqlConnection(myconnstring)
        Dim sdr As New SqlDataAdapter
        Dim cmdBuild As New SqlCommandBuilder

        Dim selCommand As SqlCommand = con.CreateCommand
        Dim sTran As SqlTransaction
        con.Open()

        sTran = con.BeginTransaction
        Try
            selCommand.Transaction = sTran
            ' One parameter serves both deletes; the filter text from ccc_co_query is concatenated
            ' as it stands.
            selCommand.Parameters.AddWithValue("@ent_no", P_EntNo)
            selCommand.CommandText = "delete from " & TABLE_NAME & "    " & _
                   " where " & ccc_co_query & " and ent_no=@ent_no"
            selCommand.ExecuteNonQuery()

            selCommand.CommandText = "delete from I_JOB_DT" & _
            " where " & ccc_co_query & " and ent_no=@ent_no"
            selCommand.ExecuteNonQuery()
            ' Both deletes are committed together, so neither table is left holding rows the other
            ' has lost.
            sTran.Commit()
            Return 1
        Catch ex As Exception
            sTran.Rollback()
            Return 0
        Finally
            If Not con Is Nothing Then
                con.Close()
                con = Nothing
            End If
        End Try

    End Function

End Class
End Namespace
