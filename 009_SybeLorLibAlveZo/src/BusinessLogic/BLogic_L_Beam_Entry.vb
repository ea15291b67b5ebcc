' Maps a single L_BEAM_ENTRY row to and from an Obj_L_BEAM_ENTRY and writes or removes it in the
' database. GetDataObj copies the first row of a query result into the object. SaveDataObj does
' the reverse: with a nonzero ENT_NO it fills the fetched existing row, and with zero it fills a
' new schema row. It then hands the table to SaveFinal_ROLL, which pushes the pending change
' through a SqlDataAdapter inside one transaction. DataDelete_ROLL removes a row by ENT_NO in its
' own transaction, using the outside values All_sSQL_Strg and ccc_co_query.
Imports System
Imports Js_DataGridView
Imports EltaNex
Imports System.Data
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
Public Class BLogic_L_Beam_Entry

#Region "Class Level Variable Declaration"
    ''' <summary>
    ''' Used only by GetDataObj; SaveDataObj creates its own DataAccess for each save.
    ''' </summary>
    Private Obj_DataAccess As DataAccess = New DataAccess()
    'This value should be changed as per requirement
    Private Shared ReadOnly TABLE_NAME As String = "L_BEAM_ENTRY"
#End Region

#Region "Get Beam record from L_BEAM_ENTRY table based on ENT_NO"
    'This function is used to retrieve a record from L_BEAM_ENTRY table
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_L_BEAM_ENTRY

        Dim dtBEAM As New DataTable()
        dtBEAM = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim objBEAM As Obj_L_BEAM_ENTRY = New Obj_L_BEAM_ENTRY()
        ' Only the first row is mapped and any further rows are ignored; when nothing matches, the
        ' method returns Nothing rather than an empty object, so callers must test for Nothing.
        If dtBEAM.Rows.Count > 0 Then

            objBEAM.T_CO_PATH = dtBEAM.Rows(0)("CO_PATH").ToString
            ' Numeric columns are converted from their text form with CInt or CDec, while date
            ' columns are copied as text.
            objBEAM.T_Ent_No = CInt(dtBEAM.Rows(0)("ENT_NO").ToString)
            objBEAM.T_Tr_Code = CInt(dtBEAM.Rows(0)("TR_CODE").ToString)
            objBEAM.T_BEAM_NO = dtBEAM.Rows(0)("BEAM_NO").ToString
            objBEAM.T_WARP_DATE = dtBEAM.Rows(0)("WARP_DATE").ToString()
            objBEAM.T_BEAM_QTY = CDec(dtBEAM.Rows(0)("BEAM_QTY").ToString)
            objBEAM.T_IT_QTY = CDec(dtBEAM.Rows(0)("IT_QTY").ToString)
            objBEAM.T_IT_PCS = CInt(dtBEAM.Rows(0)("IT_PCS").ToString)
            objBEAM.T_MACHINE_NO = dtBEAM.Rows(0)("MACHINE_NO").ToString
            objBEAM.T_INSTALL_DATE = dtBEAM.Rows(0)("INSTALL_DATE").ToString()
            objBEAM.T_SHTG_PER = CDec(dtBEAM.Rows(0)("SHTG_PER").ToString)
            objBEAM.T_BEAM_POSITION = dtBEAM.Rows(0)("BEAM_POSITION").ToString
            objBEAM.T_MAKER_RATE = CDec(dtBEAM.Rows(0)("MAKER_RATE").ToString)
            objBEAM.T_SPREADER_RATE = CDec(dtBEAM.Rows(0)("SPREADER_RATE").ToString)
            objBEAM.T_SPREADER_DATE = dtBEAM.Rows(0)("SPREADER_DATE").ToString()
            objBEAM.T_PRODUCE_MTRS = CDec(dtBEAM.Rows(0)("PRODUCE_MTRS").ToString)
            objBEAM.T_PRODUCE_WT = CDec(dtBEAM.Rows(0)("PRODUCE_WT").ToString)
            objBEAM.T_BAL_MTRS = CDec(dtBEAM.Rows(0)("BAL_MTRS").ToString)
            objBEAM.T_COMP_DATE = dtBEAM.Rows(0)("COMP_DATE").ToString()
            objBEAM.T_REMARK = dtBEAM.Rows(0)("REMARK").ToString()


            'LOOM
            objBEAM.T_DENIER = CInt(dtBEAM.Rows(0)("DENIER").ToString)
            objBEAM.T_LENTH = CInt(dtBEAM.Rows(0)("LENTH").ToString)
            objBEAM.T_ENDS = CInt(dtBEAM.Rows(0)("ENDS").ToString)
            objBEAM.T_REED = CInt(dtBEAM.Rows(0)("REED").ToString)
            objBEAM.T_OIL_WEIGHT = CDec(dtBEAM.Rows(0)("OIL_WEIGHT").ToString)
            objBEAM.T_B_WEIGHT = CDec(dtBEAM.Rows(0)("B_WEIGHT").ToString)
            objBEAM.T_WEFT_DENIER = CInt(dtBEAM.Rows(0)("WEFT_DENIER").ToString)
            objBEAM.T_WIDTH_INCH = CInt(dtBEAM.Rows(0)("WIDTH_INCH").ToString)
            objBEAM.T_PICK_INCH = CInt(dtBEAM.Rows(0)("PICK_INCH").ToString)
            objBEAM.T_WEFT_WGT = CDec(dtBEAM.Rows(0)("WEFT_WGT").ToString)
            objBEAM.T_WEFT_QTY = CDec(dtBEAM.Rows(0)("WEFT_QTY").ToString)
            objBEAM.T_WGT_TAKA = CDec(dtBEAM.Rows(0)("WGT_TAKA").ToString)
            objBEAM.T_WGT_QTY_100 = CDec(dtBEAM.Rows(0)("WGT_QTY_100").ToString)

            'JOINTED FIELD
            objBEAM.T_ITEM_CODE = CInt(dtBEAM.Rows(0)("ITEM_CODE").ToString)
            objBEAM.T_MAKER_CODE = CInt(dtBEAM.Rows(0)("MAKER_CODE").ToString)
            objBEAM.T_SPREADER_CODE = CInt(dtBEAM.Rows(0)("SPREADER_CODE").ToString)
            objBEAM.T_ITEM_NAME = dtBEAM.Rows(0)("ITEM_NAME").ToString
            objBEAM.T_MAKER_NAME = dtBEAM.Rows(0)("MAKER_NAME").ToString
            objBEAM.T_SPREADER_NAME = dtBEAM.Rows(0)("SPREADER_NAME").ToString
        Else
            objBEAM = Nothing
        End If
        Return objBEAM

    End Function
#End Region

#Region "Save Beam Records (NEW/EDIT) and return 1 on success, 0 on failure, -1 if record not found"
    'This function is used to insert new record or Edit existing Beam record.
    Public Function SaveDataObj(ByVal objAddress As Obj_L_BEAM_ENTRY, ByVal P_BtnClick As Integer) As Integer


        ' Returns -1 when an edit targets an ENT_NO not found in the table, 0 when building the
        ' row throws or the final save reports an error, and 1 otherwise.
        Dim New_EntNo As Integer
        Dim dtBEAM As DataTable = Nothing
        Dim drBEAM As DataRow

        Dim Obj_DataA As DataAccess = Nothing
        Obj_DataA = New DataAccess()

        Try
            'This is the edit case, So get the record of L_BEAM_ENTRY table against passed EntNo "which is to be updated".


            'If EntNo=0, then load the Table schema in dataTable for New Record.
            If objAddress.T_Ent_No <> 0 Then

                ' Edit path: the fetched row itself is overwritten below and is not added to the
                ' table a second time.
                dtBEAM = Obj_DataA.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_Ent_No.ToString)
                If dtBEAM Is Nothing OrElse dtBEAM.Rows.Count = 0 Then
                    Return (-1)
                End If
                drBEAM = dtBEAM.Rows(0)
            Else
                ' Insert path: GetSchema supplies the column layout so NewRow has every column,
                ' and the row stays detached until it is added further down.
                dtBEAM = Obj_DataA.GetSchema(TABLE_NAME)
                drBEAM = dtBEAM.NewRow()
            End If

            'Add/Fetch values to be inserted/edit from UI.

            drBEAM("CO_PATH") = ccc_co_path
            ' For a new entry this writes 0 for now; the real key is set once GetMaxID has been
            ' read below.
            drBEAM("ENT_NO") = objAddress.T_Ent_No     'If EntNo > 0 Means Edit 

            drBEAM("Tr_Code") = objAddress.T_Tr_Code
            drBEAM("BEAM_NO") = objAddress.T_BEAM_NO
            drBEAM("WARP_DATE") = objAddress.T_WARP_DATE
            drBEAM("BEAM_QTY") = objAddress.T_BEAM_QTY
            drBEAM("IT_QTY") = objAddress.T_IT_QTY
            drBEAM("IT_PCS") = objAddress.T_IT_PCS
            drBEAM("MACHINE_NO") = objAddress.T_MACHINE_NO

            drBEAM("SHTG_PER") = objAddress.T_SHTG_PER
            drBEAM("BEAM_POSITION") = objAddress.T_BEAM_POSITION
            drBEAM("MAKER_RATE") = objAddress.T_MAKER_RATE
            drBEAM("SPREADER_RATE") = objAddress.T_SPREADER_RATE
            drBEAM("PRODUCE_MTRS") = objAddress.T_PRODUCE_MTRS
            drBEAM("PRODUCE_WT") = objAddress.T_PRODUCE_WT
            drBEAM("BAL_MTRS") = objAddress.T_BAL_MTRS
            drBEAM("REMARK") = objAddress.T_REMARK

            drBEAM("DENIER") = objAddress.T_DENIER
            drBEAM("LENTH") = objAddress.T_LENTH
            drBEAM("ENDS") = objAddress.T_ENDS
            drBEAM("REED") = objAddress.T_REED
            drBEAM("OIL_WEIGHT") = objAddress.T_OIL_WEIGHT

            drBEAM("B_WEIGHT") = objAddress.T_B_WEIGHT
            drBEAM("WEFT_DENIER") = objAddress.T_WEFT_DENIER
            drBEAM("WIDTH_INCH") = objAddress.T_WIDTH_INCH
            drBEAM("PICK_INCH") = objAddress.T_PICK_INCH
            drBEAM("WEFT_WGT") = objAddress.T_WEFT_WGT
            drBEAM("WEFT_QTY") = objAddress.T_WEFT_QTY
            drBEAM("WGT_TAKA") = objAddress.T_WGT_TAKA
            drBEAM("WGT_QTY_100") = objAddress.T_WGT_QTY_100

            drBEAM("ITEM_CODE") = objAddress.T_ITEM_CODE
            drBEAM("MAKER_CODE") = objAddress.T_MAKER_CODE
            drBEAM("SPREADER_CODE") = objAddress.T_SPREADER_CODE


            ' A date string whose first character is a space is stored as NULL, and any other
            ' value is written as given; SPREADER_DATE and COMP_DATE follow the same test.
            If objAddress.T_INSTALL_DATE.ToString.Substring(0, 1) = " " Then
                drBEAM("INSTALL_DATE") = DBNull.Value
            Else
                drBEAM("INSTALL_DATE") = objAddress.T_INSTALL_DATE
            End If

            If objAddress.T_SPREADER_DATE.ToString.Substring(0, 1) = " " Then
                drBEAM("SPREADER_DATE") = DBNull.Value
            Else
                drBEAM("SPREADER_DATE") = objAddress.T_SPREADER_DATE
            End If

            If objAddress.T_COMP_DATE.ToString.Substring(0, 1) = " " Then
                drBEAM("COMP_DATE") = DBNull.Value
            Else
                drBEAM("COMP_DATE") = objAddress.T_COMP_DATE
            End If

            If objAddress.T_Ent_No = 0 Then                         'If EntNo=0 means insert new record
                ' The new key is one more than GetMaxID's result, e.g. 41 gives ENT_NO 42, while
                ' objAddress.T_Ent_No keeps the returned 41.
                objAddress.T_Ent_No = Obj_DataA.GetMaxID(TABLE_NAME, "ENT_NO")
                drBEAM("ENT_NO") = objAddress.T_Ent_No + 1
                dtBEAM.Rows.Add(drBEAM)
            End If
            ' DataRow lookup falls back to a case-insensitive match, so "ent_no" finds ENT_NO, and
            ' the text converts back to Integer on assignment.
            New_EntNo = drBEAM("ent_no").ToString

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return 0
        Finally

        End Try

        Dim hasError As Boolean = False
        ' hasError goes to a ByRef Object parameter, and Visual Basic copies the value back into
        ' it when the call returns; that is how a failed commit becomes a 0 result.
        SaveFinal_ROLL(dtBEAM, New_EntNo, P_BtnClick, hasError)
        If hasError = False Then
            Return 1 'Data Inserted
        Else
            Return 0 'Data Insertion failed
        End If

    End Function
#End Region

#Region "Save Data to L_BEAM_ENTRY table and display msg"
    ''' <summary>
    ''' Writes the pending changes in the given table through a SqlDataAdapter, whose SELECT on
    ''' L_BEAM_ENTRY lets SqlCommandBuilder generate the INSERT and UPDATE statements. p_HasError is
    ''' only ever set to True, so the caller must start it at False.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, ByVal P_EntNo As Object, ByVal P_BtnClick As Object, ByRef p_HasError As Object)

        Dim sqlConnection1 As New SqlConnection(All_sSQL_Strg)
        Dim dsTable As New SqlDataAdapter()
        Dim builder As SqlCommandBuilder = New SqlCommandBuilder()
        Dim trans As SqlTransaction

        Dim cmd As SqlCommand = sqlConnection1.CreateCommand
        sqlConnection1.Open()

        trans = sqlConnection1.BeginTransaction
        Try
            ' The transaction sits on the SELECT command, so the commands the builder derives from
            ' it run in the same transaction.
            cmd.Transaction = trans

            cmd.CommandType = CommandType.Text
            cmd.CommandText = "Select * from " & TABLE_NAME & ""
            dsTable = New SqlDataAdapter(cmd)
            builder = New SqlCommandBuilder(dsTable)
            ' P_Dt_Main_Table is typed Object, so the Update overload is chosen at run time from
            ' the DataTable passed in.
            dsTable.Update(P_Dt_Main_Table)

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

#End Region

#Region " Delete Beam Record "

    ''' <summary>
    ''' Deletes the L_BEAM_ENTRY row for the given ENT_NO, further narrowed by the ccc_co_query
    ''' condition. Returns 1 when the statement commits, even if no row matched, and 0 when it
    ''' throws, with no message shown.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo As Object) As Integer


        Dim sqlConnection1 As New SqlConnection(All_sSQL_Strg)
        Dim dsTable As New SqlDataAdapter()
        Dim builder As SqlCommandBuilder = New SqlCommandBuilder()
        Dim trans As SqlTransaction


        Dim cmd As SqlCommand = sqlConnection1.CreateCommand
        sqlConnection1.Open()

        trans = sqlConnection1.BeginTransaction

        Try
            cmd.Transaction = trans

            'DELETE Existing record from L_BEAM_ENTRY for passed Ent_No
            cmd.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " And ent_no=@ENT_NO"
            cmd.Parameters.AddWithValue("@ENT_NO", P_EntNo)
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
