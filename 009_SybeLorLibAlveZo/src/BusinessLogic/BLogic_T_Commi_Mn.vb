' Reads, saves and deletes commission vouchers, each made of one header row in T_COMMI_MN and
' detail rows in T_COMMI_RPD, with the detail lines taken from a grid. GetDataObj maps the first
' row of a query into an Obj_T_Commi_Mn. SaveData_ROLL builds the header row and the detail
' DataTable in memory, then passes both with the grid to SaveFinal_ROLL. SaveFinal_ROLL writes
' everything in one SQL transaction and stamps the voucher number onto the source bill rows.
' DataDelete_ROLL reverses this in its own transaction, and all methods rely on the shared
' ccc_co_path, ccc_co_query and All_sSQL_Strg values.
Imports System.Data.SqlClient
Imports EltaNex.EltaNex
Imports SybeLor.LibAlveZo.Objects
Imports Js_DataGridView
Imports System.Management

Namespace BusinessLogic


    ''' <summary>
    ''' Keeps no per-voucher state; besides one DataAccess instance it holds only the two table
    ''' names used by every method.
    ''' </summary>
    Public Class BLogic_T_Commi_Mn

        ''' <summary>
        ''' Used by GetDataObj only; SaveData_ROLL declares a local of the same name, which hides
        ''' this field inside that method.
        ''' </summary>
        Dim Obj_DataAccess As New DataAccess
        ''' <summary>
        ''' Header table, looked up and numbered by ENT_NO.
        ''' </summary>
        Shared ReadOnly TABLE_NAME As String = "T_COMMI_MN"
        ''' <summary>
        ''' Detail table; its rows carry the header's ENT_NO and are numbered by NO_SR.
        ''' </summary>
        Shared ReadOnly TABLE_NAME_DTL As String = "T_COMMI_RPD"

        ''' <summary>
        ''' Maps only the first row the caller's query returns and gives Nothing when it returns no
        ''' rows, so callers must test for Nothing. The query must supply every column read below,
        ''' including TOT_COMMI_AMT, TOT_BILLAMT, BR_NAME and BR1_NAME, or the row lookup throws.
        ''' </summary>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_T_Commi_Mn
            Dim _Table As New DataTable
            _Table = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim ObjT_Commi_Mn As New Obj_T_Commi_Mn
            If _Table.Rows.Count > 0 Then
                ' Val reads numbers from the text form, so an empty or DBNull column gives 0 and
                ' text such as "12.5x" gives 12.5.
                ObjT_Commi_Mn.T_ENT_NO = Val(_Table.Rows(0)("ent_no").ToString)
                ObjT_Commi_Mn.T_CO_PATH = _Table.Rows(0)("co_path").ToString
                ObjT_Commi_Mn.T_BR_CODE = Val(_Table.Rows(0)("br_code").ToString)
                ObjT_Commi_Mn.T_BR1_CODE = Val(_Table.Rows(0)("br1_code").ToString)
                ObjT_Commi_Mn.T_VOU_NO = Val(_Table.Rows(0)("vou_no").ToString)
                ObjT_Commi_Mn.T_CVOU_NO = _Table.Rows(0)("cvou_no").ToString
                ObjT_Commi_Mn.T_NCVOU_NO = _Table.Rows(0)("ncvou_no").ToString
                ObjT_Commi_Mn.T_VOU_DATE = _Table.Rows(0)("vou_date").ToString
                ObjT_Commi_Mn.T_REMARK_1 = _Table.Rows(0)("remark_1").ToString
                ObjT_Commi_Mn.T_REMARK_2 = _Table.Rows(0)("remark_2").ToString
                ObjT_Commi_Mn.T_COMMI_PER = Val(_Table.Rows(0)("COMMI_PER").ToString)
                ObjT_Commi_Mn.T_COMMI_AMT = Val(_Table.Rows(0)("TOT_COMMI_AMT").ToString)
                ObjT_Commi_Mn.T_BILL_AMT = Val(_Table.Rows(0)("TOT_BILLAMT").ToString)
                ObjT_Commi_Mn.T_BR_NAME = _Table.Rows(0)("BR_NAME").ToString
                ObjT_Commi_Mn.T_BR1_NAME = _Table.Rows(0)("BR1_NAME").ToString
            Else
                ObjT_Commi_Mn = Nothing
            End If
            Return ObjT_Commi_Mn
        End Function

        ''' <summary>
        ''' Returns -1 when a non-zero T_ENT_NO names no stored header, 0 after a message box when
        ''' building the rows or the final write fails, and 1 on success.
        ''' </summary>
        Public Function SaveData_ROLL(ByVal objAddress As Obj_T_Commi_Mn, ByVal P_Dgv As Js1_DataGridView, ByVal P_Tmp_Data_Table As DataTable, ByVal P_BtnClick As Integer) As Integer
            Dim Main_Table As DataTable = Nothing
            Dim DtlBrk_Table As DataTable = Nothing
            Dim newRow As DataRow
            Dim Obj_DataAccess As DataAccess = Nothing
            Obj_DataAccess = New DataAccess
            Dim L_ENT_NO As Integer
            Dim L_NcVou_No As String
            Dim L_Vou_Date As String
            Try
                ' A non-zero entry number converts to True, so 58 loads the stored header for
                ' editing while 0 starts a blank row from the table's schema.
                If objAddress.T_ENT_NO Then
                    Main_Table = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                    If Main_Table Is Nothing OrElse Main_Table.Rows.Count = 0 Then
                        Return -1
                    End If
                    ' Editing the loaded row in place marks it Modified, so the adapter in
                    ' SaveFinal_ROLL issues an update for it.
                    newRow = Main_Table.Rows(0)
                Else
                    Main_Table = Obj_DataAccess.GetSchema(TABLE_NAME)
                    newRow = Main_Table.NewRow()
                End If
                L_NcVou_No = objAddress.T_NCVOU_NO
                L_Vou_Date = objAddress.T_VOU_DATE
                newRow("CO_PATH") = ccc_co_path
                newRow("ENT_NO") = objAddress.T_ENT_NO
                newRow("VOU_NO") = objAddress.T_VOU_NO
                newRow("CVOU_NO") = objAddress.T_CVOU_NO
                newRow("NCVOU_NO") = objAddress.T_NCVOU_NO
                newRow("VOU_DATE") = objAddress.T_VOU_DATE
                newRow("TEXT_ONAMT") = objAddress.T_TEXT_ONAMT
                newRow("BR_CODE") = objAddress.T_BR_CODE
                newRow("BR1_CODE") = objAddress.T_BR1_CODE
                newRow("BILL_AMT") = objAddress.T_BILL_AMT
                newRow("COMMI_PER") = objAddress.T_COMMI_PER
                newRow("COMMI_AMT") = objAddress.T_COMMI_AMT
                newRow("REMARK_1") = objAddress.T_REMARK_1
                newRow("REMARK_2") = objAddress.T_REMARK_2
                ' New entries take the next number: if GetMaxID returns 57, the header gets ENT_NO
                ' 58 and L_ENT_NO carries 58 to every detail row. Only a new row needs adding,
                ' since a loaded row already sits in the table.
                If objAddress.T_ENT_NO = 0 Then
                    objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                    newRow("ENT_NO") = objAddress.T_ENT_NO + 1
                    L_ENT_NO = objAddress.T_ENT_NO + 1
                    Main_Table.Rows.Add(newRow)
                Else
                    L_ENT_NO = objAddress.T_ENT_NO
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try
            Try
                For I = 0 To P_Dgv.Rows.Count - 2
                    If I = 0 Then
                        ' Created on the first pass only, so if the grid holds no data rows the
                        ' detail table stays Nothing.
                        DtlBrk_Table = Obj_DataAccess.GetSchema(TABLE_NAME_DTL)
                    End If
                    newRow = DtlBrk_Table.NewRow()
                    newRow("CO_PATH") = ccc_co_path
                    newRow("ENT_NO") = L_ENT_NO
                    ' Lines are numbered from 1 in grid order.
                    newRow("NO_SR") = I + 1
                    newRow("NCVOU_NO") = objAddress.T_NCVOU_NO
                    newRow("TYPE") = P_Dgv.Item("ColType", I).Value
                    newRow("AC_CODE") = Val(P_Dgv.Item("ColPartyCode", I).Value)
                    newRow("OLD_NEW") = P_Dgv.Item("ColOldNew", I).Value
                    newRow("NCBILL_NO") = P_Dgv.Item("ColBillNo", I).Value
                    newRow("BILL_DATE") = P_Dgv.Item("ColBillDt", I).Value
                    newRow("PAID_DATE") = P_Dgv.Item("ColPaidDt", I).Value
                    newRow("BILL_AMT") = Val(P_Dgv.Item("ColBillAmt", I).Value)
                    newRow("COMMI_PER") = Val(P_Dgv.Item("ColCommiPer", I).Value)
                    newRow("COMMI_AMT") = Val(P_Dgv.Item("ColCommiAmt", I).Value)
                    newRow("REMARK_1") = P_Dgv.Item("ColRem1", I).Value
                    ' Keeps the source document's entry number; SaveFinal_ROLL reads the same grid
                    ' column to find the bill it stamps.
                    newRow("XX_ENTNO") = P_Dgv.Item("ColXXEntNo", I).Value
                    DtlBrk_Table.Rows.Add(newRow)
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try
            Dim HasError As Boolean = False
            ' HasError is passed ByRef and becomes True only in SaveFinal_ROLL's catch block.
            SaveFinal_ROLL(Main_Table, DtlBrk_Table, L_ENT_NO, P_BtnClick, HasError, P_Dgv, L_NcVou_No)
            If Not HasError Then
                SaveData_ROLL = 1
            Else
                SaveData_ROLL = 0
            End If
        End Function

        ''' <summary>
        ''' Commits only when the header, the details and every stamp succeed; any exception rolls
        ''' all of it back, shows the message and sets p_HasError. The connection is closed in every
        ''' case.
        ''' </summary>
        Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_EntNo _
                      , ByVal P_BtnClick _
                      , ByRef p_HasError, ByVal P_Dgv, ByVal P_NcVou_No)

            Dim TRAN_CONN_STRING As String = All_sSQL_Strg
            Dim TRAN_SQL_CONN As New System.Data.SqlClient.SqlConnection(TRAN_CONN_STRING)
            Dim TRAN_SQL_ADAPTER As New System.Data.SqlClient.SqlDataAdapter
            Dim TRAN_SQL_BUILD As New System.Data.SqlClient.SqlCommandBuilder
            Dim TRAN_SQL_TRANSACTION As System.Data.SqlClient.SqlTransaction
            Dim TRAN_CMD As System.Data.SqlClient.SqlCommand = TRAN_SQL_CONN.CreateCommand()
            TRAN_SQL_CONN.Open()
            TRAN_SQL_TRANSACTION = TRAN_SQL_CONN.BeginTransaction()
            Try
                TRAN_CMD.Transaction = TRAN_SQL_TRANSACTION
                TRAN_CMD.CommandType = CommandType.Text
                TRAN_CMD.CommandText = "select * from " & TABLE_NAME & ""
                TRAN_SQL_ADAPTER = New System.Data.SqlClient.SqlDataAdapter(TRAN_CMD)
                ' The command builder derives insert and update statements from this select, and
                ' because the select command carries the transaction those statements run inside
                ' it. Update writes only rows whose state is Added or Modified.
                TRAN_SQL_BUILD = New System.Data.SqlClient.SqlCommandBuilder(TRAN_SQL_ADAPTER)
                TRAN_SQL_ADAPTER.Update(P_Dt_Main_Table)
                ' When P_BtnClick is 2, the stored detail rows of this entry are deleted first, so
                ' the newly built rows replace them instead of sitting beside them.
                If P_BtnClick = 2 Then
                    TRAN_CMD.Parameters.AddWithValue("@EntNo", P_EntNo)
                    TRAN_CMD.CommandText = "delete from " & TABLE_NAME_DTL _
                                   & " where " & ccc_co_query _
                                   & " and ent_no=@EntNo"
                    TRAN_CMD.ExecuteNonQuery()
                End If
                ' The same command object is reused; changing its text points the next adapter at
                ' the detail table.
                TRAN_CMD.CommandText = "select * from " & TABLE_NAME_DTL & ""
                TRAN_SQL_ADAPTER = New System.Data.SqlClient.SqlDataAdapter(TRAN_CMD)
                TRAN_SQL_BUILD = New System.Data.SqlClient.SqlCommandBuilder(TRAN_SQL_ADAPTER)
                TRAN_SQL_ADAPTER.Update(P_Dt_Detail_Table)

                ' The voucher number is bound once and shared by every update in the loop; an
                ' @EntNo added earlier stays in the collection but these statements don't
                ' reference it.
                TRAN_CMD.Parameters.AddWithValue("@NcVouNo", Convert.ToString(P_NcVou_No))
                For I = 0 To P_Dgv.Rows.Count - 2
                    ' ColOldNew picks the source table: N rows go by ColType to T_SALES (SL),
                    ' T_SL_RETU (SLRT) or T_JV_GST (CRNT), and O rows go to T_OS_BILL. ColXXEntNo
                    ' passes through Val, so a number is spliced in as ent_no.
                    If P_Dgv.Item("ColOldNew", I).Value.ToString.Trim = "N" Then
                        If P_Dgv.Item("ColType", I).Value.ToString.Trim = "SL" Then
                            TRAN_CMD.CommandText = "update T_SALES set BRK_NCBILL_NO=@NcVouNo where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                        ElseIf P_Dgv.Item("ColType", I).Value.ToString.Trim = "SLRT" Then
                            TRAN_CMD.CommandText = "update T_SL_RETU set BRK_NCBILL_NO=@NcVouNo where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                        ElseIf P_Dgv.Item("ColType", I).Value.ToString.Trim = "CRNT" Then
                            TRAN_CMD.CommandText = "update T_JV_GST set BRK_NCBILL_NO=@NcVouNo where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                        End If
                    ElseIf P_Dgv.Item("ColOldNew", I).Value.ToString.Trim = "O" Then
                        TRAN_CMD.CommandText = "update T_OS_BILL set BRK_NCBILL_NO=@NcVouNo where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                    End If
                    TRAN_CMD.ExecuteNonQuery()


                Next
                TRAN_SQL_TRANSACTION.Commit()

            Catch Ex As Exception

                TRAN_SQL_TRANSACTION.Rollback()
                ' Tells SaveData_ROLL to return 0.
                p_HasError = True
                MsgBox(Ex.Message)
            Finally
                If TRAN_SQL_CONN IsNot Nothing Then
                    TRAN_SQL_CONN.Close()
                    TRAN_SQL_CONN = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Deletes the details, then the header, then clears BRK_NCBILL_NO on each source row
        ''' listed in the grid, reversing the stamps SaveFinal_ROLL set. The grid must still show
        ''' the entry's lines, because only those rows are cleared. Returns 1 after commit and 0
        ''' after rollback, without a message.
        ''' </summary>
        Public Function DataDelete_ROLL(ByVal P_EntNo, ByVal P_Dgv) As Integer
            Dim TRAN_CONN_STRING As String = All_sSQL_Strg
            Dim TRAN_SQL_CONN As New System.Data.SqlClient.SqlConnection(TRAN_CONN_STRING)
            Dim TRAN_SQL_ADAPTER As New System.Data.SqlClient.SqlDataAdapter
            Dim TRAN_SQL_BUILD As New System.Data.SqlClient.SqlCommandBuilder
            Dim TRAN_SQL_TRANSACTION As System.Data.SqlClient.SqlTransaction
            Dim TRAN_CMD As System.Data.SqlClient.SqlCommand = TRAN_SQL_CONN.CreateCommand()

            TRAN_SQL_CONN.Open()
            TRAN_SQL_TRANSACTION = TRAN_SQL_CONN.BeginTransaction()
            Try
                TRAN_CMD.Transaction = TRAN_SQL_TRANSACTION
                ' One @EntNo parameter serves both delete statements.
                TRAN_CMD.Parameters.AddWithValue("@EntNo", P_EntNo)
                TRAN_CMD.CommandText = "delete from " & TABLE_NAME_DTL _
                                       & " where " & ccc_co_query _
                                       & " and ent_no=@EntNo"
                TRAN_CMD.ExecuteNonQuery()

                TRAN_CMD.CommandText = "delete from " & TABLE_NAME _
                                       & "     where " & ccc_co_query _
                                       & " and ent_no=@EntNo"
                TRAN_CMD.ExecuteNonQuery()

                ' Walks the same rows as the save, leaving out the grid's blank entry row.
                For I = 0 To P_Dgv.Rows.Count - 2
                    ' Routing is the same as in SaveFinal_ROLL, but each matched row's
                    ' BRK_NCBILL_NO is set to NULL.
                    If P_Dgv.Item("ColOldNew", I).Value.ToString.Trim = "N" Then
                        If P_Dgv.Item("ColType", I).Value.ToString.Trim = "SL" Then
                            TRAN_CMD.CommandText = "update T_SALES set BRK_NCBILL_NO=NULL where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                        ElseIf P_Dgv.Item("ColType", I).Value.ToString.Trim = "SLRT" Then
                            TRAN_CMD.CommandText = "update T_Sl_RETU set BRK_NCBILL_NO=NULL where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                        ElseIf P_Dgv.Item("ColType", I).Value.ToString.Trim = "CRNT" Then
                            TRAN_CMD.CommandText = "update T_JV_GST set BRK_NCBILL_NO=NULL where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                        End If
                    ElseIf P_Dgv.Item("ColOldNew", I).Value.ToString.Trim = "O" Then
                        TRAN_CMD.CommandText = "update T_OS_BILL set BRK_NCBILL_NO=NULL where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("ColXXEntNo", I).Value) & ""
                    End If
                    TRAN_CMD.ExecuteNonQuery()

                Next

                TRAN_SQL_TRANSACTION.Commit()
                ' Returning inside Try still runs Finally, so the connection is closed before the
                ' caller gets 1.
                Return 1
            Catch Ex As Exception
                TRAN_SQL_TRANSACTION.Rollback()
                Return 0
            Finally
                If TRAN_SQL_CONN IsNot Nothing Then
                    TRAN_SQL_CONN.Close()
                    TRAN_SQL_CONN = Nothing
                End If
            End Try
        End Function

    End Class


End Namespace
