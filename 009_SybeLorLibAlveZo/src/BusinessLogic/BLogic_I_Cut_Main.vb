' Loads, saves and deletes a cutting entry made of one header row in I_CUT_MAIN and any number of
' detail rows in I_CUT_DETAIL, both keyed by ENT_NO. GetDataObj copies the first row of a query
' result onto an Obj_I_Cut_Main. SaveDataObj fills an edited or new header row from that object
' and builds fresh detail rows from the grid, then hands both tables to SaveFinal_ROLL, which
' writes them inside a single transaction. DataDelete_ROLL removes the detail rows and then the
' header row for one entry number in a transaction of its own, filtered by ccc_co_query.
Imports System.Data.SqlClient
Imports EltaNex.EltaNex

Namespace BusinessLogic
    Public Class BLogic_I_Cut_Main
        Private Shared ReadOnly TABLE_NAME_DTL As String = "I_CUT_DETAIL"
        Private Shared ReadOnly TABLE_NAME As String = "I_CUT_MAIN"
        Private Obj_DataAccess As DataAccess = New DataAccess()
        ''' <summary>
        ''' Only row 0 of the result is used and every column is copied as text, so extra rows are
        ''' ignored. Returns Nothing when no row matches, so callers must check for Nothing. J_NAME,
        ''' GP_ITEM and CUT_AC_NAME are read here but SaveDataObj does not write them back.
        ''' </summary>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Objects.Obj_I_Cut_Main
            Dim dtQuery As DataTable = New DataTable()

            dtQuery = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim obj_I_Cut_Main As New Objects.Obj_I_Cut_Main
            If dtQuery.Rows.Count > 0 Then
                obj_I_Cut_Main.T_CO_PATH = dtQuery.Rows(0).Item("CO_PATH").ToString
                obj_I_Cut_Main.T_ENT_NO = dtQuery.Rows(0).Item("ENT_NO").ToString
                obj_I_Cut_Main.T_FLT_CODE = dtQuery.Rows(0).Item("FLT_CODE").ToString
                obj_I_Cut_Main.T_SRAL_NO = dtQuery.Rows(0).Item("SRAL_NO").ToString
                obj_I_Cut_Main.T_ENT_DATE = dtQuery.Rows(0).Item("ENT_DATE").ToString
                obj_I_Cut_Main.T_AC_CODE = dtQuery.Rows(0).Item("AC_CODE").ToString
                obj_I_Cut_Main.T_LOT_NO = dtQuery.Rows(0).Item("LOT_NO").ToString
                obj_I_Cut_Main.T_TO_PCS = dtQuery.Rows(0).Item("TO_PCS").ToString
                obj_I_Cut_Main.T_TO_QTY = dtQuery.Rows(0).Item("TO_QTY").ToString
                obj_I_Cut_Main.T_GP_CODE = dtQuery.Rows(0).Item("GP_CODE").ToString
                obj_I_Cut_Main.T_REMARK_1 = dtQuery.Rows(0).Item("REMARK_1").ToString
                obj_I_Cut_Main.T_J_NAME = dtQuery.Rows(0).Item("J_NAME").ToString
                obj_I_Cut_Main.T_GP_ITEM = dtQuery.Rows(0).Item("GP_ITEM").ToString
                obj_I_Cut_Main.T_NCBILL_NO = dtQuery.Rows(0).Item("NCBILL_NO").ToString
                obj_I_Cut_Main.T_SR_NO = dtQuery.Rows(0).Item("SR_NO").ToString
                obj_I_Cut_Main.T_REMARK_2 = dtQuery.Rows(0).Item("REMARK_2").ToString
                obj_I_Cut_Main.T_CUT_AC_CODE = dtQuery.Rows(0).Item("CUT_AC_CODE").ToString
                obj_I_Cut_Main.T_CUT_AC_NAME = dtQuery.Rows(0).Item("CUT_AC_NAME").ToString

            Else
                obj_I_Cut_Main = Nothing
            End If
            Return obj_I_Cut_Main
        End Function

        ''' <summary>
        ''' Returns 1 when saved, 0 when the transaction or row building fails (the Return False in
        ''' the Catch blocks converts to 0), and -1 when a non-zero ENT_NO has no header row.
        ''' P_BtnClick is passed through, and a value of 2 makes SaveFinal_ROLL delete the entry's
        ''' existing details first.
        ''' </summary>
        Public Function SaveDataObj(ByVal objAddress As Objects.Obj_I_Cut_Main, ByVal P_Dgv As Js_DataGridView.Js1_DataGridView, ByVal P_BtnClick As Integer) As Integer

            Dim I_CUT_Main_Table As DataTable = Nothing
            Dim Its_Main_RowDtl As DataRow
            Dim DataSet_Nav As DataAccess = Nothing
            DataSet_Nav = New DataAccess
            Dim P_EntNoa As Integer

            Try
                ' A non-zero entry number means an edit: the existing row is changed in place, so
                ' the adapter later sends an UPDATE. Zero means a new entry built from an empty
                ' schema row.
                If objAddress.T_ENT_NO <> 0 Then
                    I_CUT_Main_Table = DataSet_Nav.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                    If I_CUT_Main_Table Is Nothing OrElse I_CUT_Main_Table.Rows.Count = 0 Then
                        Return -1
                    End If
                    Its_Main_RowDtl = I_CUT_Main_Table.Rows(0)
                Else
                    I_CUT_Main_Table = DataSet_Nav.GetSchema(TABLE_NAME)
                    Its_Main_RowDtl = I_CUT_Main_Table.NewRow
                End If
                Its_Main_RowDtl("CO_PATH") = ccc_co_path
                Its_Main_RowDtl("ENT_NO") = objAddress.T_ENT_NO
                Its_Main_RowDtl("FLT_CODE") = objAddress.T_FLT_CODE
                Its_Main_RowDtl("SRAL_NO") = objAddress.T_SRAL_NO
                Its_Main_RowDtl("ENT_DATE") = objAddress.T_ENT_DATE
                Its_Main_RowDtl("AC_CODE") = objAddress.T_AC_CODE
                Its_Main_RowDtl("LOT_NO") = objAddress.T_LOT_NO
                Its_Main_RowDtl("TO_PCS") = objAddress.T_TO_PCS
                Its_Main_RowDtl("TO_QTY") = objAddress.T_TO_QTY
                Its_Main_RowDtl("GP_CODE") = objAddress.T_GP_CODE
                Its_Main_RowDtl("REMARK_1") = objAddress.T_REMARK_1
                Its_Main_RowDtl("NCBILL_NO") = objAddress.T_NCBILL_NO
                Its_Main_RowDtl("SR_NO") = objAddress.T_SR_NO
                Its_Main_RowDtl("REMARK_2") = objAddress.T_REMARK_2
                Its_Main_RowDtl("CUT_AC_CODE") = objAddress.T_CUT_AC_CODE

                ' The new number is the current maximum plus one, so with a maximum of 57 the row
                ' gets 58. objAddress.T_ENT_NO holds the maximum itself (57), not the stored
                ' value. The row is added to the table only here, which is what makes the adapter
                ' INSERT it.
                If objAddress.T_ENT_NO = 0 Then
                    objAddress.T_ENT_NO = DataSet_Nav.GetMaxID(TABLE_NAME, "ENT_NO")
                    Its_Main_RowDtl("ENT_NO") = objAddress.T_ENT_NO + 1
                    I_CUT_Main_Table.Rows.Add(Its_Main_RowDtl)
                End If

                ' Reading the number back from the row gives the detail rows the final key: 58 in
                ' the example above, or the unchanged number for an edit.
                P_EntNoa = Its_Main_RowDtl("ent_no").ToString
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try




            Dim Its_Detail_RowDtl As Objects.Obj_I_Cut_Detail = New Objects.Obj_I_Cut_Detail
            Dim Detail_Table_sheet As DataTable = Nothing


            Try

                Dim i As Integer = 0
                ' Runs to Count - 2, so the grid's last row is never saved. With one row or none
                ' the loop does not run, Detail_Table_sheet stays Nothing, and SaveFinal_ROLL then
                ' skips the detail insert.
                For i = 0 To P_Dgv.Rows.Count - 2

                    ' The detail schema is fetched once, on the first pass, and every later row is
                    ' added to that same table.
                    If Not i = 0 Then
                    Else
                        Detail_Table_sheet = DataSet_Nav.GetSchema(TABLE_NAME_DTL)
                    End If


                    Dim P_Row_SheetDtl As DataRow = Detail_Table_sheet.NewRow()

                    P_Row_SheetDtl("CO_PATH") = ccc_co_path
                    P_Row_SheetDtl("ENT_NO") = P_EntNoa
                    ' Serial numbers restart at 1 in grid order on each save. This works because
                    ' edits delete the old detail rows before inserting the new ones.
                    P_Row_SheetDtl("SR_NO") = i + 1

                    P_Row_SheetDtl("FLT_CODE") = 0
                    ' Val reads leading numeric text, so "12abc" gives 12 and non-numeric text
                    ' gives 0.
                    P_Row_SheetDtl("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", i).Value)
                    P_Row_SheetDtl("IT_CUT") = Val(P_Dgv.Item("colcut", i).Value)
                    P_Row_SheetDtl("IT_PCS") = Val(P_Dgv.Item("colpcs", i).Value)
                    P_Row_SheetDtl("IT_QTY") = Val(P_Dgv.Item("colqty", i).Value)
                    P_Row_SheetDtl("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", i).Value)
                    P_Row_SheetDtl("COLOUR_CODE") = Val(P_Dgv.Item("col_Colour_cd", i).Value)
                    P_Row_SheetDtl("SIZE_CODE") = Val(P_Dgv.Item("col_Size_cd", i).Value)
                    Detail_Table_sheet.Rows.Add(P_Row_SheetDtl)

                Next


            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try

            ' Passed ByRef and set to True only by SaveFinal_ROLL's failure path.
            Dim P_HasError As Boolean
            P_HasError = False


            SaveFinal_ROLL(I_CUT_Main_Table, Detail_Table_sheet, P_Dgv, P_EntNoa, P_BtnClick, P_HasError)
            If Not P_HasError Then
                Return 1
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Steps run in order on one transaction: update the header, delete the old details when
        ''' P_BtnClick is 2, then insert the new details. Any exception rolls back all of them, sets
        ''' p_HasError and shows the message. The parameters have no declared types, so they are
        ''' late bound.
        ''' </summary>
        Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dgv, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)

            Dim conString As String = All_sSQL_Strg
            Dim sqlConn As SqlConnection = New SqlConnection(conString)
            Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
            Dim sqlCB As SqlCommandBuilder = New SqlCommandBuilder
            Dim sqlTran As SqlTransaction
            Dim sqlCmd As SqlCommand
            sqlCmd = sqlConn.CreateCommand
            sqlConn.Open()
            sqlTran = sqlConn.BeginTransaction

            Try

                sqlCmd.Transaction = sqlTran
                sqlCmd.CommandType = CommandType.Text
                ' The SELECT * command lets SqlCommandBuilder derive the INSERT and UPDATE
                ' commands. Update then applies only the rows the DataTable marks as added or
                ' modified.
                sqlCmd.CommandText = "select * from " & TABLE_NAME & ""
                sqlDA = New SqlDataAdapter(sqlCmd)
                sqlCB = New SqlCommandBuilder(sqlDA)
                sqlDA.Update(P_Dt_Main_Table)

                If P_BtnClick = 2 Then

                    ' Clearing the old details keeps a re-save from duplicating lines. Parameters
                    ' are cleared afterwards because the same command object is reused for the
                    ' detail adapter.
                    sqlCmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                    sqlCmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                    sqlCmd.ExecuteNonQuery()
                    sqlCmd.Parameters.Clear()

                End If

                sqlCmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
                sqlDA = New SqlDataAdapter(sqlCmd)
                sqlCB = New SqlCommandBuilder(sqlDA)
                ' A Nothing table means the grid had no rows to save.
                If P_Dt_Detail_Table IsNot Nothing Then sqlDA.Update(P_Dt_Detail_Table)

                sqlTran.Commit()
            Catch ex As Exception
                sqlTran.Rollback()
                p_HasError = True
                MsgBox(ex.Message)
            Finally
                ' The connection is closed after either a commit or a rollback.
                If (Not sqlConn Is Nothing) Then
                    sqlConn.Close()
                    sqlConn = Nothing
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Detail rows are deleted before the header, and both deletes are in one transaction.
        ''' Returns 1 on commit and 0 on rollback, without showing a message.
        ''' </summary>
        Public Function DataDelete_ROLL(ByVal P_EntNo) As Integer
            Dim conString As String = All_sSQL_Strg
            Dim sqlConn As SqlConnection = New SqlConnection(conString)
            Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
            Dim sqlCB As SqlCommandBuilder = New SqlCommandBuilder
            Dim sqlTran As SqlTransaction
            Dim sqlCmd As SqlCommand
            sqlCmd = sqlConn.CreateCommand
            sqlConn.Open()
            sqlTran = sqlConn.BeginTransaction
            Try
                sqlCmd.Transaction = sqlTran

                sqlCmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ent_no"
                sqlCmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                sqlCmd.ExecuteNonQuery()

                ' The @ent_no parameter added for the first delete is still attached, so this
                ' statement reuses it.
                sqlCmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
                sqlCmd.ExecuteNonQuery()

                sqlTran.Commit()
                Return 1
            Catch ex As Exception
                sqlTran.Rollback()
                Return 0
            Finally
                If (Not sqlConn Is Nothing) Then
                    sqlConn.Close()
                    sqlConn = Nothing
                End If

            End Try
        End Function


    End Class
End Namespace
