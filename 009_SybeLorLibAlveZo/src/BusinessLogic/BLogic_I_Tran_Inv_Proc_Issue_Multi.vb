' Loads, saves and deletes mill issue challans, stored as one header row in I_MILL_CH with child
' rows in I_MILL_DT and I_MILL_CH_DTL. GetDataObj reads the first row of a caller-supplied query
' into an Obj_I_Tran_Inv_Proc_Issue. SaveDataObj fills in-memory DataTables from that object and
' two grids, then hands them to SaveFinal_ROLL, which writes everything in one SQL transaction. On
' an edit, SaveFinal_ROLL deletes the old child rows before inserting the new ones, so each save
' replaces the whole detail set. DataDelete_ROLL removes all three tables' rows for an entry in
' one transaction and clears the CP flag on the linked T_pu_dt rows.
Imports Js_DataGridView
Imports EltaNex
Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.DataAccess

Namespace BusinessLogic
Public Class BLogic_I_Tran_Inv_Proc_Issue_Multi

    ''' <summary>
    ''' Used only by GetDataObj; SaveDataObj creates its own DataAccess instance.
    ''' </summary>
    Dim Obj_DataAccess As DataAccess

    ''' <summary>
    ''' Child rows built from P_Dgv2, keyed by ENT_NO and SR_NO.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "I_MILL_DT" 'dasturke badle jis table pr quary chalani hoi
    ''' <summary>
    ''' Child rows built from P_Dgv1, keyed by ENT_NO and NO_SR.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DETAIL As String = "I_MILL_CH_DTL" 'dasturke badle jis table pr quary chalani hoi
    ''' <summary>
    ''' Header table; its ENT_NO links the rows in both child tables.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "I_MILL_CH"  'dasturke badle jis table pr quary chalani hoi

#Region " Constructor Code "

    Public Sub New()
        Obj_DataAccess = New DataAccess

    End Sub

#End Region

#Region " GetData Code "

    ''' <summary>
    ''' Returns Nothing when the query yields no rows, so callers must check for it before use.
    ''' </summary>
    Public Function GetDataObj(P_Table, P_Query) As Objects.Obj_I_Tran_Inv_Proc_Issue

        Dim dtb As New DataTable
        ' Only row 0 is read, so the query should select a single challan. It must return every
        ' column named below, including the joined J_NAME, P_NAME and ITEM_NAME, or indexing the
        ' row throws.
        dtb = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim ObjAddress = New Objects.Obj_I_Tran_Inv_Proc_Issue

        If dtb.Rows.Count > 0 Then
            ObjAddress.T_CO_PATH = dtb.Rows(0)("CO_PATH").ToString
            ObjAddress.T_ENT_NO = dtb.Rows(0)("ENT_NO").ToString
            ObjAddress.T_TR_CODE = dtb.Rows(0)("TR_CODE").ToString
            ObjAddress.T_RE_FINISH = dtb.Rows(0)("RE_FINISH").ToString

            ObjAddress.T_CHLN_NO = dtb.Rows(0)("CHLN_NO").ToString
            ObjAddress.T_CCHLN_NO = dtb.Rows(0)("CCHLN_NO").ToString
            ObjAddress.T_NCCHLN_NO = dtb.Rows(0)("NCCHLN_NO").ToString
            ObjAddress.T_CHLN_DATE = dtb.Rows(0)("CHLN_DATE").ToString
            ObjAddress.T_AC_CODE = dtb.Rows(0)("AC_CODE").ToString
            ObjAddress.T_PU_CODE = dtb.Rows(0)("PU_CODE").ToString

            ObjAddress.T_ITEM_CODE = dtb.Rows(0)("ITEM_CODE").ToString
            ObjAddress.T_ISS_PCS = dtb.Rows(0)("ISS_PCS").ToString
            ObjAddress.T_ISS_QTY = dtb.Rows(0)("ISS_QTY").ToString
            ObjAddress.T_PU_RATE = dtb.Rows(0)("PU_RATE").ToString
            ObjAddress.T_PU_AMOUNT = dtb.Rows(0)("PU_AMOUNT").ToString
            ObjAddress.T_LOT_NO = dtb.Rows(0)("LOT_NO").ToString
            ObjAddress.T_REMARK_1 = dtb.Rows(0)("REMARK_1").ToString
            ObjAddress.T_REMARK_2 = dtb.Rows(0)("REMARK_2").ToString
            ObjAddress.T_PU_BILLNO = dtb.Rows(0)("PU_BILLNO").ToString
            ObjAddress.T_PU_ENTNO = dtb.Rows(0)("PU_ENTNO").ToString
            ObjAddress.T_PENDING = dtb.Rows(0)("PENDING").ToString
            ObjAddress.T_LAST_YEAR = dtb.Rows(0)("LAST_YEAR").ToString
            ObjAddress.T_REC_PCS = dtb.Rows(0)("REC_PCS").ToString
            ObjAddress.T_REC_QTY = dtb.Rows(0)("REC_QTY").ToString
            ObjAddress.T_BAL_PCS = dtb.Rows(0)("BAL_PCS").ToString
            ObjAddress.T_BAL_QTY = dtb.Rows(0)("BAL_QTY").ToString
            ObjAddress.T_FLT_CODE = dtb.Rows(0)("FLT_CODE").ToString

            ObjAddress.T_AC_NAME = dtb.Rows(0)("J_NAME").ToString
            ObjAddress.T_PU_NAME = dtb.Rows(0)("P_NAME").ToString
            ObjAddress.T_ITEM_NAME = dtb.Rows(0)("ITEM_NAME").ToString
            ObjAddress.T_XX_ENTNO = dtb.Rows(0)("XX_ENTNO").ToString

            ObjAddress.T_ISS_KGS = dtb.Rows(0)("ISS_KGS").ToString
            ObjAddress.T_REC_KGS = dtb.Rows(0)("REC_KGS").ToString
            ObjAddress.T_BAL_KGS = dtb.Rows(0)("BAL_KGS").ToString
            ObjAddress.T_MASTER_NAME = dtb.Rows(0)("MASTER_NAME").ToString
            ObjAddress.T_TRANSPORT = dtb.Rows(0)("TRANSPORT").ToString
            ObjAddress.T_LR_NO = dtb.Rows(0)("LR_NO").ToString
            ObjAddress.T_MARKA_NO = dtb.Rows(0)("MARKA_NO").ToString
            ObjAddress.T_JOB_RATE = dtb.Rows(0)("JOB_RATE").ToString

            ObjAddress.T_RF_SRAL_NO = dtb.Rows(0)("RF_SRAL_NO").ToString
            ObjAddress.T_RF_SR_NO = dtb.Rows(0)("RF_SR_NO").ToString
            ' The branch and finish codes are not read from the row and are always 0, matching
            ' what SaveDataObj writes.
            ObjAddress.T_BR_CODE = 0
            ObjAddress.T_FINISH_CODE = 0
        Else
            ObjAddress = Nothing
        End If
        Return ObjAddress
    End Function

#End Region

#Region " SaveData Code "

    ''' <summary>
    ''' Returns 1 on success, 0 after any shown error, and -1 when an edit targets an ENT_NO that no
    ''' longer exists. P_BtnClick = 2 selects the edit path in SaveFinal_ROLL.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As Obj_I_Tran_Inv_Proc_Issue, ByVal P_Dgv1 As Js_DataGridView.Js1_DataGridView, ByVal P_Dgv2 As Js_DataGridView.Js1_DataGridView, ByVal P_BtnClick As Integer, ByVal PP_PU_ENTNO As Integer) As Integer
        Dim Dtl_EntNo As Integer


        'in this part of code you will get existing record for edit purpose or new record for inserting purpose.
        'Create New instance of DataAccess
        Dim dtb = DirectCast(Nothing, DataTable)
        Dim drow As DataRow
        Dim objDataAccess = DirectCast(Nothing, DataAccess)
        'Getting Existing record for edit purpose
        objDataAccess = New DataAccess
        Try

            ' A nonzero T_ENT_NO means edit: the existing row is loaded and modified in place.
            ' Zero means insert: an empty row with the table's schema is created.
            If objAddress.T_ENT_NO <> 0 Then
                dtb = objDataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                If dtb Is Nothing OrElse dtb.Rows.Count = 0 Then
                    Return -1 'Return -1 from here if the entry number is greater than 0 and no record exists for it.
                End If
                drow = dtb.Rows(0)
            Else
                dtb = objDataAccess.GetSchema(TABLE_NAME)
                drow = dtb.NewRow() 'Creating New Row for Inserting new Record.

            End If
            ' CO_PATH and CO_CODE always take the current ccc_ values, even when editing an
            ' existing row.
            drow("CO_PATH") = ccc_co_path
            drow("CO_CODE") = ccc_co_code

            drow("ENT_NO") = objAddress.T_ENT_NO
            drow("TR_CODE") = objAddress.T_TR_CODE
            drow("RE_FINISH") = objAddress.T_RE_FINISH

            drow("CHLN_NO") = objAddress.T_CHLN_NO
            drow("CCHLN_NO") = objAddress.T_CCHLN_NO
            drow("NCCHLN_NO") = objAddress.T_NCCHLN_NO
            drow("CHLN_DATE") = objAddress.T_CHLN_DATE
            drow("AC_CODE") = objAddress.T_AC_CODE
            drow("PU_CODE") = objAddress.T_PU_CODE
            drow("ITEM_CODE") = objAddress.T_ITEM_CODE
            drow("ISS_PCS") = objAddress.T_ISS_PCS
            drow("ISS_QTY") = objAddress.T_ISS_QTY
            drow("PU_RATE") = objAddress.T_PU_RATE
            drow("PU_AMOUNT") = objAddress.T_PU_AMOUNT
            drow("LOT_NO") = objAddress.T_LOT_NO
            drow("REMARK_1") = objAddress.T_REMARK_1
            drow("REMARK_2") = objAddress.T_REMARK_2
            drow("PU_BILLNO") = objAddress.T_PU_BILLNO
            drow("PU_ENTNO") = objAddress.T_PU_ENTNO
            drow("PENDING") = objAddress.T_PENDING
            drow("LAST_YEAR") = objAddress.T_LAST_YEAR
            drow("REC_PCS") = objAddress.T_REC_PCS
            drow("REC_QTY") = objAddress.T_REC_QTY
            drow("BAL_PCS") = objAddress.T_BAL_PCS
            drow("BAL_QTY") = objAddress.T_BAL_QTY
            drow("FLT_CODE") = objAddress.T_FLT_CODE
            drow("XX_ENTNO") = objAddress.T_XX_ENTNO
            ' The column name F_SINGLE_MULTI differs from the property name T_SINGLE_MULTI.
            drow("F_SINGLE_MULTI") = objAddress.T_SINGLE_MULTI
            drow("ISS_KGS") = objAddress.T_ISS_KGS
            drow("REC_KGS") = objAddress.T_REC_KGS
            drow("BAL_KGS") = objAddress.T_BAL_KGS
            drow("MASTER_NAME") = objAddress.T_MASTER_NAME
            drow("TRANSPORT") = objAddress.T_TRANSPORT
            drow("LR_NO") = objAddress.T_LR_NO
            drow("MARKA_NO") = objAddress.T_MARKA_NO
            drow("JOB_RATE") = objAddress.T_JOB_RATE
            drow("RF_SRAL_NO") = objAddress.T_RF_SRAL_NO
            drow("RF_SR_NO") = objAddress.T_RF_SR_NO
            drow("JOB_NUM") = objAddress.T_JOB_NUM
            ' BR_CODE and FINISH_CODE are forced to 0 on every save.
            drow("BR_CODE") = 0
            drow("FINISH_CODE") = 0

            ' The new ENT_NO is the current maximum plus one. For example, a maximum of 41 gives
            ' 42. Only a new row needs Rows.Add, because an edited row already belongs to dtb.
            If objAddress.T_ENT_NO = 0 Then
                objAddress.T_ENT_NO = objDataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                drow("ENT_NO") = objAddress.T_ENT_NO + 1
                dtb.Rows.Add(drow)
            End If
            ' Dtl_EntNo is read back from the row, not from objAddress.T_ENT_NO. For new rows the
            ' object still holds the maximum (41 in the example above), while the row holds 42.
            ' The string is converted implicitly to Integer.
            Dtl_EntNo = drow("ent_no").ToString
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        Dim objAddressDetail = New Obj_I_Mill_Dt()
        Dim dtl1 As DataTable = Nothing
        Dim dtlr1 As DataRow


        Try


            ' With one grid row, no purchase lines were picked. A single detail row is built from
            ' the header's pieces, quantity and kgs, with the purchase link fields set to 0.
            If P_Dgv2.Rows.Count = 1 Then
                dtl1 = objDataAccess.GetSchema(TABLE_NAME_DTL)
                dtlr1 = dtl1.NewRow()
                dtlr1("CO_PATH") = ccc_co_path
                dtlr1("CO_CODE") = ccc_co_code
                dtlr1("ENT_NO") = Dtl_EntNo
                dtlr1("SR_NO") = 1
                dtlr1("IT_PCS") = objAddress.T_ISS_PCS
                dtlr1("IT_QTY") = objAddress.T_ISS_QTY
                dtlr1("IT_KGS") = objAddress.T_ISS_KGS
                dtlr1("REC_KGS") = 0.0
                dtlr1("PU_NO_SR") = 0
                dtlr1("PU_ENTNO") = 0
                dtlr1("PU_SRNO") = 0
                dtlr1("REC_QTY") = 0
                dtlr1("SHORT_QTY") = 0
                dtlr1("REC_ENTNO") = 0
                dtlr1("REC_SRALNO") = 0
                dtlr1("REC_NCBILLNO") = ""
                dtlr1("IT_REMARK") = ""
                dtlr1("REC_NOSR") = 0
                dtlr1("PU_IT_SRNO") = 0
                dtlr1("CP") = "P"
                dtlr1("JOBNO") = 0
                dtlr1("IT_QTY_TP") = objAddress.T_ISS_QTY
                dtlr1("XX_ENT_NO") = 0
                dtlr1("XX_SR_NO") = 0

                dtl1.Rows.Add(dtlr1)
            Else

                ' The loop stops at Count - 2, so the grid's last row is never saved. With three
                ' grid rows, only rows 0 and 1 become SR_NO 1 and 2.
                For i = 0 To P_Dgv2.Rows.Count - 2

                    If i = 0 Then
                        dtl1 = objDataAccess.GetSchema(TABLE_NAME_DTL)
                    End If

                    dtlr1 = dtl1.NewRow()
                    dtlr1("CO_PATH") = ccc_co_path
                    dtlr1("CO_CODE") = ccc_co_code
                    dtlr1("ENT_NO") = Dtl_EntNo
                    dtlr1("SR_NO") = i + 1
                    dtlr1("IT_PCS") = i + 1
                    ' Val returns 0 for empty or non-numeric cells, so a blank cell saves as 0
                    ' instead of failing.
                    dtlr1("IT_QTY") = Val(P_Dgv2.Item("col_dtl_qty", i).Value)
                    dtlr1("PU_NO_SR") = Val(P_Dgv2.Item("col_dtl_pu_nosr", i).Value)

                    dtlr1("PU_ENTNO") = Val(P_Dgv2.Item("col_dtl_pu_entno", i).Value)

                    dtlr1("PU_SRNO") = Val(P_Dgv2.Item("col_dtl_pu_srno", i).Value)

                    dtlr1("IT_KGS") = Val(P_Dgv2.Item("col_pu_kgs", i).Value)
                    dtlr1("REC_KGS") = 0.0
                    dtlr1("REC_QTY") = 0
                    dtlr1("SHORT_QTY") = 0
                    dtlr1("REC_ENTNO") = 0
                    dtlr1("REC_SRALNO") = 0
                    dtlr1("REC_NCBILLNO") = ""
                    dtlr1("IT_REMARK") = ""
                    dtlr1("REC_NOSR") = 0
                    dtlr1("PU_IT_SRNO") = Val(P_Dgv2.Item("col_dtl_pu_item_srno", i).Value)
                    dtlr1("CP") = "P"
                    dtlr1("JOBNO") = Val(P_Dgv2.Item("col_jobno", i).Value)
                    ' IT_QTY_TP gets the same grid quantity as IT_QTY.
                    dtlr1("IT_QTY_TP") = Val(P_Dgv2.Item("col_dtl_qty", i).Value)
                    dtlr1("XX_ENT_NO") = 0
                    dtlr1("XX_SR_NO") = 0

                    dtl1.Rows.Add(dtlr1)
                    Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        Dim objAddressDetail1 = New Obj_I_Mill_Ch_Dtl()
        Dim dtl As DataTable = Nothing
        Dim dtlr As DataRow

        Try
            ' If P_Dgv1 has one row or none, the loop body never runs and dtl stays Nothing.
            ' SaveFinal_ROLL checks for this before updating I_MILL_CH_DTL.
            For i = 0 To P_Dgv1.Rows.Count - 2

                If i = 0 Then
                    dtl = objDataAccess.GetSchema(TABLE_NAME_DETAIL)
                End If

                dtlr = dtl.NewRow()
                dtlr("CO_PATH") = ccc_co_path
                dtlr("CO_CODE") = ccc_co_code

                dtlr("ENT_NO") = Dtl_EntNo

                ' NO_SR restarts at 1 on each save. This is why the edit path deletes the old rows
                ' first instead of updating them.
                dtlr("NO_SR") = i + 1

                dtlr("ISS_DTL_PCS") = Val(P_Dgv1.Item("col_iss_pcs", i).Value)
                dtlr("ISS_DTL_QTY") = Val(P_Dgv1.Item("col_iss_qty", i).Value)
                dtlr("ISS_DTL_KGS") = Val(P_Dgv1.Item("col_iss_kgs", i).Value)
                dtlr("DTL_PU_RATE") = Val(P_Dgv1.Item("col_pu_rate", i).Value)
                dtlr("XX_ENTNO") = Val(P_Dgv1.Item("col_entno", i).Value)

                dtl.Rows.Add(dtlr)
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        Dim HasError As Boolean = False

        ' Errors from this step come back through the ByRef HasError flag, because SaveFinal_ROLL
        ' is a Sub and reports failures itself.
        SaveFinal_ROLL(dtb, dtl1, dtl, P_Dgv1, P_Dgv2, Dtl_EntNo, PP_PU_ENTNO, P_BtnClick, HasError, objAddress.T_ITEM_CODE)

        If HasError = False Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Every write shares one connection and one transaction, so a failure at any step rolls back
    ''' the header, the detail rows and the flag updates together.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_Detail1_Table, ByVal P_Dgv1, ByVal P_Dgv2, ByVal P_EntNo, ByVal P_PuEntNo, ByVal P_BtnClick, ByRef p_HasError, ByVal P_Item_Code)
        Dim strCn As String = All_sSQL_Strg
        Dim Cn As New SqlConnection(strCn)
        Dim da As New SqlDataAdapter
        Dim cb As New SqlCommandBuilder

        Dim Tran As SqlTransaction
        Dim Cmd = Cn.CreateCommand
        Cn.Open()
        Tran = Cn.BeginTransaction

        Try
            Cmd.Transaction = Tran
            Cmd.CommandType = CommandType.Text

            ' SqlCommandBuilder builds insert and update commands from this select. da.Update then
            ' inserts Added rows and updates Modified ones, so a new challan is inserted and an
            ' edited one is updated.
            Cmd.CommandText = "select * from " & TABLE_NAME & ""
            da = New SqlDataAdapter(Cmd)
            cb = New SqlCommandBuilder(da)
            da.Update(P_Dt_Main_Table)

            'if Update record then delete perivious Gvdetail record from table on savebutton click
            'Agr Update hoga tw phela he Gv detail% port child table \detail gv saari record delete karo fir next command me insert karo
            'Hamne Save pr he delete karava tha jabki issue voucher me Save/Update se pr karana padega
            If P_BtnClick = 2 Then
                ' The old child rows are removed only on edit. The freshly built rows would
                ' otherwise duplicate them. Both deletes reuse the same @ENT_NO parameter.
                Cmd.Parameters.AddWithValue("@ENT_NO", P_EntNo)
                Cmd.CommandText = "delete from " & TABLE_NAME_DTL & "    where " & ccc_co_query & " and ent_no=@ENT_NO"
                Cmd.ExecuteNonQuery()
                Cmd.CommandText = "delete from " & TABLE_NAME_DETAIL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
                Cmd.ExecuteNonQuery()
                ' The parameters are cleared so the later edit-only block can add @ENT_NO again
                ' without a duplicate parameter name.
                Cmd.Parameters.Clear()
            End If

            'If update record (in master table) then shown detail record perivious R/O in gv detail main table
            If P_Dt_Detail1_Table IsNot Nothing Then
                Cmd.CommandText = "select * from " & TABLE_NAME_DETAIL & ""
                da = New SqlDataAdapter(Cmd)
                cb = New SqlCommandBuilder(da)
                da.Update(P_Dt_Detail1_Table)
            End If

            Cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
            da = New SqlDataAdapter(Cmd)
            cb = New SqlCommandBuilder(da)
            da.Update(P_Dt_Detail_Table)

            Dim i As Integer
            For i = 0 To P_Dgv2.Rows.Count - 2
                ' Each purchase line's CP flag follows the grid's col_dtl_cp cell: 1 when checked,
                ' 0 otherwise. The match uses the purchase entry, NO_SR, and SR_NO equal to either
                ' 0 or the item's serial.
                If P_Dgv2.Item("col_dtl_cp", i).Value = True Then
                    Cmd.CommandText = "update T_pu_dt set  CP=1 where " & ccc_co_query & " and ent_no = " & Val(P_Dgv2.Item("col_dtl_pu_entno", i).Value) & " and sr_no in (0," & Val(P_Dgv2.Item("col_dtl_pu_item_srno", i).Value) & ") and no_sr =" & Val(P_Dgv2.Item("col_dtl_pu_nosr", i).Value) & ""
                    Cmd.ExecuteNonQuery()
                Else
                    Cmd.CommandText = "update T_pu_dt set  CP=0 where " & ccc_co_query & " and ent_no = " & Val(P_Dgv2.Item("col_dtl_pu_entno", i).Value) & " and sr_no in (0," & Val(P_Dgv2.Item("col_dtl_pu_item_srno", i).Value) & ") and no_sr =" & Val(P_Dgv2.Item("col_dtl_pu_nosr", i).Value) & ""
                    Cmd.ExecuteNonQuery()
                End If
            Next
            i = 0

            ' On edit, I_MILL_IT rows linked by SND_ENTNO get the header's current item code.
            If P_BtnClick = 2 Then
                Cmd.Parameters.AddWithValue("@ITEM_CODE", P_Item_Code)
                Cmd.Parameters.AddWithValue("@ENT_NO", P_EntNo)
                Cmd.CommandText = "update i_mill_it set ITEM_CODE=@ITEM_CODE where " & ccc_co_query & " and SND_ENTNO = @ENT_NO"
                Cmd.ExecuteNonQuery()
            End If
            Tran.Commit()

        Catch ex As Exception
            ' After a rollback nothing from this save is kept. The caller sees the failure only
            ' through p_HasError and the message box.
            Tran.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            ' The connection is always closed, whether the commit succeeds or fails.
            If Cn IsNot Nothing Then
                Cn.Close()
                Cn = Nothing
            End If
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns 1 after commit and 0 after rollback. Unlike the save path, no message is shown on
    ''' failure.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv2, ByVal P_PuEntNo) As Integer
        Dim strCn As String = All_sSQL_Strg
        Dim Cn As New SqlConnection(strCn)
        Dim da As New SqlDataAdapter
        Dim cb As New SqlCommandBuilder
        Dim Tran As SqlTransaction

        Dim Cmd = Cn.CreateCommand
        Cn.Open()
        Tran = Cn.BeginTransaction

        Try
            Cmd.Transaction = Tran

            Cmd.Parameters.AddWithValue("@ENT_NO", P_EntNo)
            ' Both child tables are cleared before the header row, all under the same @ENT_NO
            ' parameter.
            Cmd.CommandText = "delete from " & TABLE_NAME_DTL & "    where " & ccc_co_query & " and ent_no=@ENT_NO"
            Cmd.ExecuteNonQuery()
            Cmd.CommandText = "delete from " & TABLE_NAME_DETAIL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
            Cmd.ExecuteNonQuery()
            Cmd.CommandText = "delete from " & TABLE_NAME & "        where " & ccc_co_query & " and ent_no=@ENT_NO"
            Cmd.ExecuteNonQuery()

            Dim i As Integer
            ' Every saved grid row gets CP = 0 regardless of its checkbox, so all purchase lines
            ' this challan referenced are released. As in saving, the grid's last row is skipped.
            For i = 0 To P_Dgv2.Rows.Count - 2
                Cmd.CommandText = "update T_pu_dt set  CP = 0 where " & ccc_co_query & " and ent_no = " & Val(P_Dgv2.Item("col_dtl_pu_entno", i).Value) & "  and sr_no in (0," & Val(P_Dgv2.Item("col_dtl_pu_item_srno", i).Value) & ") and no_sr = " & Val(P_Dgv2.Item("col_dtl_pu_nosr", i).Value) & ""
                Cmd.ExecuteNonQuery()
            Next
            i = 0
            Tran.Commit()
            DataDelete_ROLL = 1

        Catch ex As Exception
            Tran.Rollback()
            DataDelete_ROLL = 0

        Finally
            If Cn IsNot Nothing Then
                Cn.Close()
                Cn = Nothing
            End If
        End Try

    End Function

End Class

End Namespace
