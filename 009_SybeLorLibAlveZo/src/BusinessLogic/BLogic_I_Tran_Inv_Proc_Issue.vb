' Reads, saves and deletes an issue entry made of one header row in TABLE_NAME and item rows in
' TABLE_NAME_DTL, both keyed by ENT_NO. GetDataObj copies the first row of a query result onto an
' Obj_I_Tran_Inv_Proc_Issue. SaveDataObj builds the header row and the detail rows in memory from
' that object and the second grid. It then hands both tables to SaveFinal_ROLL, which writes them
' in one SQL transaction and marks the linked T_pu_dt lines. DataDelete_ROLL removes a saved entry
' in its own transaction and releases those marks. Both transactional methods connect with
' All_sSQL_Strg and limit every statement with ccc_co_query.
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.DataAccess
Imports EltaNex
Namespace BusinessLogic
    Public Class BLogic_I_Tran_Inv_Proc_Issue
        ''' <summary>
        ''' Only GetDataObj uses this instance field; SaveDataObj declares a local with the same
        ''' name that hides it.
        ''' </summary>
        Private Obj_DataAccess As DataAccess = New DataAccess()
        ''' <summary>
        ''' TABLE_NAME holds one header row per ENT_NO, and the two detail tables carry the same
        ''' ENT_NO, so they are deleted together with the header.
        ''' </summary>
        Private Shared ReadOnly TABLE_NAME_DTL As String = "I_MILL_DT"
        Private Shared ReadOnly TABLE_NAME_DETAIL As String = "I_MILL_CH_DTL"
        Private Shared ReadOnly TABLE_NAME As String = "I_MILL_CH"

        ''' <summary>
        ''' Runs P_Query against P_Table and reads only row 0, turning every value into a string
        ''' with ToString; any further rows are ignored. The result must contain every column named
        ''' below, including the aliases J_NAME, P_NAME and F_SINGLE_MULTI, or the DataRow indexer
        ''' throws.
        ''' </summary>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_I_Tran_Inv_Proc_Issue

            ' The empty table made here is at once replaced by the table the query returns.
            Dim Dt1 As New DataTable
            Dt1 = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim objData As New Obj_I_Tran_Inv_Proc_Issue
            If Dt1.Rows.Count > 0 Then

                objData.T_CO_PATH = Dt1.Rows(0)("CO_PATH").ToString
                objData.T_ENT_NO = Dt1.Rows(0)("ENT_NO").ToString
                objData.T_TR_CODE = Dt1.Rows(0)("TR_CODE").ToString
                objData.T_RE_FINISH = Dt1.Rows(0)("RE_FINISH").ToString
                objData.T_CHLN_NO = Dt1.Rows(0)("CHLN_NO").ToString
                objData.T_CCHLN_NO = Dt1.Rows(0)("CCHLN_NO").ToString
                objData.T_NCCHLN_NO = Dt1.Rows(0)("NCCHLN_NO").ToString
                objData.T_CHLN_DATE = Dt1.Rows(0)("CHLN_DATE").ToString
                objData.T_AC_CODE = Dt1.Rows(0)("AC_CODE").ToString
                objData.T_PU_CODE = Dt1.Rows(0)("PU_CODE").ToString
                objData.T_ITEM_CODE = Dt1.Rows(0)("ITEM_CODE").ToString
                objData.T_FINISH_CODE = Dt1.Rows(0)("FINISH_CODE").ToString
                objData.T_ISS_PCS = Dt1.Rows(0)("ISS_PCS").ToString
                objData.T_ISS_QTY = Dt1.Rows(0)("ISS_QTY").ToString
                objData.T_PU_RATE = Dt1.Rows(0)("PU_RATE").ToString
                objData.T_PU_AMOUNT = Dt1.Rows(0)("PU_AMOUNT").ToString
                objData.T_LOT_NO = Dt1.Rows(0)("LOT_NO").ToString
                objData.T_REMARK_1 = Dt1.Rows(0)("REMARK_1").ToString
                objData.T_REMARK_2 = Dt1.Rows(0)("REMARK_2").ToString
                objData.T_PU_BILLNO = Dt1.Rows(0)("PU_BILLNO").ToString
                objData.T_PU_ENTNO = Dt1.Rows(0)("PU_ENTNO").ToString
                objData.T_PENDING = Dt1.Rows(0)("PENDING").ToString
                objData.T_REC_PCS = Dt1.Rows(0)("REC_PCS").ToString
                objData.T_REC_QTY = Dt1.Rows(0)("REC_QTY").ToString
                objData.T_BAL_PCS = Dt1.Rows(0)("BAL_PCS").ToString
                objData.T_BAL_QTY = Dt1.Rows(0)("BAL_QTY").ToString
                objData.T_FLT_CODE = Dt1.Rows(0)("FLT_CODE").ToString
                ' Column and property names differ from here on: J_NAME fills T_AC_NAME and P_NAME
                ' fills T_PU_NAME.
                objData.T_AC_NAME = Dt1.Rows(0)("J_NAME").ToString
                objData.T_PU_NAME = Dt1.Rows(0)("P_NAME").ToString
                objData.T_ITEM_NAME = Dt1.Rows(0)("ITEM_NAME").ToString
                objData.T_FINISH_ITEM = Dt1.Rows(0)("FINISH_ITEM").ToString
                objData.T_SINGLE_MULTI = Dt1.Rows(0)("F_SINGLE_MULTI").ToString
                objData.T_ISS_KGS = Dt1.Rows(0)("ISS_KGS").ToString
                objData.T_REC_KGS = Dt1.Rows(0)("REC_KGS").ToString
                objData.T_BAL_KGS = Dt1.Rows(0)("BAL_KGS").ToString
                objData.T_MASTER_NAME = Dt1.Rows(0)("MASTER_NAME").ToString
                objData.T_TRANSPORT = Dt1.Rows(0)("TRANSPORT").ToString
                objData.T_LR_NO = Dt1.Rows(0)("LR_NO").ToString
                objData.T_MARKA_NO = Dt1.Rows(0)("MARKA_NO").ToString
                objData.T_JOB_RATE = Dt1.Rows(0)("JOB_RATE").ToString
                objData.T_RF_SRAL_NO = Dt1.Rows(0)("RF_SRAL_NO").ToString
                objData.T_RF_SR_NO = Dt1.Rows(0)("RF_SR_NO").ToString
                objData.T_LINK_MIT_UNQ_ID = Dt1.Rows(0)("LINK_MIT_UNQ_ID").ToString
                objData.T_LAST_YEAR = Dt1.Rows(0)("LAST_YEAR").ToString
                objData.T_XX_ENTNO = Dt1.Rows(0)("XX_ENTNO").ToString
                objData.T_BR_CODE = Dt1.Rows(0)("BR_CODE").ToString
                objData.T_BR_NAME = Dt1.Rows(0)("BR_NAME").ToString
            Else
                ' When the query returns no rows the result is Nothing rather than a blank object,
                ' so callers must test for Nothing before reading fields.
                objData = Nothing
            End If

            Return objData
        End Function

        ''' <summary>
        ''' Returns 1 when the whole save commits, 0 when building the rows fails or the transaction
        ''' rolls back, and -1 when a nonzero T_ENT_NO has no header row. P_Dgv1, P_BtnClick and
        ''' PP_PU_ENTNO are passed on to SaveFinal_ROLL unchanged.
        ''' </summary>
        Public Function SaveDataObj(ByVal objAddress As Obj_I_Tran_Inv_Proc_Issue, ByVal P_Dgv1 As Js_DataGridView.Js1_DataGridView, ByVal P_Dgv2 As Js_DataGridView.Js1_DataGridView, ByVal P_BtnClick As Integer, ByVal PP_PU_ENTNO As Integer) As Integer

            Dim Dt1 As DataTable = Nothing
            Dim Dr As DataRow
            Dim Obj_DataAccess As DataAccess = Nothing
            Obj_DataAccess = New DataAccess()
            Dim p_OrderNo As Integer
            Try
                ' A nonzero T_ENT_NO means an edit: the stored row is changed in place, so the
                ' adapter later issues an UPDATE. Zero means a new row built from the empty
                ' schema.
                If objAddress.T_ENT_NO <> 0 Then
                    Dt1 = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                    ' A missing header returns -1 before anything is written.
                    If Dt1 Is Nothing OrElse Dt1.Rows.Count = 0 Then
                        Return -1
                    End If
                    Dr = Dt1.Rows(0)
                Else
                    Dt1 = Obj_DataAccess.GetSchema(TABLE_NAME)
                    Dr = Dt1.NewRow
                End If
                ' The company columns come from the shared values in EltaNex.EltaNex, not from
                ' objAddress, so the row is tied to whichever company is current at save time.
                Dr("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                Dr("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                ' For a new entry this writes 0; the real number replaces it below, once the rest
                ' of the row is filled.
                Dr("ENT_NO") = objAddress.T_ENT_NO
                Dr("TR_CODE") = objAddress.T_TR_CODE
                Dr("RE_FINISH") = objAddress.T_RE_FINISH
                Dr("CHLN_NO") = objAddress.T_CHLN_NO
                Dr("CCHLN_NO") = objAddress.T_CCHLN_NO
                Dr("NCCHLN_NO") = objAddress.T_NCCHLN_NO
                Dr("CHLN_DATE") = objAddress.T_CHLN_DATE
                Dr("AC_CODE") = objAddress.T_AC_CODE
                Dr("PU_CODE") = objAddress.T_PU_CODE
                Dr("ITEM_CODE") = objAddress.T_ITEM_CODE
                Dr("FINISH_CODE") = objAddress.T_FINISH_CODE
                Dr("ISS_PCS") = objAddress.T_ISS_PCS
                Dr("ISS_QTY") = objAddress.T_ISS_QTY
                Dr("PU_RATE") = objAddress.T_PU_RATE
                Dr("PU_AMOUNT") = objAddress.T_PU_AMOUNT
                Dr("LOT_NO") = objAddress.T_LOT_NO
                Dr("REMARK_1") = objAddress.T_REMARK_1
                Dr("REMARK_2") = objAddress.T_REMARK_2
                Dr("PU_BILLNO") = objAddress.T_PU_BILLNO
                Dr("PU_ENTNO") = objAddress.T_PU_ENTNO
                Dr("PENDING") = objAddress.T_PENDING
                Dr("LAST_YEAR") = objAddress.T_LAST_YEAR
                Dr("REC_PCS") = objAddress.T_REC_PCS
                Dr("REC_QTY") = objAddress.T_REC_QTY
                Dr("BAL_PCS") = objAddress.T_BAL_PCS
                Dr("BAL_QTY") = objAddress.T_BAL_QTY
                Dr("FLT_CODE") = objAddress.T_FLT_CODE
                Dr("XX_ENTNO") = objAddress.T_XX_ENTNO
                Dr("F_SINGLE_MULTI") = objAddress.T_SINGLE_MULTI
                Dr("ISS_KGS") = objAddress.T_ISS_KGS
                Dr("REC_KGS") = objAddress.T_REC_KGS
                Dr("BAL_KGS") = objAddress.T_BAL_KGS
                Dr("MASTER_NAME") = objAddress.T_MASTER_NAME
                Dr("TRANSPORT") = objAddress.T_TRANSPORT
                Dr("LR_NO") = objAddress.T_LR_NO
                Dr("MARKA_NO") = objAddress.T_MARKA_NO
                Dr("JOB_RATE") = objAddress.T_JOB_RATE
                Dr("RF_SRAL_NO") = objAddress.T_RF_SRAL_NO
                Dr("RF_SR_NO") = objAddress.T_RF_SR_NO
                Dr("LINK_MIT_UNQ_ID") = objAddress.T_LINK_MIT_UNQ_ID
                Dr("JOB_NUM") = objAddress.T_JOB_NUM
                Dr("BR_CODE") = objAddress.T_BR_CODE
                ' Audit columns are written only when their time string is non-empty, so an edit
                ' that leaves T_CREATED_TIME empty keeps the creator values already stored.
                If objAddress.T_CREATED_TIME = "" Then
                Else
                    Dr("CREATED_BY") = objAddress.T_CREATED_BY
                    Dr("CREATED_TIME") = objAddress.T_CREATED_TIME
                End If
                If objAddress.T_MODIFY_TIME = "" Then
                Else
                    Dr("MODIFY_BY") = objAddress.T_MODIFY_BY
                    Dr("MODIFY_TIME") = objAddress.T_MODIFY_TIME
                End If

                ' A new entry takes the current maximum ENT_NO plus one. For example, a maximum of
                ' 57 gives 58. objAddress.T_ENT_NO is left holding 57, while the row and p_OrderNo
                ' carry 58.
                If objAddress.T_ENT_NO = 0 Then
                    objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                    Dr("ENT_NO") = objAddress.T_ENT_NO + 1
                    ' Only a new row is added; an edited row already belongs to Dt1.
                    Dt1.Rows.Add(Dr)
                End If

                ' p_OrderNo is read back from the row so that both the insert and edit paths stamp
                ' the final number on the detail rows.
                p_OrderNo = Dr("ent_no").ToString

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try
            Dim Obj_Order_Dt As Obj_I_Mill_Dt = New Obj_I_Mill_Dt()
            Dim Dt2 As DataTable = Nothing
            Dim Dr1 As DataRow
            Try
                ' The grid's last row is never read, since the loops stop at Count - 2, so a count
                ' of 1 means no item lines. In that case a single detail row, SR_NO 1, is built
                ' from the header's issue pieces, quantity and kilograms, with receipt fields
                ' zeroed and CP "P".
                If (P_Dgv2.Rows.Count = 1) Then
                    Dt2 = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                    Dr1 = Dt2.NewRow
                    Dr1("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                    Dr1("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                    Dr1("ENT_NO") = p_OrderNo
                    Dr1("SR_NO") = 1

                    Dr1("IT_PCS") = objAddress.T_ISS_PCS
                    Dr1("IT_QTY") = objAddress.T_ISS_QTY
                    Dr1("IT_KGS") = objAddress.T_ISS_KGS

                    Dr1("REC_KGS") = 0.0
                    Dr1("PU_NO_SR") = 0
                    Dr1("PU_ENTNO") = 0
                    Dr1("REC_QTY") = 0
                    Dr1("SHORT_QTY") = 0
                    Dr1("REC_ENTNO") = 0
                    Dr1("REC_SRALNO") = 0
                    Dr1("REC_NCBILLNO") = ""
                    Dr1("IT_REMARK") = ""
                    Dr1("REC_NOSR") = 0
                    Dr1("PU_SRNO") = 0
                    Dr1("PU_IT_SRNO") = 0
                    Dr1("CP") = "P"
                    Dr1("JOBNO") = 0
                    Dr1("IT_QTY_TP") = objAddress.T_ISS_QTY

                    Dr1("XX_ENT_NO") = 0
                    Dr1("XX_SR_NO") = 0


                    Dt2.Rows.Add(Dr1)
                Else
                    ' Each grid row except the last gives one detail row numbered from 1. For
                    ' example, 4 grid rows give SR_NO 1, 2 and 3. The schema is fetched on the
                    ' first pass, so with no grid rows Dt2 stays Nothing.
                    For n As Integer = 0 To P_Dgv2.Rows.Count() - 2
                        If n = 0 Then
                            Dt2 = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                        End If
                        Dr1 = Dt2.NewRow
                        Dr1("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                        Dr1("CO_CODE") = EltaNex.EltaNex.ccc_co_code
                        Dr1("ENT_NO") = p_OrderNo
                        Dr1("SR_NO") = n + 1

                        ' Val returns 0 for a blank cell and reads only a leading number. IT_PCS
                        ' takes its value from the col_srno column.
                        Dr1("IT_PCS") = Val(P_Dgv2.Item("col_srno", n).Value)
                        Dr1("IT_QTY") = Val(P_Dgv2.Item("col_qty", n).Value)
                        Dr1("IT_KGS") = Val(P_Dgv2.Item("Col_Pu_Kgs", n).Value)
                        Dr1("PU_NO_SR") = Val(P_Dgv2.Item("col_nosr", n).Value)
                        Dr1("PU_ENTNO") = Val(P_Dgv2.Item("col_puentno", n).Value)

                        Dr1("PU_SRNO") = 0


                        Dr1("REC_QTY") = Val(P_Dgv2.Item("col_recqty", n).Value)
                        Dr1("SHORT_QTY") = Val(P_Dgv2.Item("col_shortqty", n).Value)
                        Dr1("REC_ENTNO") = Val(P_Dgv2.Item("col_recentno", n).Value)
                        Dr1("REC_SRALNO") = Val(P_Dgv2.Item("col_recSralNo", n).Value)
                        Dr1("REC_NCBILLNO") = Val(P_Dgv2.Item("col_RecNcBillNo", n).Value)
                        ' The remark is stored as the raw cell value, not through Val.
                        Dr1("IT_REMARK") = P_Dgv2.Item("col_itremark", n).Value
                        Dr1("REC_NOSR") = Val(P_Dgv2.Item("col_RecNoSr", n).Value)
                        ' A line with no received quantity is marked "P" and any other is marked
                        ' "C". For example, col_recqty 5 gives "C".
                        If Val(P_Dgv2.Item("col_recqty", n).Value) = 0 Then
                            Dr1("CP") = "P"
                        Else
                            Dr1("CP") = "C"
                        End If
                        Dr1("PU_IT_SRNO") = Val(P_Dgv2.Item("col_pu_item_srno", n).Value)

                        Dr1("JOBNO") = Val(P_Dgv2.Item("col_jobno", n).Value)

                        Dr1("IT_QTY_TP") = Val(P_Dgv2.Item("col_qty", n).Value)
                        Dr1("IT_KGS") = Val(P_Dgv2.Item("Col_Pu_Kgs", n).Value)

                        Dr1("REC_KGS") = Val(P_Dgv2.Item("Col_RecKgs", n).Value)

                        Dr1("XX_ENT_NO") = 0
                        Dr1("XX_SR_NO") = 0
                        Dt2.Rows.Add(Dr1)
                    Next
                End If


            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try

            Dim Obj_Order_Delf As Obj_I_Mill_Ch_Dtl = New Obj_I_Mill_Ch_Dtl()
            ' Dt1_Delf stays Nothing, so SaveFinal_ROLL skips its TABLE_NAME_DETAIL update on this
            ' path.
            Dim Dt1_Delf As DataTable = Nothing
            Dim HasError As Boolean = False
            ' HasError is passed by reference and is set True only when SaveFinal_ROLL rolls back.
            SaveFinal_ROLL(Dt1, Dt2, Dt1_Delf, P_Dgv1, P_Dgv2, p_OrderNo, PP_PU_ENTNO, P_BtnClick, HasError, objAddress.T_ITEM_CODE)

            ' Returns 1 for both insert and edit.
            If HasError = False Then
                Return 1 ' for insert
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Parameters are untyped, so the grids and values are used late-bound. Steps run in order
        ''' inside one transaction: header update, removal of old detail rows on edit, insert of new
        ''' detail rows, marking of purchase lines, and item-code rewrite on edit. The old lines
        ''' must be deleted before the new ones go in, or they would stay beside them.
        ''' </summary>
        Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_Detail1_Table, ByVal P_Dgv1, ByVal P_Dgv2, ByVal P_EntNo, ByVal P_PuEntNo, ByVal P_BtnClick, ByRef p_HasError, ByVal P_Item_Code)
            Dim sSQL_Strg As String = All_sSQL_Strg
            Dim con As New SqlClient.SqlConnection(sSQL_Strg)
            Dim da As New SqlClient.SqlDataAdapter
            Dim cb As New SqlClient.SqlCommandBuilder
            Dim tr As SqlClient.SqlTransaction
            ' One command carries the transaction for every statement. Each adapter's command
            ' builder derives its INSERT and UPDATE from the SELECT text set just before it, so
            ' CommandText has to change before each new adapter.
            Dim cmd As SqlClient.SqlCommand = con.CreateCommand
            Dim i As Integer
            con.Open()
            tr = con.BeginTransaction
            Try
                cmd.Transaction = tr
                cmd.CommandType = CommandType.Text

                '1
                cmd.CommandText = "select * from " & TABLE_NAME & ""
                da = New SqlClient.SqlDataAdapter(cmd)
                cb = New SqlClient.SqlCommandBuilder(da)
                ' Update sends inserts for Added rows and updates for Modified rows, so the same
                ' call serves both new and edited headers.
                da.Update(P_Dt_Main_Table)

                '*****************************************************************
                If P_BtnClick = 2 Then 'if btnedit clicked
                    ' Parameters are cleared first so that @ent_no is not added twice.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                    '2
                    cmd.CommandText = "delete from " & TABLE_NAME_DTL & "    where " & ccc_co_query & " and ent_no=@ent_no"
                    cmd.ExecuteNonQuery()


                    '3
                    cmd.CommandText = "delete from " & TABLE_NAME_DETAIL & " where " & ccc_co_query & " and ent_no=@ent_no"
                    cmd.ExecuteNonQuery()
                    ' Clearing again leaves later statements that embed their values as text
                    ' without stray parameters.
                    cmd.Parameters.Clear()

                End If
                '*****************************************************************

                If P_Dt_Detail1_Table IsNot Nothing Then
                    '4
                    cmd.CommandText = "select * from " & TABLE_NAME_DETAIL & ""
                    da = New SqlClient.SqlDataAdapter(cmd)
                    cb = New SqlClient.SqlCommandBuilder(da)
                    da.Update(P_Dt_Detail1_Table)
                End If


                '5
                cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
                da = New SqlClient.SqlDataAdapter(cmd)
                cb = New SqlClient.SqlCommandBuilder(da)
                da.Update(P_Dt_Detail_Table)


                ' For each grid row except the last whose col_cp is True or 1, this sets CP=1 on
                ' the matching T_pu_dt lines. For example, col_puentno 12, col_pu_item_srno 3 and
                ' col_Nosr 2 match ent_no 12, sr_no 0 or 3, and no_sr 2. Unticked rows are not
                ' reset here; DataDelete_ROLL sets CP back to 0.
                For i = 0 To P_Dgv2.Rows.Count - 2
                    ' Or evaluates both comparisons, so each cell value is compared with True and
                    ' with 1.
                    If P_Dgv2.Item("col_cp", i).Value = True Or P_Dgv2.Item("col_cp", i).Value = 1 Then

                        cmd.CommandText = "update T_pu_dt set CP=1 where " & ccc_co_query & " and ent_no = " & Val(P_Dgv2.Item("col_puentno", i).Value) & " and sr_no in (0," & Val(P_Dgv2.Item("col_pu_item_srno", i).Value) & ") and no_sr = " & Val(P_Dgv2.Item("col_Nosr", i).Value) & ""
                        cmd.ExecuteNonQuery()

                    End If
                Next

                ' The loop body runs exactly once. On edit it sets the header's item code on every
                ' i_mill_it row whose SND_ENTNO is this entry.
                For i = 0 To 0
                    If P_BtnClick = 2 Then 'if btnedit clicked

                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@item_code", P_Item_Code)
                        cmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                        cmd.CommandText = "update i_mill_it set ITEM_CODE=@item_code where " & ccc_co_query & " and SND_ENTNO = @ent_no"
                        cmd.ExecuteNonQuery()
                    End If
                Next

                tr.Commit()

            Catch ex As Exception
                ' Any failure undoes the whole save, header included. The ByRef flag then makes
                ' SaveDataObj return 0.
                tr.Rollback()
                p_HasError = True
                MsgBox(ex.Message)
            Finally
                ' The connection is closed on both commit and rollback.
                If Not (con Is Nothing) Then
                    con.Close()
                    con = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' In one transaction, removes the entry's rows from both detail tables and the header,
        ''' sets CP = 0 on the T_pu_dt lines the grid refers to, and sets STATUS 'P' on the
        ''' T_purchase row P_PuEntNo. Returns 1 on commit and 0 on rollback, and shows no message.
        ''' </summary>
        Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv2, ByVal P_PuEntNo) As Integer
            Dim sSQL_Strg As String = All_sSQL_Strg
            Dim con As New SqlClient.SqlConnection(sSQL_Strg)
            Dim da As New SqlClient.SqlDataAdapter
            Dim cb As New SqlClient.SqlCommandBuilder
            Dim tr As SqlClient.SqlTransaction
            Dim cmd As SqlClient.SqlCommand = con.CreateCommand
            Dim i As Integer
            con.Open()
            tr = con.BeginTransaction

            Try
                cmd.Transaction = tr
                cmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                cmd.Parameters.AddWithValue("@pu_entno", P_PuEntNo)

                ' Detail rows are deleted before the header, so no child rows outlive their
                ' ENT_NO.
                cmd.CommandText = "delete from " & TABLE_NAME_DTL & "    where " & ccc_co_query & " and ent_no=@ent_no"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "delete from " & TABLE_NAME_DETAIL & " where " & ccc_co_query & " and ent_no=@ent_no"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "delete from " & TABLE_NAME & "        where " & ccc_co_query & " and ent_no=@ent_no"
                cmd.ExecuteNonQuery()

                ' Every grid row is released against the row's own col_puentno, as in the
                ' save.
                For i = 0 To P_Dgv2.Rows.Count - 2
                    ' Unlike the save, col_cp is not tested here, so every line the grid refers to
                    ' is reset, ticked or not.
                    cmd.CommandText = "update T_pu_dt set  CP = 0 where " & ccc_co_query & " and ent_no = " & Val(P_Dgv2.Item("col_puentno", i).Value) & " and sr_no in (0," & Val(P_Dgv2.Item("col_pu_item_srno", i).Value) & ") and no_sr = " & Val(P_Dgv2.Item("col_Nosr", i).Value) & ""
                    cmd.ExecuteNonQuery()

                Next

                ' This uses the single purchase entry passed in, not the per-row col_puentno
                ' values used above.
                cmd.CommandText = "update T_purchase set  STATUS = 'P' where " & ccc_co_query & " and ent_no = @pu_entno"
                cmd.ExecuteNonQuery()

                tr.Commit()
                Return 1

            Catch ex As Exception
                ' The error is swallowed, and only the 0 return value tells the caller that
                ' nothing changed.
                tr.Rollback()
                Return 0
            Finally
                If Not (con Is Nothing) Then
                    con.Close()
                    con = Nothing
                End If
            End Try
        End Function
    End Class
End Namespace
