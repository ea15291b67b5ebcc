' Loads, saves and deletes rows of the I_EMB_INWARD table, where one entry number groups several
' item rows that share the same header values. GetDataObj copies only the first row of a query
' into an Obj_I_Emb_Inward. SaveDataObj settles the entry number and builds one new row for each
' grid line from the header object and the grid. It then passes the tables to SaveFinal_ROLL,
' which deletes an edited entry's old rows and inserts the new ones inside one SQL transaction.
' DataDelete_ROLL removes an entry's rows under the same ccc_co_query condition, and every method
' reports its result as an integer code or a flag rather than by throwing.
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Reports
Imports EltaNex.EltaNex
Imports System.Data.SqlClient

Namespace BusinessLogic

    Public Class BLogic_I_Emb_Inward

#Region "Class Level Variable Declaration & Property"

        ''' <summary>
        ''' Used only by GetDataObj; SaveDataObj creates its own DataAccess for each call.
        ''' </summary>
        Private Obj_DataAccess As DataAccess

#End Region

#Region " Constant Declaration "

        Private Shared ReadOnly TABLE_NAME As String = "I_EMB_INWARD"

#End Region

#Region " Function used to retrieve data into table's corresponding Entity "

        ''' <summary> 
        ''' Create Class Instance of DataAccess for initializing 
        ''' DataAccess Object 
        ''' </summary> 
        Public Sub New()
            Me.Obj_DataAccess = New DataAccess()
        End Sub

        ''' <summary> 
        ''' Function used to retrieve data into table's corresponding Entity 
        ''' </summary> 
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_I_Emb_Inward
            Dim dtMain As DataTable = New DataTable
            ' Only row 0 of the result is read and any further rows are ignored. An empty result
            ' gives Nothing rather than an empty object, so callers must test for Nothing.
            dtMain = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim objAddress As New Obj_I_Emb_Inward()
            If dtMain.Rows.Count > 0 Then
                objAddress.T_Co_Path = dtMain.Rows(0)("Co_Path").ToString()
                objAddress.T_Ent_No = dtMain.Rows(0)("Ent_No").ToString()
                objAddress.T_Tr_Code = dtMain.Rows(0)("Tr_Code").ToString()
                objAddress.T_VouNo = dtMain.Rows(0)("VouNo").ToString()
                objAddress.T_CVouNo = dtMain.Rows(0)("CVouNo").ToString()
                objAddress.T_ChlnNo = dtMain.Rows(0)("ChlnNo").ToString()
                objAddress.T_InwardDate = dtMain.Rows(0)("InwardDate").ToString()
                ' Val reads leading digits and stops at the first character it cannot parse, so ""
                ' gives 0 and "12A" gives 12.
                objAddress.T_Ac_Code = Val(dtMain.Rows(0)("Ac_Code").ToString())
                objAddress.T_Br_Code = Val(dtMain.Rows(0)("Br_Code").ToString())
                objAddress.T_Remark1 = dtMain.Rows(0)("Remark1").ToString()
                objAddress.T_Remark2 = dtMain.Rows(0)("Remark2").ToString()
                objAddress.T_LastYear = dtMain.Rows(0)("LastYear").ToString()
                objAddress.T_XX_EntNo = dtMain.Rows(0)("xx_entno").ToString()
                objAddress.T_XX_SrNo = dtMain.Rows(0)("xx_SrNo").ToString()
                objAddress.T_BookName = dtMain.Rows(0)("BookName").ToString()
                objAddress.T_PartyName = dtMain.Rows(0)("PartyName").ToString()
                objAddress.T_BrokerName = dtMain.Rows(0)("BrokerName").ToString()
            Else
                objAddress = Nothing
            End If
            Return objAddress
        End Function
#End Region

#Region " Function used to save entity data into table "

        ''' <summary> 
        ''' Function used to save entity data into table. 
        ''' </summary> 
        ''' <param name="P_Dgv1"></param> 
        Public Function SaveDataObj(ByVal objAddress As Obj_I_Emb_Inward, ByVal P_Dgv1 As Js_DataGridView.Js1_DataGridView, ByVal P_BtnClick As Integer, ByVal P_T_Last_New As Integer, Optional ByVal P_Multi_Entry As String = "NULL") As Integer
            ' Returns -1 when a non-zero entry number has no stored rows, 0 when a step fails
            ' after showing a message box, and 1 when the save commits. P_BtnClick = 2 marks an
            ' edit, and any other value is treated as a new entry.
            Dim dtMain As DataTable = Nothing
            Dim drMain As DataRow
            Dim objDataAccess As DataAccess = Nothing
            objDataAccess = New DataAccess()
            Dim Ent_No As Integer
            Try
                ' A non-zero T_Ent_No means an existing entry, and its first stored row is loaded
                ' so its CREATED fields can be carried into the rewritten rows.
                If objAddress.T_Ent_No <> 0 Then
                    dtMain = objDataAccess.GetRecordsByKeyValue(TABLE_NAME, "Ent_No", objAddress.T_Ent_No.ToString())
                    If (dtMain Is Nothing OrElse dtMain.Rows.Count = 0) Then
                        Return -1
                    End If
                    drMain = dtMain.Rows(0)
                Else
                    dtMain = objDataAccess.GetSchema(TABLE_NAME)
                    drMain = dtMain.NewRow()
                End If

                If objAddress.T_Ent_No = 0 Then
                    ' Example: if GetMaxID returns 41, the row gets 42, while objAddress.T_Ent_No
                    ' is left at 41.
                    objAddress.T_Ent_No = objDataAccess.GetMaxID(TABLE_NAME, "Ent_No")
                    drMain("Ent_No") = objAddress.T_Ent_No + 1
                End If

                ' Ent_No is read back from the row so both paths share one value, and it keys
                ' every detail row and the delete in SaveFinal_ROLL.
                Ent_No = drMain("Ent_No").ToString
            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try


            Dim WS_Multi_Entry As String = "P"
            Dim objAddress1 As Obj_I_Emb_Inward = New Obj_I_Emb_Inward()
            Dim dtdetail As DataTable = Nothing
            Dim drDetail As DataRow
            ' Detail rows are built only in "MULTI" mode. Otherwise dtdetail stays Nothing and
            ' SaveFinal_ROLL writes dtMain instead.
            If P_Multi_Entry = "MULTI" Then

                Dim WRow As Integer
                Try
                    ' The loop stops one short of the grid's row count, so the final grid row is
                    ' not saved. For example, 4 grid rows give detail rows for indexes 0 to 2.
                    For WRow = 0 To P_Dgv1.Rows.Count - 2
                        If WRow = 0 Then
                            ' The schema table is made on the first pass only, and every detail
                            ' row is a new, Added row, so the adapter later inserts all of them.
                            dtdetail = objDataAccess.GetSchema(TABLE_NAME)
                        End If
                        drDetail = dtdetail.NewRow()
                        drDetail("Co_Path") = ccc_co_path
                        drDetail("Ent_No") = Ent_No
                        drDetail("Tr_Code") = objAddress.T_Tr_Code
                        drDetail("VouNo") = objAddress.T_VouNo
                        drDetail("CVouNo") = objAddress.T_CVouNo
                        drDetail("ChlnNo") = objAddress.T_ChlnNo
                        drDetail("InwardDate") = objAddress.T_InwardDate
                        drDetail("Remark1") = objAddress.T_Remark1
                        drDetail("Remark2") = objAddress.T_Remark2
                        drDetail("XX_EntNo") = objAddress.T_XX_EntNo
                        drDetail("XX_SrNo") = objAddress.T_XX_SrNo
                        drDetail("Ac_Code") = objAddress.T_Ac_Code
                        drDetail("Br_Code") = objAddress.T_Br_Code
                        ' Modify stamps the MODIFY fields and keeps the stored CREATED fields.
                        ' Create stamps only the CREATED fields.
                        If P_BtnClick = 2 Then
                            drDetail("MODIFY_BY") = objAddress.T_MODIFY_BY
                            drDetail("MODIFY_TIME") = objAddress.T_MODIFY_TIME
                            drDetail("CREATED_BY") = drMain("CREATED_BY")
                            drDetail("CREATED_TIME") = drMain("CREATED_TIME")
                        Else
                            drDetail("CREATED_BY") = objAddress.T_CREATED_BY
                            drDetail("CREATED_TIME") = objAddress.T_CREATED_TIME
                        End If

                        drDetail("SrNo") = Val(P_Dgv1("ColSrNo", WRow).Value)
                        ' Example: VouNo " 12 ", serial 3 and CVouNo "A" give "12_3A". The serial
                        ' follows the underscore, and CVouNo is appended with no separator.
                        drDetail("NcVouNo") = objAddress.T_VouNo.ToString.Trim & "_" & P_Dgv1("ColSrNo", WRow).Value.ToString.Trim & objAddress.T_CVouNo.ToString.Trim

                        drDetail("Item_Code") = Val(P_Dgv1("ColItemCode", WRow).Value)
                        drDetail("DesignNo") = P_Dgv1("ColDesignNo", WRow).Value
                        drDetail("ColourName") = P_Dgv1("ColColourName", WRow).Value
                        drDetail("ItPcs") = Val(P_Dgv1("ColPcs", WRow).Value)
                        drDetail("ItCut") = Val(P_Dgv1("ColCut", WRow).Value)
                        drDetail("ItQty") = Val(P_Dgv1("ColQty", WRow).Value)
                        drDetail("JobRate") = Val(P_Dgv1("ColJobRate", WRow).Value)

                        ' Unit code and job amount are stored as 0 here, whatever the grid holds.
                        drDetail("Unit_Code") = 0
                        drDetail("JobAmount") = 0
                        drDetail("Dgv_Remark_4") = Convert.ToString(P_Dgv1("Col_dgv_rem4", WRow).Value)
                        drDetail("Status") = P_Dgv1("ColStatus", WRow).Value
                        ' P_T_Last_New = 1 flags each row with "LAST", and any other value leaves
                        ' LastYear empty.
                        If P_T_Last_New = 1 Then
                            drDetail("LastYear") = "LAST"
                        Else
                            drDetail("LastYear") = ""
                        End If
                        dtdetail.Rows.Add(drDetail)

                    Next
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Return 0
                End Try

            End If


            Dim HasError As Boolean = False
            ' SaveFinal_ROLL reports failure through the ByRef HasError flag, which this method
            ' turns into a return of 0.
            SaveFinal_ROLL(dtMain, dtdetail, Ent_No, P_BtnClick, HasError)
            If HasError = False Then
                Return 1
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Runs the write on a fresh connection inside one transaction. On an edit with detail
        ''' rows, the entry's old rows are deleted before the new ones are inserted. A failed insert
        ''' therefore also rolls back the delete, and the stored entry stays as it was.
        ''' </summary>
        Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)
            Dim sSQL_Strg As String = All_sSQL_Strg
            Dim SqlConn As New System.Data.SqlClient.SqlConnection(sSQL_Strg)
            Dim sdadept As New SqlDataAdapter
            Dim cbbdept As New SqlCommandBuilder

            Dim SqlCmd As SqlCommand = SqlConn.CreateCommand
            Dim SqlTran As SqlTransaction

            SqlConn.Open()
            SqlTran = SqlConn.BeginTransaction
            Try
                SqlCmd.Transaction = SqlTran

                If P_BtnClick = 2 Then
                    If P_Dt_Detail_Table IsNot Nothing Then
                        ' ccc_co_query is joined into the WHERE text as written, while the entry
                        ' number is passed as a parameter.
                        SqlCmd.CommandText = "delete from " & TABLE_NAME & "    where " & ccc_co_query & " and ent_no=@ent_no"
                        SqlCmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                        SqlCmd.ExecuteNonQuery()
                        ' Parameters are cleared so that the same command, reused as the adapter's
                        ' select, carries no leftover @ent_no.
                        SqlCmd.Parameters.Clear()
                    End If
                End If

                If P_Dt_Detail_Table IsNot Nothing Then
                    SqlCmd.CommandText = "select * from " & TABLE_NAME & ""
                    sdadept = New SqlDataAdapter(SqlCmd)
                    ' SqlCommandBuilder derives the insert, update and delete commands from this
                    ' select, so Update can write the table's Added rows as inserts.
                    cbbdept = New SqlCommandBuilder(sdadept)

                    sdadept.Update(P_Dt_Detail_Table)
                Else
                    SqlCmd.CommandType = CommandType.Text
                    SqlCmd.CommandText = "select * from " & TABLE_NAME & ""
                    sdadept = New SqlDataAdapter(SqlCmd)
                    cbbdept = New SqlCommandBuilder(sdadept)

                    ' Without detail rows, each row state in the main table decides what Update
                    ' sends; for example, a modified loaded row becomes an update.
                    sdadept.Update(P_Dt_Main_Table)
                End If
                SqlTran.Commit()
            Catch ex As Exception
                ' On any failure the transaction is rolled back, the flag is raised and the
                ' message is shown, so no exception leaves this method.
                SqlTran.Rollback()
                p_HasError = True
                MsgBox(ex.Message)
            Finally
                ' Closing the connection in Finally releases it whether the commit or the rollback
                ' ran.
                If SqlConn IsNot Nothing Then
                    SqlConn.Close()
                    SqlConn = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Deletes an entry's rows in a transaction and returns 1 on commit or 0 on failure, with
        ''' no message. An entry number that matches no rows still returns 1.
        ''' </summary>
        Public Function DataDelete_ROLL(ByVal P_EntNo) As Integer

            Dim sSQL_Strg As String = All_sSQL_Strg
            Dim SqlConn As New System.Data.SqlClient.SqlConnection(sSQL_Strg)
            Dim sdadept As New SqlDataAdapter
            Dim cbbdept As New SqlCommandBuilder

            Dim SqlCmd As SqlCommand = SqlConn.CreateCommand
            Dim SqlTran As SqlTransaction

            SqlConn.Open()
            SqlTran = SqlConn.BeginTransaction
            Try
                SqlCmd.Transaction = SqlTran
                SqlCmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
                SqlCmd.Parameters.AddWithValue("@ent_no", P_EntNo)
                SqlCmd.ExecuteNonQuery()
                SqlTran.Commit()
                Return 1
            Catch ex As Exception
                SqlTran.Rollback()
                Return 0
            Finally
                If SqlConn IsNot Nothing Then
                    SqlConn.Close()
                    SqlConn = Nothing
                End If
            End Try
        End Function

#End Region

    End Class

End Namespace
