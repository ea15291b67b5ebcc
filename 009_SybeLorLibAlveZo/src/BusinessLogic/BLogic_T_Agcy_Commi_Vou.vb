' Loads, saves and deletes agency commission vouchers, each kept as one header row in
' T_AGENCY_COMMI_MN plus detail rows in T_AGENCY_COMMI_RPD, with the detail lines taken from a
' grid. GetDataObj maps the first row of a query onto a business object. SaveData_ROLL builds the
' header row and a detail table in memory, then hands them to SaveFinal_ROLL. SaveFinal_ROLL
' writes both tables and stamps the voucher's NCVOU_NO on each linked T_AGENCY_CASH_MN entry
' inside one SQL transaction. DataDelete_ROLL removes the same rows and clears those stamps in one
' transaction, and every grid loop here stops one row short of Rows.Count.
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.BlackBox
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports EltaNex.EltaNex
Imports Js_DataGridView
Imports System.Windows.Forms



Namespace BusinessLogic

    Public Class BLogic_T_Agcy_Commi_Vou
        ''' <summary>
        ''' Shared data access object used only by GetDataObj; the save path creates its own
        ''' DataAccess instance.
        ''' </summary>
        Dim Obj_DataAccess As New DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "T_AGENCY_COMMI_MN"
        Private Shared ReadOnly TABLE_NAME_DTL As String = "T_AGENCY_COMMI_RPD"
        Private Shared ReadOnly TABLE_SPTYPE As String = "1VOU"
        Private Shared ReadOnly TABLE_TRTYPE As String = "VOU"
        Private Shared ReadOnly TABLE_OSBILL As String = ""
        ''' <summary>
        ''' Holds the ENT_NO of the voucher most recently prepared by SaveData_ROLL.
        ''' </summary>
        Dim T_EntNo As Integer = 0
        ''' <summary>
        ''' These two fields keep copies of the caller's arguments from SaveData_ROLL, which are
        ''' then forwarded to SaveFinal_ROLL.
        ''' </summary>
        Dim T_Cash_Adjust As Integer = 0
        Dim TT_LastYear_Get_AcCode As Integer = 0


        ''' <summary>
        ''' Runs the given query and copies its columns into a new voucher object, returning Nothing
        ''' when the query finds no row.
        ''' </summary>
        Function GetDataObj(ByVal P_Table, ByVal P_Query) As SybeLor.LibAlveZo.Objects.Obj_T_Agency_Commi_Mn

            '----   Fetch Data From Database
            Dim TT_Dt_GetData_Mn As New DataTable
            TT_Dt_GetData_Mn = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            '----   Assign Fecthed data to Business Object properties 
            Dim ObjAddress As New LibAlveZo.Objects.Obj_T_Agency_Commi_Mn

            ' Only the first row is read; any further rows the query returns are ignored.
            If TT_Dt_GetData_Mn.Rows.Count > 0 Then
                ObjAddress.T_CO_PATH = TT_Dt_GetData_Mn.Rows(0)("co_path").ToString
                ' Val turns a blank or non-numeric column value into 0 instead of throwing.
                ObjAddress.T_ENT_NO = Val(TT_Dt_GetData_Mn.Rows(0)("ent_no").ToString)
                ObjAddress.T_VOU_NO = Val(TT_Dt_GetData_Mn.Rows(0)("vou_no").ToString)
                ObjAddress.T_CVOU_NO = (TT_Dt_GetData_Mn.Rows(0)("CVOU_NO").ToString)
                ObjAddress.T_NCVOU_NO = (TT_Dt_GetData_Mn.Rows(0)("NCVOU_NO").ToString)
                ObjAddress.T_REC_PAY = (TT_Dt_GetData_Mn.Rows(0)("rec_pay").ToString)
                ObjAddress.T_TR_CODE = Val(TT_Dt_GetData_Mn.Rows(0)("tr_code").ToString)
                ObjAddress.T_AC_CODE = Val(TT_Dt_GetData_Mn.Rows(0)("ac_code").ToString)
                ObjAddress.T_REC_DATE = (TT_Dt_GetData_Mn.Rows(0)("rec_date").ToString)
                ObjAddress.T_REC_AMT = Val(TT_Dt_GetData_Mn.Rows(0)("rec_amt").ToString)
                ObjAddress.T_ACC_BILL = (TT_Dt_GetData_Mn.Rows(0)("acc_bill").ToString)
                ObjAddress.T_REMARK_1 = (TT_Dt_GetData_Mn.Rows(0)("remark_1").ToString)
                ObjAddress.T_REMARK_2 = (TT_Dt_GetData_Mn.Rows(0)("remark_2").ToString)
                ObjAddress.T_CHQ_NO = (TT_Dt_GetData_Mn.Rows(0)("chq_no").ToString)
                ObjAddress.T_CHQ_DATE = (TT_Dt_GetData_Mn.Rows(0)("chq_date").ToString)
                ObjAddress.T_CHQ_CODE = Val(TT_Dt_GetData_Mn.Rows(0)("chq_code").ToString)
                ObjAddress.T_OPEN_CLOSE = (TT_Dt_GetData_Mn.Rows(0)("open_close").ToString)

                ObjAddress.T_COMMI_AMT = (TT_Dt_GetData_Mn.Rows(0)("commi_amt").ToString)
                ObjAddress.T_TDS_AMT = (TT_Dt_GetData_Mn.Rows(0)("tds_amt").ToString)
                ObjAddress.T_ADLS_AMT = (TT_Dt_GetData_Mn.Rows(0)("ADLS_AMT").ToString)

                ' BOOK, AC_NAME and PBANK are not columns that SaveData_ROLL writes, so the
                ' caller's query must supply them, or the column lookup throws.
                ObjAddress.T_BOOK_NAME = (TT_Dt_GetData_Mn.Rows(0)("book").ToString)
                ObjAddress.T_AC_NAME = (TT_Dt_GetData_Mn.Rows(0)("ac_name").ToString)
                ObjAddress.T_PARTY_BANK = (TT_Dt_GetData_Mn.Rows(0)("pbank").ToString)

            Else
                ' Callers must test for Nothing, since an empty result yields no object at all.
                ObjAddress = Nothing
            End If
            Return ObjAddress
        End Function

        ''' <summary>
        ''' Returns 1 when header, details and cash links are all committed, 0 when any step fails,
        ''' and -1 when an existing ENT_NO is no longer in the header table.
        ''' </summary>
        Function SaveData_ROLL(ByVal objAddress As SybeLor.LibAlveZo.Objects.Obj_T_Agency_Commi_Mn, ByVal P_Dgv As Js1_DataGridView, ByVal P_Tmp_Data_Table As System.Data.DataTable, ByVal P_BtnClick As Int32, ByVal P_Receipt_Payment As String, ByVal p_old_acc_bill As String, ByVal P_Cash_Adjust As Int32, ByVal P_LastYear_Get_AcCode As Int32) As Integer
            T_Cash_Adjust = P_Cash_Adjust
            TT_LastYear_Get_AcCode = P_LastYear_Get_AcCode

            '---   Save Main Table
            '
            Dim M_EntNo As Integer
            Dim M_NcVou_NO As Integer

            Dim T_Dt_Mn_Table As System.Data.DataTable = Nothing
            Dim T_dr_mn_trn As System.Data.DataRow

            Dim objOBL As DataAccess = Nothing
            objOBL = New DataAccess


            '--   Save Main Table Here

            Try
                ' A nonzero ENT_NO means an edit, so the stored row is loaded and changed in
                ' place; zero means a new row built from the table schema.
                If objAddress.T_ENT_NO <> 0 Then
                    T_Dt_Mn_Table = objOBL.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                    If T_Dt_Mn_Table Is Nothing OrElse T_Dt_Mn_Table.Rows.Count = 0 Then
                        ' The voucher was removed since it was loaded, so nothing is saved.
                        Return -1
                    End If
                    T_dr_mn_trn = T_Dt_Mn_Table.Rows(0)
                Else
                    T_Dt_Mn_Table = objOBL.GetSchema(TABLE_NAME)
                    T_dr_mn_trn = T_Dt_Mn_Table.NewRow
                End If

                '-   set the values in row
                T_dr_mn_trn("CO_PATH") = ccc_co_path
                ' For a new voucher this writes 0, which the block below replaces with the next
                ' free number.
                T_dr_mn_trn("ENT_NO") = objAddress.T_ENT_NO
                T_dr_mn_trn("VOU_NO") = objAddress.T_VOU_NO
                T_dr_mn_trn("CVOU_NO") = objAddress.T_CVOU_NO
                T_dr_mn_trn("NCVOU_NO") = objAddress.T_NCVOU_NO
                T_dr_mn_trn("REC_PAY") = objAddress.T_REC_PAY
                T_dr_mn_trn("TR_CODE") = objAddress.T_TR_CODE
                T_dr_mn_trn("AC_CODE") = objAddress.T_AC_CODE
                T_dr_mn_trn("REC_DATE") = objAddress.T_REC_DATE
                T_dr_mn_trn("REC_AMT") = objAddress.T_REC_AMT
                T_dr_mn_trn("ACC_BILL") = objAddress.T_ACC_BILL
                T_dr_mn_trn("REMARK_1") = objAddress.T_REMARK_1
                T_dr_mn_trn("REMARK_2") = objAddress.T_REMARK_2
                T_dr_mn_trn("CHQ_NO") = objAddress.T_CHQ_NO
                T_dr_mn_trn("CHQ_DATE") = objAddress.T_CHQ_DATE
                T_dr_mn_trn("CHQ_CODE") = objAddress.T_CHQ_CODE
                T_dr_mn_trn("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
                T_dr_mn_trn("COMMI_AMT") = objAddress.T_COMMI_AMT
                T_dr_mn_trn("ADLS_AMT") = objAddress.T_ADLS_AMT
                T_dr_mn_trn("TDS_AMT") = objAddress.T_TDS_AMT

                If objAddress.T_ENT_NO = 0 Then
                    ' A new voucher takes the current highest ENT_NO plus one. objAddress.T_ENT_NO
                    ' takes the new number only once the save succeeds.
                    T_dr_mn_trn("ENT_NO") = objOBL.GetMaxID(TABLE_NAME, "ENT_NO") + 1
                    T_Dt_Mn_Table.Rows.Add(T_dr_mn_trn)
                End If

                ' The row's ENT_NO, now final, is converted to Integer for the detail rows and for
                ' the cleanup delete in SaveFinal_ROLL.
                M_EntNo = T_dr_mn_trn("ent_no").ToString
                T_EntNo = T_dr_mn_trn("ent_no").ToString
                M_NcVou_NO = T_dr_mn_trn("NCVOU_NO").ToString
                '
            Catch ex As Exception
                MsgBox(ex.Message)
                ' Nothing has reached the database yet, so returning here leaves every table
                ' unchanged.
                Return 0
            End Try

            '---   Save Detail Table

            Dim obj_Dtl_Rpd As New SybeLor.LibAlveZo.Objects.Obj_T_Agency_Commi_Rpd
            Dim T_Dt_Dtl_Table As System.Data.DataTable = Nothing

            Dim T_dr_dtl_trn As System.Data.DataRow
            Try
                Dim i As Int32

                ' The last grid row is skipped: with 4 grid rows, i runs 0 to 2 and three detail
                ' rows are built. With one row or none, the loop does not run.
                For i = 0 To P_Dgv.Rows.Count - 2
                    ' The detail schema is fetched once, on the first pass; if the loop never runs
                    ' the table stays Nothing and SaveFinal_ROLL skips the detail write.
                    If i = 0 Then
                        T_Dt_Dtl_Table = objOBL.GetSchema(TABLE_NAME_DTL)
                    End If
                    T_dr_dtl_trn = T_Dt_Dtl_Table.NewRow

                    '-   set the values in row
                    T_dr_dtl_trn("CO_PATH") = ccc_co_path
                    T_dr_dtl_trn("ENT_NO") = M_EntNo
                    ' NO_SR is the zero-based grid position, so the first detail line is 0.
                    T_dr_dtl_trn("NO_SR") = i
                    T_dr_dtl_trn("STATUS") = P_Dgv.Item("col_cp", i).Value.ToString
                    T_dr_dtl_trn("NEW") = P_Dgv.Item("col_nw_old", i).Value
                    T_dr_dtl_trn("NCVOU_NO") = P_Dgv.Item("col_NcVou_no", i).Value
                    T_dr_dtl_trn("COMMI_DATE") = P_Dgv.Item("col_Commidate", i).Value
                    T_dr_dtl_trn("COMMI_AMT") = Val(P_Dgv.Item("col_CommiAmt", i).Value)
                    T_dr_dtl_trn("ADJUST") = Val(P_Dgv.Item("Col_AdjustAmt", i).Value)
                    T_dr_dtl_trn("SP_TYPE") = P_Dgv.Item("col_sp_type", i).Value
                    ' XX_ENT is the cash entry's ENT_NO that SaveFinal_ROLL later stamps with this
                    ' voucher's NCVOU_NO.
                    T_dr_dtl_trn("XX_ENT") = Val(P_Dgv.Item("col_xx_ent", i).Value)

                    T_Dt_Dtl_Table.Rows.Add(T_dr_dtl_trn)
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try

            Dim T_HasError As Boolean = False

            ' T_HasError is passed ByRef and is set to True only when the transaction rolls back.
            SaveFinal_ROLL(T_Dt_Mn_Table, T_Dt_Dtl_Table, P_Dgv, M_EntNo, P_BtnClick, T_HasError, P_Receipt_Payment, objAddress.T_AC_CODE, T_Cash_Adjust, TT_LastYear_Get_AcCode, M_NcVou_NO)
            ' The caller's object gets the new ENT_NO only after a successful commit, so a failed
            ' new save leaves it at 0.
            If T_HasError = False Then : objAddress.T_ENT_NO = M_EntNo : Return 1
            Else : Return 0
            End If

        End Function

        ''' <summary>
        ''' Writes the prepared header and detail tables and updates the linked cash entries, all on
        ''' one connection inside one transaction, and reports failure through p_HasError.
        ''' </summary>
        Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dgv, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError, ByVal P_Receipt_Payment, ByVal P_Ac_Code, ByVal P_Cash_Adjust, ByVal P_LastYear_Get_AcCode, ByVal P_NcVou_No)
            Dim CONN_STR As String = All_sSQL_Strg
            Dim myConnection As SqlConnection
            Dim myDataAdapter As New SqlDataAdapter
            Dim cb As New SqlCommandBuilder

            Dim myTrans As SqlTransaction
            Dim tmpCmd As SqlCommand

            myConnection = New SqlConnection(CONN_STR)
            tmpCmd = myConnection.CreateCommand

            myConnection.Open()
            ' Header, detail deletion, detail insertion and cash updates all share this
            ' transaction, so either all are committed or none are.
            myTrans = myConnection.BeginTransaction()
            Try
                tmpCmd.Transaction = myTrans
                tmpCmd.CommandType = CommandType.Text

                '---   Save Main Table

                tmpCmd.CommandText = "select * from " & TABLE_NAME & ""
                myDataAdapter = New SqlDataAdapter(tmpCmd)
                ' The command builder derives INSERT and UPDATE statements from the SELECT, so
                ' Update writes the added or changed header row.
                cb = New SqlCommandBuilder(myDataAdapter)

                myDataAdapter.Update(P_Dt_Main_Table)

                ' When P_BtnClick is 2, the voucher's stored detail rows are deleted before the
                ' grid's rows are inserted. Without this step, an edit would add the new lines
                ' beside the old ones.
                If P_BtnClick = 2 Then
                    tmpCmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                    tmpCmd.ExecuteNonQuery()
                End If

                '---   Save Detail Table


                If P_Dt_Detail_Table IsNot Nothing Then
                    tmpCmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
                    myDataAdapter = New SqlDataAdapter(tmpCmd)
                    cb = New SqlCommandBuilder(myDataAdapter)

                    myDataAdapter.Update(P_Dt_Detail_Table)
                End If

                For K As Integer = 0 To P_Dgv.Rows.Count - 2
                    ' Each grid row's Col_xx_Ent cash entry is marked with this voucher's
                    ' NCVOU_NO; the grid's last row is skipped here too.
                    tmpCmd.CommandText = "update T_AGENCY_CASH_MN set CPAID_NCVOU_NO='" & P_NcVou_No & "' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("Col_xx_Ent", K).Value) & ""
                    tmpCmd.ExecuteNonQuery()
                Next

                myTrans.Commit()
            Catch ex As Exception
                ' On any error every write is undone and the message is shown; SaveData_ROLL then
                ' returns 0.
                myTrans.Rollback()
                p_HasError = True
                MsgBox(ex.Message)
            Finally
                ' The connection is closed whether the transaction committed or rolled back.
                If Not myConnection Is Nothing Then
                    myConnection.Close()
                    myConnection = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Deletes a voucher's detail and header rows and clears the NCVOU_NO stamp from its linked
        ''' cash entries, returning 1 on commit and 0 on rollback.
        ''' </summary>
        Function DataDelete_ROLL(ByVal P_EntNo As Int32, ByVal P_Dgv As Js1_DataGridView, ByVal P_Receipt_Payment As String) As Integer

            Dim CONN_STR As String = All_sSQL_Strg
            Dim myConnection As SqlConnection
            Dim myDataAdapter As New SqlDataAdapter
            Dim cb As New SqlCommandBuilder

            Dim myTrans As SqlTransaction
            Dim tmpCmd As SqlCommand

            myConnection = New SqlConnection(CONN_STR)
            tmpCmd = myConnection.CreateCommand

            myConnection.Open()
            myTrans = myConnection.BeginTransaction()
            Try
                tmpCmd.Transaction = myTrans

                '---   Delete Detail Table
                tmpCmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                ' Detail rows go first, so no detail rows stay behind for a header that no longer
                ' exists.
                tmpCmd.ExecuteNonQuery()

                '---   Delete Main Table
                tmpCmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=" & P_EntNo & ""
                tmpCmd.ExecuteNonQuery()

                For K = 0 To P_Dgv.Rows.Count - 2
                    ' Grid rows with no linked cash entry, where Val gives 0, issue no update.
                    If Val(P_Dgv.Item("col_xx_ent", K).Value) <> 0 Then
                        tmpCmd.CommandText = "update T_AGENCY_CASH_MN  set CPAID_NCVOU_NO='' where " & ccc_co_query & " and ent_no=" & Val(P_Dgv.Item("col_xx_ent", K).Value) & ""
                        tmpCmd.ExecuteNonQuery()
                    End If
                Next

                myTrans.Commit()
                DataDelete_ROLL = 1
            Catch ex As Exception
                myTrans.Rollback()
                ' Unlike the save path, no message is shown here; the caller learns of failure
                ' only from the 0 result.
                DataDelete_ROLL = 0
            Finally
                If Not myConnection Is Nothing Then
                    myConnection.Close()
                    myConnection = Nothing
                End If
            End Try
        End Function

    End Class
End Namespace
