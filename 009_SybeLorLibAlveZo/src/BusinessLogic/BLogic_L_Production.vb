' Stores a production entry as one L_PRODUCTION header row plus numbered L_PRODUCTION_DETAIL rows
' taken from a grid of worker lines. GetDataObj maps the first header row of a query into an
' Obj_L_Production. SaveDataObj builds the header row, choosing edit or insert by ENT_NO, then
' builds a fresh set of detail rows keyed by the same ENT_NO. SaveFinal_ROLL writes the header,
' removes the old details and inserts the new ones in one transaction. DataDelete_ROLL removes the
' details and then the header for an ENT_NO, also in one transaction.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Js_DataGridView
Imports EltaNex
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
Public Class BLogic_L_Production

#Region "Class Level Variable Declaration"
    Dim Obj_DataAccess As DataAccess = New DataAccess()
    'This value should be changed as per requirement
    Private Shared ReadOnly TABLE_NAME As String = "L_PRODUCTION"
    ''' <summary>
    ''' Detail rows share the header's ENT_NO and are numbered by SR_NO.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME_DTL As String = "L_PRODUCTION_DETAIL"
#End Region

#Region "Get Production record from L_PRODUCTION table based on ENT_NO"
    'This function is used to retrieve a record from L_PRODUCTION table
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_L_Production

        Dim dtBEAM As New DataTable()
        dtBEAM = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim objBEAM As Obj_L_Production = New Obj_L_Production()
        If dtBEAM.Rows.Count > 0 Then

            objBEAM.T_CO_PATH = dtBEAM.Rows(0)("CO_PATH").ToString
            objBEAM.T_Ent_No = CInt(dtBEAM.Rows(0)("ENT_NO").ToString)
            objBEAM.T_Tr_Code = CInt(dtBEAM.Rows(0)("TR_CODE").ToString)

            objBEAM.T_MACHINE_NO = dtBEAM.Rows(0)("MACHINE_NO").ToString
            ' Val turns empty or non-numeric text into 0 before CInt, so a NULL SERIAL_NO, whose
            ' ToString is empty, reads as 0; the same holds for the other Val-wrapped fields.
            objBEAM.T_SERIAL_NO = CInt(Val(dtBEAM.Rows(0)("SERIAL_NO").ToString))
            objBEAM.T_BEAM_NO = CInt(Val(dtBEAM.Rows(0)("BEAM_NO").ToString))
            objBEAM.T_TAKA_NO = CInt(Val(dtBEAM.Rows(0)("TAKA_NO").ToString))

            objBEAM.T_FOLD_DATE = dtBEAM.Rows(0)("FOLD_DATE").ToString
            objBEAM.T_FOLD_MTR = CDec(Val(dtBEAM.Rows(0)("FOLD_MTR").ToString))
            objBEAM.T_WEIGHT = CDec(Val(dtBEAM.Rows(0)("WEIGHT").ToString))
            objBEAM.T_DESIGN = dtBEAM.Rows(0)("DESIGN").ToString()
            objBEAM.T_REMARK_1 = dtBEAM.Rows(0)("REMARK_1").ToString()

        Else
            objBEAM = Nothing
        End If
        Return objBEAM

    End Function
#End Region
    ''' <summary>
    ''' Returns -1 if the ENT_NO being edited is missing, 0 if building either table throws or the
    ''' transactional save fails, and 1 on success.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As Obj_L_Production, ByVal P_Dgv As Js1_DataGridView, ByVal P_BtnClick As Integer) As Integer



        Dim New_EntNo As Integer
        Dim dtSalesOrderDetail As DataTable = Nothing
        Dim drSalesOrderDetail As DataRow

        Dim Obj_DataA As DataAccess = Nothing
        Obj_DataA = New DataAccess()

        Try
            'This is the edit case, So get the record of L_PRODUCTION table against passed EntNo "which is to be updated".


            'If EntNo=0, then load the Table schema in dataTable for New Record.
            If objAddress.T_Ent_No <> 0 Then

                dtSalesOrderDetail = Obj_DataA.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_Ent_No.ToString)
                If dtSalesOrderDetail Is Nothing OrElse dtSalesOrderDetail.Rows.Count = 0 Then
                    Return (-1)
                End If
                drSalesOrderDetail = dtSalesOrderDetail.Rows(0)
            Else
                dtSalesOrderDetail = Obj_DataA.GetSchema(TABLE_NAME)
                drSalesOrderDetail = dtSalesOrderDetail.NewRow()
            End If

            'Add/Fetch values to be inserted/edit from UI.

            drSalesOrderDetail("CO_PATH") = ccc_co_path
            drSalesOrderDetail("ENT_NO") = objAddress.T_Ent_No     'If EntNo > 0 Means Edit 

            drSalesOrderDetail("TR_CODE") = objAddress.T_Tr_Code


            drSalesOrderDetail("MACHINE_NO") = objAddress.T_MACHINE_NO

            drSalesOrderDetail("SERIAL_NO") = objAddress.T_SERIAL_NO
            drSalesOrderDetail("BEAM_NO") = objAddress.T_BEAM_NO
            drSalesOrderDetail("TAKA_NO") = objAddress.T_TAKA_NO


            drSalesOrderDetail("FOLD_DATE") = objAddress.T_FOLD_DATE
            drSalesOrderDetail("FOLD_MTR") = objAddress.T_FOLD_MTR
            drSalesOrderDetail("WEIGHT") = objAddress.T_WEIGHT
            drSalesOrderDetail("DESIGN") = objAddress.T_DESIGN
            drSalesOrderDetail("REMARK_1") = objAddress.T_REMARK_1


            If objAddress.T_Ent_No = 0 Then                         'If EntNo=0 means insert new record
                objAddress.T_Ent_No = Obj_DataA.GetMaxID(TABLE_NAME, "ENT_NO")        'Get Latest max entity
                ' The new key is GetMaxID's result plus one, e.g. 17 gives 18, and only a new
                ' header row is added here.
                drSalesOrderDetail("ENT_NO") = objAddress.T_Ent_No + 1
                dtSalesOrderDetail.Rows.Add(drSalesOrderDetail)
            End If

            ' Every detail row below copies this final key into its ENT_NO.
            New_EntNo = drSalesOrderDetail("ent_no").ToString

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return 0
        Finally


        End Try
        Dim objS_O_Detail As New Obj_L_Production_Detail()
        Dim dtSalesOrderSdryDetail As DataTable = Nothing
        Dim drSalesOrderSdryDetail As DataRow


        Try

            ' The loop stops at Rows.Count - 2, so the grid's last row is never saved; with 4
            ' rows, indices 0 to 2 become SR_NO 1 to 3. With one row or none, the detail table
            ' stays Nothing.
            For intI As Integer = 0 To P_Dgv.Rows.Count - 2

                'Load the detail Table schema in dataTable for the first row.
                If intI = 0 Then
                    ' The schema is loaded once, on the first pass, and all detail rows go into
                    ' that one table.
                    dtSalesOrderSdryDetail = Obj_DataA.GetSchema(TABLE_NAME_DTL)
                End If

                drSalesOrderSdryDetail = dtSalesOrderSdryDetail.NewRow()
                'Add/Fetch values to be inserted/edit from UI.

                drSalesOrderSdryDetail("CO_PATH") = ccc_co_path
                drSalesOrderSdryDetail("ENT_NO") = New_EntNo
                drSalesOrderSdryDetail("SR_NO") = intI + 1
                ' A blank or non-numeric cell becomes 0, and IT_AMT is taken from the grid as
                ' shown rather than recomputed from quantity and rate.
                drSalesOrderSdryDetail("WORKER_CODE") = Val(P_Dgv("col_WORKER_CODE", intI).Value)
                drSalesOrderSdryDetail("IT_QTY") = Val(P_Dgv("COL_IT_QTY", intI).Value)
                drSalesOrderSdryDetail("IT_RATE") = Val(P_Dgv("COL_IT_RATE", intI).Value)
                drSalesOrderSdryDetail("IT_AMT") = Val(P_Dgv("COL_IT_AMT", intI).Value)

                dtSalesOrderSdryDetail.Rows.Add(drSalesOrderSdryDetail)

            Next

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return 0
        Finally


        End Try

        Dim hasError As Boolean = False
        SaveFinal_ROLL(dtSalesOrderDetail, dtSalesOrderSdryDetail, New_EntNo, P_BtnClick, hasError)

        If hasError = False Then
            Return (1)
        Else

            Return (0)
        End If


    End Function

    ''' <summary>
    ''' Runs on one connection and transaction: it updates the header, deletes the existing details
    ''' for P_EntNo when P_BtnClick is 2, and then inserts the new detail rows. Any exception rolls
    ''' all of this back, sets p_HasError and shows the message.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, ByVal P_Dt_Detail_Table As Object, ByVal P_EntNo As Object, ByVal P_BtnClick As Object, ByRef p_HasError As Object)

        Dim sSQL As String = All_sSQL_Strg
        Dim sqlConnection1 As New SqlConnection(sSQL)
        Dim dsTable As New SqlDataAdapter()
        Dim builder As SqlCommandBuilder = New SqlCommandBuilder()
        Dim trans As SqlTransaction


        Dim cmd As SqlCommand = sqlConnection1.CreateCommand

        sqlConnection1.Open()

        trans = sqlConnection1.BeginTransaction
        Try
            cmd.Transaction = trans

            cmd.CommandType = CommandType.Text
            cmd.CommandText = "Select * from " & TABLE_NAME & ""
            dsTable = New SqlDataAdapter(cmd)
            builder = New SqlCommandBuilder(dsTable)
            dsTable.Update(P_Dt_Main_Table)

            'Only if record is open for Edit/Update, then delete the detail records to be updated
            If P_BtnClick = 2 Then

                'DELETE Existing records from L_PRODUCTION_DETAIL for passed Ent_No
                cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
                ' Deleting before the insert leaves one set of detail rows per ENT_NO; for any
                ' other P_BtnClick, the old rows stay and the new ones are added alongside them.
                cmd.Parameters.AddWithValue("@ENT_NO", P_EntNo)
                cmd.ExecuteNonQuery()
                ' The parameter is cleared because the same command becomes the detail adapter's
                ' SELECT next.
                cmd.Parameters.Clear()

            End If

            cmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
            dsTable = New SqlDataAdapter(cmd)
            builder = New SqlCommandBuilder(dsTable)
            ' When the grid gave no rows, only the header and any deletion are written.
            If P_Dt_Detail_Table IsNot Nothing Then
                dsTable.Update(P_Dt_Detail_Table)
            End If

            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            p_HasError = True
            MsgBox(ex.Message.ToString)

        Finally
            If Not sqlConnection1 Is Nothing Then
                sqlConnection1.Close()
                sqlConnection1 = Nothing
            End If
        End Try
    End Sub

#Region " Delete Production Record "

    ''' <summary>
    ''' Removes the detail rows before the header for the given ENT_NO under the ccc_co_query
    ''' condition, and both deletions commit or roll back together. Returns 1 on commit whatever the
    ''' row count and 0 on any error.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Object) As Integer
        Dim sSQL As String = All_sSQL_Strg
        Dim sqlConnection1 As New SqlConnection(sSQL)
        Dim dsTable As New SqlDataAdapter()
        Dim builder As SqlCommandBuilder = New SqlCommandBuilder()
        Dim trans As SqlTransaction

        Dim cmd As SqlCommand = sqlConnection1.CreateCommand

        sqlConnection1.Open()

        trans = sqlConnection1.BeginTransaction

        Try
            cmd.Transaction = trans

            'DELETE Existing records from L_PRODUCTION_DETAIL and L_PRODUCTION for passed Ent_No
            cmd.CommandText = "delete from " & TABLE_NAME_DTL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
            cmd.Parameters.AddWithValue("@ENT_NO", P_EntNo)
            cmd.ExecuteNonQuery()

            ' The @ENT_NO parameter added for the first statement is still on the command and is
            ' reused here.
            cmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " And ent_no=@ENT_NO"
            cmd.ExecuteNonQuery()


            trans.Commit()
            Return 1

        Catch ex As Exception
            trans.Rollback()
            Return 0


        Finally
            If Not sqlConnection1 Is Nothing Then
                sqlConnection1.Close()
                sqlConnection1 = Nothing
            End If
        End Try


    End Function
#End Region


End Class


End Namespace
