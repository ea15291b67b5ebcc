' Keeps a logged copy of an issue entry in the R_LOGISSUE table. SaveData_ROLL loads an empty
' schema of that table and takes the next entry number. It then has MainDataSave append one row
' per snapshot: the old values tagged DEL on delete, or old and new values tagged OLD and NEW on
' edit. SaveFinal_ROLL pushes the added rows to the database in one transaction and reports
' failure through the shared TSaveFailed flag. Entry number, book and user live in fields, so
' SaveData_ROLL must set them before MainDataSave runs.
Imports EltaNex

Namespace BusinessLogic
Public Class BLogic_RIssue
    Dim Bus_CommLogic As New BLogic_Com_Function
    Private TUNQ_ENTNO As Integer
    Private TUserNm, TBook As String
    Private TSaveFailed As Boolean
    Private Obj_DataAccess As New DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "R_LOGISSUE"
    Public Function SaveData_ROLL(ByVal Old_MainTable As DataTable, ByVal New_MainTable As Object, ByVal PBook As String, ByVal PUserNm As String, ByVal TEntry_EDIT_DEL As String) As Integer

        TUserNm = PUserNm
        TBook = PBook

        Dim Obj_MainTable As DataTable
        Dim Local_Data_Access = New DataAccess
        Obj_MainTable = Local_Data_Access.GetSchema(TABLE_NAME)
        ' Both the OLD and NEW rows of one call share this number, which is one above the value
        ' GetMaxID returns.
        TUNQ_ENTNO = Local_Data_Access.GetMaxID(TABLE_NAME, "UNQ_ENTNO")
        TUNQ_ENTNO += 1
        Try
            If TEntry_EDIT_DEL = "DEL" Then
                MainDataSave(Obj_MainTable, Old_MainTable, "DEL")
            Else
                MainDataSave(Obj_MainTable, Old_MainTable, "OLD")
                MainDataSave(Obj_MainTable, New_MainTable, "NEW")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        Finally

        End Try

        Dim IsDistribute As Boolean = False

        ' Reset first so that a failure left from an earlier call is not reported again; the
        ' function returns 1 when saved and 0 when failed.
        TSaveFailed = False
        SaveFinal_ROLL(Obj_MainTable)
        IsDistribute = TSaveFailed

        If Not IsDistribute Then
            Return 1
        Else
            Return 0
        End If
    End Function
    Sub SaveFinal_ROLL(ByVal P_Sv_Main_Table As Object)
        Dim ssql As String = All_sSQL_Strg
        Dim oConn As New SqlClient.SqlConnection(ssql)
        Dim OraDa As New SqlClient.SqlDataAdapter
        Dim cb As New SqlClient.SqlCommandBuilder
        Dim oTrans As SqlClient.SqlTransaction
        Dim oCmd As SqlClient.SqlCommand

        oCmd = oConn.CreateCommand
        oConn.Open()
        oTrans = oConn.BeginTransaction
        Try
            oCmd.Transaction = oTrans
            oCmd.CommandType = CommandType.Text
            oCmd.CommandText = "select * from " & TABLE_NAME & ""
            ' The command builder derives insert commands from this select, so Update writes the
            ' rows added by MainDataSave as inserts.
            OraDa = New SqlClient.SqlDataAdapter(oCmd)
            cb = New SqlClient.SqlCommandBuilder(OraDa)

            OraDa.Update(P_Sv_Main_Table)

            oTrans.Commit()

        Catch Ex As Exception
            oTrans.Rollback()
            TSaveFailed = True
            MsgBox(Ex.Message)
        Finally
            If Not oConn Is Nothing Then
                oConn.Close()
                oConn = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Copies only the first row of the source table, so extra rows are ignored and an empty table
    ''' throws; issued pieces, quantity and weight go into the IT_ columns.
    ''' </summary>
    Private Sub MainDataSave(ByRef P_SetDataTable As Object, ByVal P_GetDataTable As Object, ByVal P_Entry_Type As Object)
        Dim DRow As DataRow
        Dim Obj_DataAccess As New DataAccess
        DRow = P_SetDataTable.NewRow
        DRow("UNQ_ENTNO") = TUNQ_ENTNO
        DRow("BOOK") = TBook
        DRow("ENTRY_TYPE") = P_Entry_Type
        DRow("MUSER") = TUserNm
        DRow("MDATE") = Date.Now
        DRow("CO_PATH") = ccc_co_path

        DRow("ENT_NO") = P_GetDataTable.Rows(0).Item("ENT_NO")
        DRow("TR_CODE") = P_GetDataTable.Rows(0).Item("TR_CODE")
        DRow("AC_CODE") = P_GetDataTable.Rows(0).Item("AC_CODE")
        DRow("PU_CODE") = P_GetDataTable.Rows(0).Item("PU_CODE")
        DRow("ITEM_CODE") = P_GetDataTable.Rows(0).Item("ITEM_CODE")
        DRow("NCCHLN_NO") = P_GetDataTable.Rows(0).Item("NCCHLN_NO")
        DRow("CHLN_DATE") = P_GetDataTable.Rows(0).Item("CHLN_DATE")
        DRow("PU_BILLNO") = P_GetDataTable.Rows(0).Item("PU_BILLNO")

        DRow("ITEM_CODE") = P_GetDataTable.Rows(0).Item("ITEM_CODE")
        DRow("IT_PCS") = P_GetDataTable.Rows(0).Item("ISS_PCS")
        DRow("IT_QTY") = P_GetDataTable.Rows(0).Item("ISS_QTY")
        DRow("IT_KGS") = P_GetDataTable.Rows(0).Item("ISS_KGS")
        DRow("PU_RATE") = P_GetDataTable.Rows(0).Item("PU_RATE")
        DRow("JOB_RATE") = P_GetDataTable.Rows(0).Item("JOB_RATE")

        P_SetDataTable.Rows.Add(DRow)
    End Sub


End Class

End Namespace
