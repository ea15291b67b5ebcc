' Writes audit rows into the R_LOGCASH table for a voucher that is being edited or deleted.
' SaveData_ROLL sets the user, book and a new UNQ_ENTNO in fields. It then has MainDataSave build
' one row for a delete, or an "OLD" and a "NEW" row for an edit, in an empty copy of the table's
' schema. SaveFinal_ROLL writes those rows in one transaction and reports failure through
' TSaveFailed, which SaveData_ROLL turns into its 1 or 0 result.
Imports EltaNex.EltaNex

Namespace BusinessLogic
Public Class BLogic_RCashBank

    Dim Bus_CommLogic As New BLogic_Com_Function

    ''' <summary>
    ''' Shared by every row built in one SaveData_ROLL call, so the old and new images of an edit
    ''' carry the same number.
    ''' </summary>
    Dim TUNQ_ENTNO As Integer
    ''' <summary>
    ''' Set by SaveFinal_ROLL and read back by SaveData_ROLL after the call.
    ''' </summary>
    Dim TSaveFailed As Boolean

    ''' <summary>
    ''' Copied from the parameters at the start of SaveData_ROLL and read by MainDataSave, so they
    ''' must be set before any row is built.
    ''' </summary>
    Dim TUserNm As String
    Dim TBook As String

    Dim Obj_DataAccess As New DataAccess()

    Private Shared ReadOnly TABLE_NAME As String = "R_LOGCASH"
    ''' <summary>
    ''' Returns 1 when the rows are built and saved, and 0 when building or saving fails.
    ''' </summary>
    Public Function SaveData_ROLL(ByVal Old_MainTable As DataTable, ByVal New_MainTable As Object, ByVal PBook As String, ByVal PUserNm As String, ByVal TEntry_EDIT_DEL As String) As Integer

        TUserNm = PUserNm
        TBook = PBook

        Dim TRetValue As Integer

        Dim TSave_MainTable As DataTable

        Dim Obj_DA As DataAccess = Nothing
        Obj_DA = New DataAccess()

        ' The schema gives an empty table with the log columns, so every row added later is new
        ' and gets inserted.
        TSave_MainTable = Obj_DA.GetSchema(TABLE_NAME)

        ' For example, if the highest existing UNQ_ENTNO is 41, both rows of this call get 42.
        TUNQ_ENTNO = Obj_DA.GetMaxID(TABLE_NAME, "UNQ_ENTNO")
        TUNQ_ENTNO = TUNQ_ENTNO + 1

        Try
            ' "DEL" logs only the old image; any other value logs the old image and then the new
            ' one.
            If (TEntry_EDIT_DEL = "DEL") Then
                MainDataSave(TSave_MainTable, Old_MainTable, "DEL")
            Else
                MainDataSave(TSave_MainTable, Old_MainTable, "OLD")
                MainDataSave(TSave_MainTable, New_MainTable, "NEW")
            End If
        Catch ex As Exception
            ' A failure while building rows returns 0 before anything reaches the database.
            MsgBox(ex.Message)
            Return 0
        End Try

        Dim TError As Boolean

        TError = False

        ' SaveFinal_ROLL reports failure through TSaveFailed, not by throwing.
        SaveFinal_ROLL(TSave_MainTable)
        TError = TSaveFailed

        If TError = False Then
            TRetValue = 1
        Else
            TRetValue = 0
        End If


        Return TRetValue
    End Function

    Public Sub SaveFinal_ROLL(ByVal P_Sv_Main_Table As Object)

        TSaveFailed = False
        Dim GetconSTR As String = All_sSQL_Strg
        Dim sqlconobj As New SqlClient.SqlConnection(GetconSTR)
        Dim SQLDSAObj As New SqlClient.SqlDataAdapter
        Dim SQLcb As New SqlClient.SqlCommandBuilder
        Dim SqlTrans As SqlClient.SqlTransaction
        Dim SQLcmd As SqlClient.SqlCommand = sqlconobj.CreateCommand
        sqlconobj.Open()
        SqlTrans = sqlconobj.BeginTransaction
        Try
            SQLcmd.Transaction = SqlTrans
            SQLcmd.CommandType = CommandType.Text
            ' The command builder derives its INSERT command from the columns of this select.
            SQLcmd.CommandText = "select * from " + TABLE_NAME & ""
            SQLDSAObj = New SqlClient.SqlDataAdapter(SQLcmd)
            SQLcb = New SqlClient.SqlCommandBuilder(SQLDSAObj)
            ' Inserts each added row inside the transaction.
            SQLDSAObj.Update(P_Sv_Main_Table)
            SqlTrans.Commit()
        Catch ex As Exception
            ' The rollback discards every row of this call, and TSaveFailed makes SaveData_ROLL
            ' return 0.
            SqlTrans.Rollback()
            TSaveFailed = True
            MsgBox(ex.Message)
        Finally
            ' Runs on success and on failure, so the connection is closed either way.
            If sqlconobj IsNot Nothing Then
                sqlconobj.Close()
                sqlconobj = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row to P_SetDataTable, mapped from only the first row of P_GetDataTable and
    ''' tagged with P_Entry_Type.
    ''' </summary>
    Private Sub MainDataSave(ByRef P_SetDataTable As Object, ByVal P_GetDataTable As Object, ByVal P_Entry_Type As Object)

        Dim Obj_DA As DataAccess = Nothing
        Obj_DA = New DataAccess()
        Dim TRowSet As DataRow
        TRowSet = P_SetDataTable.NewRow()

        TRowSet("UNQ_ENTNO") = TUNQ_ENTNO
        TRowSet("BOOK") = TBook
        TRowSet("ENTRY_TYPE") = P_Entry_Type
        TRowSet("MUSER") = TUserNm
        TRowSet("MDATE") = Date.Now
        TRowSet("CO_PATH") = ccc_co_path

        TRowSet("ENT_NO") = P_GetDataTable.Rows(0).Item("ENT_NO")

        ' These two books copy like-named columns. Any other book maps the credit and debit codes,
        ' voucher number and entry date instead.
        If TBook = "CASHBANK" Or TBook = "AGENCYVOUCHER" Then
            TRowSet("TR_CODE") = P_GetDataTable.Rows(0).Item("TR_CODE")
            TRowSet("AC_CODE") = P_GetDataTable.Rows(0).Item("AC_CODE")
            TRowSet("PAY_TYPE") = P_GetDataTable.Rows(0).Item("REC_PAY")
            TRowSet("NCSRAL_NO") = P_GetDataTable.Rows(0).Item("NCSRAL_NO")
            TRowSet("VOU_DATE") = P_GetDataTable.Rows(0).Item("REC_DATE")
            TRowSet("AMOUNT") = P_GetDataTable.Rows(0).Item("REC_AMT")
            TRowSet("ACC_BILL") = P_GetDataTable.Rows(0).Item("ACC_BILL")

            ' Remarks keep at most 50 characters, so a 62-character remark is stored as its first
            ' 50.
            If P_GetDataTable.Rows(0).Item("REMARK_1").ToString.Length > 50 Then
                TRowSet("REMARK_1") = P_GetDataTable.Rows(0).Item("REMARK_1").ToString.Substring(0, 50)
            Else
                TRowSet("REMARK_1") = P_GetDataTable.Rows(0).Item("REMARK_1").ToString
            End If
            If P_GetDataTable.Rows(0).Item("REMARK_2").ToString.Length > 50 Then
                TRowSet("REMARK_2") = P_GetDataTable.Rows(0).Item("REMARK_2").ToString.Substring(0, 50)
            Else
                TRowSet("REMARK_2") = P_GetDataTable.Rows(0).Item("REMARK_2").ToString
            End If

            TRowSet("CHQ_NO") = P_GetDataTable.Rows(0).Item("CHQ_NO")
            TRowSet("CHQ_CODE") = P_GetDataTable.Rows(0).Item("CHQ_CODE")

        Else
            TRowSet("TR_CODE") = P_GetDataTable.Rows(0).Item("CR_CODE")
            TRowSet("AC_CODE") = P_GetDataTable.Rows(0).Item("DR_CODE")

            ' "E" or "I" is stored as it is. Any other value is prefixed with SL_PU and a space,
            ' so "A" and "B" give "A B".
            If P_GetDataTable.Rows(0).Item("EXP_INC") = "E" Or _
               P_GetDataTable.Rows(0).Item("EXP_INC") = "I" Then

                TRowSet("PAY_TYPE") = P_GetDataTable.Rows(0).Item("EXP_INC")
            Else
                TRowSet("PAY_TYPE") = P_GetDataTable.Rows(0).Item("SL_PU") + " " + P_GetDataTable.Rows(0).Item("EXP_INC")
            End If
            TRowSet("NCSRAL_NO") = P_GetDataTable.Rows(0).Item("VOU_NO")
            TRowSet("VOU_DATE") = P_GetDataTable.Rows(0).Item("ENT_DATE")
            TRowSet("AMOUNT") = P_GetDataTable.Rows(0).Item("DR_AMOUNT")
            ' These books have no bill flag in the source, so a fixed "X" is stored.
            TRowSet("ACC_BILL") = "X"
            If P_GetDataTable.Rows(0).Item("REMARK_1").ToString.Length > 50 Then
                TRowSet("REMARK_1") = P_GetDataTable.Rows(0).Item("REMARK_1").ToString.Substring(0, 50)
            Else
                TRowSet("REMARK_1") = P_GetDataTable.Rows(0).Item("REMARK_1").ToString
            End If
            TRowSet("REMARK_2") = P_GetDataTable.Rows(0).Item("NOTE_ADJ_BILLNO")
        End If

        ' The row is added in the new state, so SaveFinal_ROLL inserts it.
        P_SetDataTable.Rows.Add(TRowSet)

    End Sub

End Class
End Namespace
