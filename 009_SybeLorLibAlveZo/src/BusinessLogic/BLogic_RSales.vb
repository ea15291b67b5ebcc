' Records audit copies of a sales entry's header and line rows in two log tables, written in one
' database transaction. SaveData_ROLL loads the schemas of both log tables and takes the next log
' number from the current highest UNQ_ENTNO. MainDataSave then adds one header row and
' DetlDataSave adds one row per detail line, each stamped with that number, the book, the entry
' type, the user and the time. SaveFinal_ROLL pushes both filled tables to the database through
' command-builder adapters. The fields TUNQ_ENTNO, TBook, TUserNm and TSaveFailed carry state
' between these steps, so SaveData_ROLL must set them before the row builders run.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports SybeLor.LibAlveZo.BusinessLogic
Imports EltaNex.EltaNex

Namespace BusinessLogic
Public Class BLogic_RSales

    Private Shared ReadOnly TABLE_NAME As String = "R_LOGMAIN"
    Private Shared ReadOnly TABLE_DETAIL As String = "R_LOGDETAIL"
    Private Bus_CommLogic As New BLogic_Com_Function
    ''' <summary>
    ''' Set once per SaveData_ROLL call and written into every header and detail row it builds, so
    ''' the OLD and NEW (or DEL) rows of one call share a number and differ only by ENTRY_TYPE.
    ''' </summary>
    Private TUNQ_ENTNO As Int32
    Private TUserNm, TBook As String
    ''' <summary>
    ''' Set by SaveFinal_ROLL, which returns nothing; SaveData_ROLL reads it to choose its return
    ''' value.
    ''' </summary>
    Private TSaveFailed As Boolean
    Dim Obj_DataAccess As New DataAccess

#Region "SAVING FUNCTION"
    ''' <summary>
    ''' Logs an audit snapshot of a sales entry. "DEL" logs only the old values, tagged DEL. Any
    ''' other value logs the old values as OLD and the new ones as NEW. Returns 0 when building or
    ''' writing the log rows fails, otherwise 1.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal Old_MainTable As DataTable, ByVal New_MainTable As DataTable, ByVal Old_DetlTable As DataTable, ByVal New_DetlTable As DataTable, ByVal PBook As String, ByVal PUserNm As String, ByVal TEntry_EDIT_DEL As String) As Integer

        Dim P_Sv_Main_Table, P_Sv_Detl_Table As DataTable
        Dim ObjDataAccess As DataAccess = Nothing
        Dim THistoryTable As Boolean

        TUserNm = PUserNm
        TBook = PBook
        ObjDataAccess = New DataAccess

        P_Sv_Main_Table = ObjDataAccess.GetSchema(TABLE_NAME)
        ' The log number is the highest existing UNQ_ENTNO plus one; for example, a highest value
        ' of 41 gives 42 for every row of this call.
        TUNQ_ENTNO = ObjDataAccess.GetMaxID(TABLE_NAME, "UNQ_ENTNO")
        TUNQ_ENTNO += 1
        P_Sv_Detl_Table = ObjDataAccess.GetSchema(TABLE_DETAIL)

        ' Errors raised while building rows, such as a source table with no rows or a missing
        ' required column, end the call here with 0 before anything is sent to the database.
        Try
            If TEntry_EDIT_DEL = "DEL" Then
                MainDataSave(P_Sv_Main_Table, Old_MainTable, "DEL")
                ' A Nothing detail table logs the header only.
                If Not Old_DetlTable Is Nothing Then DetlDataSave(P_Sv_Detl_Table, Old_DetlTable, "DEL")
            Else
                ' The old values are added before the new ones, so the OLD header row comes first
                ' in the table handed to SaveFinal_ROLL.
                MainDataSave(P_Sv_Main_Table, Old_MainTable, "OLD")
                MainDataSave(P_Sv_Main_Table, New_MainTable, "NEW")

                If Not Old_DetlTable Is Nothing Then DetlDataSave(P_Sv_Detl_Table, Old_DetlTable, "OLD")
                If Not New_DetlTable Is Nothing Then DetlDataSave(P_Sv_Detl_Table, New_DetlTable, "NEW")
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message)
            Return 0
        End Try

        THistoryTable = False
        ' SaveFinal_ROLL resets TSaveFailed itself, so the value read next belongs to this call
        ' only.
        SaveFinal_ROLL(P_Sv_Main_Table, P_Sv_Detl_Table)
        THistoryTable = TSaveFailed

        If THistoryTable = False Then
            Return 1
        Else
            Return 0
        End If
    End Function

#Region "SAVE ROLL"
    ''' <summary>
    ''' Parameters are untyped, so the calls to Update are late-bound. If either table fails to
    ''' save, the transaction is rolled back, so neither log table keeps a partial audit. The
    ''' connection is closed in Finally whether the save worked or failed.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Sv_Main_Table, ByVal P_Sv_Detl_Table)
        'Save Data

        Dim Con As SqlClient.SqlConnection
        Dim ST_thiscon As String = All_sSQL_Strg
        Dim SQLDA As New SqlClient.SqlDataAdapter
        Dim CMDBuilder As New SqlClient.SqlCommandBuilder
        Dim Sql_Trans As SqlTransaction
        Dim update_Cmd As SqlCommand

        TSaveFailed = False
        Con = New SqlClient.SqlConnection(ST_thiscon)
        update_Cmd = Con.CreateCommand
        Con.Open()
        Sql_Trans = Con.BeginTransaction

        Try
            ' A command on a connection with an open transaction must be enlisted in it, or
            ' SqlClient refuses to run it.
            update_Cmd.Transaction = Sql_Trans
            update_Cmd.CommandType = CommandType.Text
            ' The select statement only gives the command builder the table's columns, so that it
            ' can generate the INSERT for the added rows.
            update_Cmd.CommandText = "select * from " + TABLE_NAME + ""

            SQLDA = New SqlClient.SqlDataAdapter(update_Cmd)
            CMDBuilder = New SqlClient.SqlCommandBuilder(SQLDA)
            SQLDA.Update(P_Sv_Main_Table)

            ' The same enlisted command object is reused with new text, so the detail rows go into
            ' the same transaction as the header rows.
            update_Cmd.CommandText = "select * from " + TABLE_DETAIL + ""
            SQLDA = New SqlClient.SqlDataAdapter(update_Cmd)
            CMDBuilder = New SqlClient.SqlCommandBuilder(SQLDA)
            SQLDA.Update(P_Sv_Detl_Table)

            Sql_Trans.Commit()
        Catch Ex As Exception
            Sql_Trans.Rollback()
            TSaveFailed = True
            MsgBox(Ex.Message)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
                Con = Nothing
            End If
        End Try
    End Sub
#End Region

#End Region

#Region "SAVE DATA MAIN AND DETAIL DATA"
#Region "MAIN DATA SAVE"
    ''' <summary>
    ''' Copies only the first row of the source table into one new log row.
    ''' </summary>
    Private Sub MainDataSave(ByRef P_SetDataTable, ByVal P_GetDataTable, ByVal P_Entry_Type)
        Dim ObjDataAccess As DataAccess = Nothing
        ObjDataAccess = New DataAccess
        Dim MNewRow As DataRow = P_SetDataTable.NewRow

        MNewRow("UNQ_ENTNO") = TUNQ_ENTNO
        MNewRow("BOOK") = TBook
        MNewRow("ENTRY_TYPE") = P_Entry_Type
        ' The header's CO_PATH comes from ccc_co_path, while detail rows copy CO_PATH from each
        ' source row.
        MNewRow("CO_PATH") = ccc_co_path
        MNewRow("ENT_NO") = P_GetDataTable.Rows(0).Item("ENT_NO")
        MNewRow("TR_CODE") = P_GetDataTable.Rows(0).Item("TR_CODE")
        MNewRow("SRAL_NO") = P_GetDataTable.Rows(0).Item("SRAL_NO")
        MNewRow("NCBILL_NO") = P_GetDataTable.Rows(0).Item("NCBILL_NO")
        MNewRow("BILL_DATE") = P_GetDataTable.Rows(0).Item("BILL_DATE")
        MNewRow("NCCHLN_NO") = P_GetDataTable.Rows(0).Item("NCCHLN_NO")
        MNewRow("DL_CODE") = P_GetDataTable.Rows(0).Item("DL_CODE")
        MNewRow("AC_CODE") = P_GetDataTable.Rows(0).Item("AC_CODE")
        MNewRow("BR_CODE") = P_GetDataTable.Rows(0).Item("BR_CODE")
        MNewRow("TRNS_CODE") = P_GetDataTable.Rows(0).Item("TRNS_CODE")
        MNewRow("ST_CODE") = P_GetDataTable.Rows(0).Item("ST_CODE")
        ' Sources that lack TY_CODE leave that log column at the new row's default instead of
        ' failing the whole audit.
        Try
            MNewRow("TY_CODE") = P_GetDataTable.Rows(0).Item("TY_CODE")
        Catch ex As Exception
        End Try


        MNewRow("HASTE") = P_GetDataTable.Rows(0).Item("HASTE")
        MNewRow("TO_PCS") = P_GetDataTable.Rows(0).Item("TO_PCS")
        MNewRow("TO_QTY") = P_GetDataTable.Rows(0).Item("TO_QTY")
        MNewRow("TO_KGS") = P_GetDataTable.Rows(0).Item("TO_KGS")
        MNewRow("NET_TOT") = P_GetDataTable.Rows(0).Item("NET_TOT")
        MNewRow("LR_NO") = P_GetDataTable.Rows(0).Item("LR_NO")
        MNewRow("T_ADD") = P_GetDataTable.Rows(0).Item("T_ADD")
        MNewRow("T_LESS") = P_GetDataTable.Rows(0).Item("T_LESS")

        ' All three values share one Try block. If SGST_AMT is missing, CGST and IGST are skipped
        ' too. If only IGST_AMT is missing, the first two are already set.
        Try
            MNewRow("SGST_AMT") = P_GetDataTable.Rows(0).Item("SGST_AMT")
            MNewRow("CGST_AMT") = P_GetDataTable.Rows(0).Item("CGST_AMT")
            MNewRow("IGST_AMT") = P_GetDataTable.Rows(0).Item("IGST_AMT")
        Catch ex As Exception
        End Try

        MNewRow("TAXABLE_AMT") = P_GetDataTable.Rows(0).Item("TAXABLE_AMT")
        Try     'TEMP ONLY
            ' The source column TDS_AMT is stored under the log column T_TDS_AMT.
            MNewRow("T_TDS_AMT") = P_GetDataTable.Rows(0).Item("TDS_AMT")
        Catch ex As Exception
        End Try

        Try     'TEMP ONLY
            MNewRow("TOT_GST_PER") = P_GetDataTable.Rows(0).Item("TOT_GST_PER")
        Catch ex As Exception
        End Try
        Try     'TEMP ONLY
            MNewRow("TCS_AMT") = P_GetDataTable.Rows(0).Item("TCS_AMT")
        Catch ex As Exception
        End Try

        MNewRow("MUSER") = TUserNm
        MNewRow("MDATE") = Date.Now()

        P_SetDataTable.Rows.Add(MNewRow)

    End Sub
#End Region

#Region "DETAIL DATA SAVE"
    ''' <summary>
    ''' Adds one log row per source row, and nothing for an empty table. Every row gets the same
    ''' UNQ_ENTNO; for example, an edit with 3 old lines and 2 new lines adds 5 detail rows under
    ''' one number.
    ''' </summary>
    Private Sub DetlDataSave(ByRef P_SetDataTable, ByVal P_GetDataTable, ByVal P_Entry_Type)
        Dim ObjDataAccess As DataAccess = Nothing
        ObjDataAccess = New DataAccess
        If P_GetDataTable.Rows.Count > 0 Then
            Dim i As Integer
            Dim DNewRow As DataRow
            For i = 0 To P_GetDataTable.Rows.Count - 1
                DNewRow = P_SetDataTable.NewRow

                DNewRow("UNQ_ENTNO") = TUNQ_ENTNO
                DNewRow("BOOK") = TBook
                DNewRow("ENTRY_TYPE") = P_Entry_Type
                DNewRow("CO_PATH") = P_GetDataTable.Rows(i).Item("CO_PATH")
                DNewRow("ENT_NO") = P_GetDataTable.Rows(i).Item("ENT_NO")
                DNewRow("SR_NO") = P_GetDataTable.Rows(i).Item("SR_NO")
                DNewRow("NCBILL_NO") = P_GetDataTable.Rows(i).Item("NCBILL_NO")
                DNewRow("ITEM_CODE") = P_GetDataTable.Rows(i).Item("ITEM_CODE")
                DNewRow("IT_FLD") = P_GetDataTable.Rows(i).Item("IT_FLD")
                DNewRow("IT_CUT") = P_GetDataTable.Rows(i).Item("IT_CUT")
                DNewRow("IT_PCS") = P_GetDataTable.Rows(i).Item("IT_PCS")
                DNewRow("IT_QTY") = P_GetDataTable.Rows(i).Item("IT_QTY")
                DNewRow("IT_KGS") = P_GetDataTable.Rows(i).Item("IT_KGS")
                DNewRow("IT_RATE") = P_GetDataTable.Rows(i).Item("IT_RATE")
                DNewRow("IT_AMOUNT") = P_GetDataTable.Rows(i).Item("IT_AMOUNT")
                DNewRow("UNIT_CODE") = P_GetDataTable.Rows(i).Item("UNIT_CODE")

                ' Unlike the header's optional columns, a missing detail column is stored as 0
                ' here, not left at its default.
                Try
                    DNewRow("FOLD_AMT") = P_GetDataTable.Rows(i).Item("FOLD_AMT")
                Catch ex As Exception
                    DNewRow("FOLD_AMT") = 0
                End Try

                DNewRow("TOT_GST_P") = P_GetDataTable.Rows(i).Item("TOT_GST_P")
                DNewRow("TOT_GST_A") = P_GetDataTable.Rows(i).Item("TOT_GST_A")
                DNewRow("DIS_AMT1") = P_GetDataTable.Rows(i).Item("DIS_AMT1")
                DNewRow("DIS_AMT2") = P_GetDataTable.Rows(i).Item("DIS_AMT2")

                ' If RD_AMT1 is missing, both values become 0, even when ADD_AMT1 exists in the
                ' source.
                Try
                    DNewRow("RD_AMT1") = P_GetDataTable.Rows(i).Item("RD_AMT1")
                    DNewRow("ADD_AMT1") = P_GetDataTable.Rows(i).Item("ADD_AMT1")
                Catch ex As Exception
                    DNewRow("RD_AMT1") = 0
                    DNewRow("ADD_AMT1") = 0
                End Try

                DNewRow("MUSER") = TUserNm
                DNewRow("MDATE") = Date.Now()

                ' Rows added here are in the Added state, which is what makes SaveFinal_ROLL's
                ' adapter insert them.
                P_SetDataTable.Rows.Add(DNewRow)
            Next
        End If
    End Sub
#End Region
#End Region

End Class
End Namespace
