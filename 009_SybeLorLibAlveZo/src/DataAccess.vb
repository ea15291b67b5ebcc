Imports System.Data.SqlClient
Public Class DataAccess
    ''' <summary>
    ''' Main connection string, read when the object is constructed. BeginTransaction and every
    ''' method without a setting-database variant in its name open JS_Zconn with it.
    ''' </summary>
    Public connectionString As String = EltaNex.EltaNex.All_sSQL_Strg
    ''' <summary>
    ''' Alternate connection string for the _Setting, _Evraro_Setting and Stp_Setting methods. It is
    ''' used only when JS_Zconn is Nothing at the time of the call. A connection that is already
    ''' open, including one held by a transaction, is reused whatever database it points at.
    ''' </summary>
    Public connection_EvraroSet_String As String = EltaNex.EltaNex.All1_sSQL_strg
    ''' <summary>
    ''' Single connection shared by every method. Each method opens it when it is Nothing. Its
    ''' Finally then either closes it and sets it back to Nothing, or leaves it open while a
    ''' transaction still owns it. Concurrent calls on one instance would therefore use, and close,
    ''' each other's connection.
    ''' </summary>
    Public JS_Zconn As SqlConnection = Nothing
    ''' <summary>
    ''' Current transaction. Most commands copy it into cmd.Transaction so that they run inside it.
    ''' It is set by BeginTransaction or the Transaction property and is cleared only by
    ''' RollbackTransaction.
    ''' </summary>
    Public JS_Ztxn As SqlTransaction = Nothing

    ''' <summary>
    ''' Lets a caller attach a transaction begun elsewhere. ADO.NET rejects a command whose
    ''' transaction belongs to another connection, so a value set here must have been begun on
    ''' JS_Zconn.
    ''' </summary>
    Public Property Transaction() As SqlTransaction
        Get
            Return JS_Ztxn
        End Get
        Set(ByVal value As SqlTransaction)
            JS_Ztxn = value
        End Set
    End Property

    ''' <summary>
    ''' Runs cmdText as a text query and fills the table named P_Table inside v_ds, creating that
    ''' DataTable if the DataSet lacks it. Fill appends rows to an existing table, or refreshes
    ''' matching rows when the table has a primary key.
    ''' </summary>
    Public Sub FillDataSet(ByVal v_ds As DataSet, ByVal P_Table As String, ByVal cmdText As String, ByVal cmdParms As SqlParameter())
        Try
            If v_ds Is Nothing Then v_ds = New DataSet

            ' An already open shared connection is reused, which is what lets a sequence of calls
            ' run inside the transaction begun by BeginTransaction.
            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connectionString)
                JS_Zconn.Open()
            End If

            Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                cmd.CommandText = cmdText
                cmd.CommandType = CommandType.Text
                ' JS_Ztxn is assigned even when it is Nothing, because SqlClient refuses to
                ' execute a command on a connection with a pending local transaction unless the
                ' command carries that transaction.
                cmd.Transaction = JS_Ztxn

                If cmdParms IsNot Nothing Then
                    ' A SqlParameter can belong to only one command's parameter collection. The
                    ' array passed in should therefore hold fresh parameter objects for each call,
                    ' not ones already used in an earlier call.
                    For Each parm As SqlParameter In cmdParms
                        cmd.Parameters.Add(parm)
                    Next
                End If

                Using adp As New SqlDataAdapter(cmd)
                    adp.Fill(v_ds, P_Table)
                End Using
            End Using

        Finally
            ' Keeps the connection only while a live transaction owns it. With no Catch, any query
            ' exception still reaches the caller after this runs.
            CloseUnlessInTransaction()
        End Try
    End Sub
    ''' <summary>
    ''' Same fill as FillDataSet, but it opens with the alternate connection string when no
    ''' connection is open and never attaches JS_Ztxn. While a transaction is pending on JS_Zconn,
    ''' SqlClient therefore rejects its command.
    ''' </summary>
    Public Sub FillDataSet_Evraro_Setting(ByVal v_ds As DataSet, ByVal P_Table As String, ByVal cmdText As String, ByVal cmdParms As SqlParameter())
        Try
            If v_ds Is Nothing Then v_ds = New DataSet

            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connection_EvraroSet_String)
                JS_Zconn.Open()
            End If

            Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                cmd.CommandText = cmdText
                cmd.CommandType = CommandType.Text

                If cmdParms IsNot Nothing Then
                    For Each parm As SqlParameter In cmdParms
                        cmd.Parameters.Add(parm)
                    Next
                End If

                Using adp As New SqlDataAdapter(cmd)
                    adp.Fill(v_ds, P_Table)
                End Using
            End Using

        Finally
            ' Closes and clears the shared connection whatever the transaction state, unlike the
            ' CloseUnlessInTransaction path used by FillDataSet.
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Executes cmdText as text and loads the whole result set into a new DataTable. DataTable.Load
    ''' builds the columns from the reader's schema. Exceptions reach the caller after the
    ''' connection has been closed, or kept for a transaction.
    ''' </summary>
    Public Function GetDataByReader(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    cmd.Transaction = JS_Ztxn
                    If cmdParms IsNot Nothing Then
                        For Each parm As SqlParameter In cmdParms
                            cmd.Parameters.Add(parm)
                        Next
                    End If
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Finally
            CloseUnlessInTransaction()
        End Try
    End Function
    ''' <summary>
    ''' Same as GetDataByReader, but cmdText is the name of a stored procedure and cmdParms are its
    ''' arguments, matched by parameter name.
    ''' </summary>
    Public Function GetDataByReader_SP_Parameters(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.Transaction = JS_Ztxn
                    If cmdParms IsNot Nothing Then
                        For Each parm As SqlParameter In cmdParms
                            cmd.Parameters.Add(parm)
                        Next
                    End If
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Finally
            CloseUnlessInTransaction()
        End Try
    End Function
    Public Function GetDataByReader_ByWhere(ByVal cmdText As String, ByVal CmdWhere As String, ByVal cmdParms As SqlParameter()) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText + " Where " + EltaNex.EltaNex.ccc_co_query + " and " + CmdWhere + ""
                    cmd.CommandType = CommandType.Text
                    cmd.Transaction = JS_Ztxn
                    If cmdParms IsNot Nothing Then
                        For Each parm As SqlParameter In cmdParms
                            cmd.Parameters.Add(parm)
                        Next
                    End If
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Finally
            CloseUnlessInTransaction()
        End Try
    End Function
    ''' <summary>
    ''' Reads through the alternate connection string when none is open, and cmdParms may be
    ''' omitted. It never attaches JS_Ztxn and closes the shared connection unconditionally, so it
    ''' belongs outside a transaction.
    ''' </summary>
    Public Function GetDataByReader_Setting_Database(ByVal cmdText As String, Optional ByVal cmdParms As SqlParameter() = Nothing) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connection_EvraroSet_String)
                    JS_Zconn.Open()
                End If
                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    If cmdParms IsNot Nothing Then
                        For Each parm As SqlParameter In cmdParms
                            cmd.Parameters.Add(parm)
                        Next
                    End If

                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Finally
            If JS_Zconn IsNot Nothing Then

                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If

        End Try
    End Function

	''' <summary>
	''' Writes the pending changes of v_dt back to the database. cmdText must select from a single
	''' table and return its primary key or a unique column, because SqlCommandBuilder derives the
	''' INSERT, UPDATE and DELETE statements from it.
	''' </summary>
	Public Sub DataTableUpdate(ByVal cmdText As String, ByVal v_dt As DataTable)
		Try
			If JS_Zconn Is Nothing Then
				JS_Zconn = New SqlConnection(connectionString)
				JS_Zconn.Open()
			End If
			Using cmd As SqlCommand = JS_Zconn.CreateCommand()
				cmd.CommandText = cmdText
				cmd.CommandType = CommandType.Text
				cmd.Transaction = JS_Ztxn

				Using adp As New SqlDataAdapter(cmd)
					Using cb As New SqlCommandBuilder(adp)
						' Runs one generated statement for each added, modified or deleted row.
						' Each saved row is accepted and returns to Unchanged, so a second call
						' sends nothing. An UPDATE or DELETE that affects zero rows raises
						' DBConcurrencyException.
						adp.Update(v_dt)
					End Using
				End Using
			End Using

		Catch ex As Exception
			' Errors are shown to the user and not rethrown, so the caller cannot tell from the
			' call itself whether the save happened.
			MsgBox(ex.Message)
		Finally
			CloseUnlessInTransaction()
		End Try
	End Sub
	''' <summary>
	''' Same save as DataTableUpdate, but any exception is discarded without a message. Rows that
	''' were not saved keep their pending RowState in v_dt.
	''' </summary>
	Public Sub DataTableUpdate_Ac_Main(ByVal cmdText As String, ByVal v_dt As DataTable)
		Try
			If JS_Zconn Is Nothing Then
				JS_Zconn = New SqlConnection(connectionString)
				JS_Zconn.Open()
			End If
			Using cmd As SqlCommand = JS_Zconn.CreateCommand()
				cmd.CommandText = cmdText
				cmd.CommandType = CommandType.Text
				cmd.Transaction = JS_Ztxn

				Using adp As New SqlDataAdapter(cmd)
					Using cb As New SqlCommandBuilder(adp)
						adp.Update(v_dt)
					End Using
				End Using
			End Using

		Catch ex As Exception

		Finally
			CloseUnlessInTransaction()
		End Try
	End Sub

	''' <summary>
	''' Like DataTableUpdate, but it saves the table named P_Table inside v_dtSet. That name must
	''' match the one used when filling, for example the P_Table given to FillDataSet, or the
	''' adapter throws.
	''' </summary>
	Public Sub DataSetUpdate(ByVal cmdText As String, ByVal v_dtSet As DataSet, ByVal P_Table As String)
		Try

			If JS_Zconn Is Nothing Then
				JS_Zconn = New SqlConnection(connectionString)
				JS_Zconn.Open()
			End If

			Using cmd As SqlCommand = JS_Zconn.CreateCommand()
				cmd.CommandText = cmdText
				cmd.CommandType = CommandType.Text
				cmd.Transaction = JS_Ztxn

				Using adp As New SqlDataAdapter(cmd)
					Using cb As New SqlCommandBuilder(adp)
						adp.Update(v_dtSet, P_Table)
					End Using
				End Using
			End Using

		Catch ex As Exception
			MsgBox(ex.Message)
		Finally
			CloseUnlessInTransaction()
		End Try
	End Sub

    ''' <summary>
    ''' Saves a DataSet table through the alternate connection string when no connection is open. It
    ''' still attaches JS_Ztxn, so inside a transaction it runs on the connection the transaction
    ''' already holds.
    ''' </summary>
    Public Sub DataSetUpdate_Stp_Setting_DataBase(ByVal cmdText As String, ByVal v_dtSet As DataSet, ByVal P_Table As String)
    Try
      If JS_Zconn Is Nothing Then
        JS_Zconn = New SqlConnection(connection_EvraroSet_String)
        JS_Zconn.Open()
      End If
      Using cmd As SqlCommand = JS_Zconn.CreateCommand()
        cmd.CommandText = cmdText
        cmd.CommandType = CommandType.Text
        cmd.Transaction = JS_Ztxn
        Using adp As New SqlDataAdapter(cmd)
          Using cb As New SqlCommandBuilder(adp)
            adp.Update(v_dtSet, P_Table)
          End Using
        End Using
      End Using

    Catch ex As Exception
      MsgBox(ex.Message)
    Finally
      CloseUnlessInTransaction()
    End Try
    End Sub

	''' <summary>
	''' Runs a text command and returns the affected row count, which SqlClient reports as -1 for
	''' statements other than INSERT, UPDATE and DELETE. Any exception becomes a return value of 0,
	''' the same value as a statement that matched no rows.
	''' </summary>
	Public Function ExecuteNonQuery(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As Integer
		Try

			If JS_Zconn Is Nothing Then
				JS_Zconn = New SqlConnection(connectionString)
				JS_Zconn.Open()
			End If

			Using cmd As SqlCommand = JS_Zconn.CreateCommand()
				cmd.CommandText = cmdText
				cmd.CommandType = CommandType.Text
				cmd.Transaction = JS_Ztxn

				If cmdParms IsNot Nothing Then
					For Each parm As SqlParameter In cmdParms
						cmd.Parameters.Add(parm)
					Next
				End If
				Dim v_return As Integer
				v_return = cmd.ExecuteNonQuery()

				Return v_return

			End Using
		Catch ex As Exception
			Return 0
		Finally
			CloseUnlessInTransaction()
		End Try
	End Function

	''' <summary>
	''' Returns a two-element string array: element 0 is the affected row count and element 1 is the
	''' error text, empty on success. For example, three updated rows give {"3", ""} and a failing
	''' statement gives {"0", message}.
	''' </summary>
	Public Function ExecuteNonQuery_WithErrorMsg(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As String()
		Try

			If JS_Zconn Is Nothing Then
				JS_Zconn = New SqlConnection(connectionString)
				JS_Zconn.Open()
			End If

			Using cmd As SqlCommand = JS_Zconn.CreateCommand()
				cmd.CommandText = cmdText
				cmd.CommandType = CommandType.Text
				cmd.Transaction = JS_Ztxn

				If cmdParms IsNot Nothing Then
					For Each parm As SqlParameter In cmdParms
						cmd.Parameters.Add(parm)
					Next
				End If
				Dim v_return As Integer
				v_return = cmd.ExecuteNonQuery()

				' The Integer count becomes a String through implicit conversion, which depends on
				' Option Strict being off for this file.
				Return New String() {v_return, ""}

			End Using
		Catch ex As Exception
			Return New String() {0, ex.Message}
		Finally
			CloseUnlessInTransaction()
		End Try
	End Function

	''' <summary>
	''' Same contract as ExecuteNonQuery_WithErrorMsg, but a connection opened here uses the
	''' alternate connection string.
	''' </summary>
	Public Function ExecuteNonQuery_WithErrorMsg_Setting(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As String()
		Try

			If JS_Zconn Is Nothing Then
				JS_Zconn = New SqlConnection(connection_EvraroSet_String)
				JS_Zconn.Open()
			End If

			Using cmd As SqlCommand = JS_Zconn.CreateCommand()
				cmd.CommandText = cmdText
				cmd.CommandType = CommandType.Text
				cmd.Transaction = JS_Ztxn

				If cmdParms IsNot Nothing Then
					For Each parm As SqlParameter In cmdParms
						cmd.Parameters.Add(parm)
					Next
				End If
				Dim v_return As Integer
				v_return = cmd.ExecuteNonQuery()

				Return New String() {v_return, ""}

			End Using
		Catch ex As Exception
			Return New String() {0, ex.Message}
		Finally
			CloseUnlessInTransaction()
		End Try
	End Function

    ''' <summary>
    ''' Returns the affected row count. On failure it shows the message and leaves the Catch without
    ''' a Return, so the function yields Integer's default value, 0.
    ''' </summary>
    Public Function ExecuteNonQuery_Setting(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As Integer
    Try

      If JS_Zconn Is Nothing Then
        JS_Zconn = New SqlConnection(connection_EvraroSet_String)
        JS_Zconn.Open()
      End If

      Using cmd As SqlCommand = JS_Zconn.CreateCommand()
        cmd.CommandText = cmdText
        cmd.CommandType = CommandType.Text
        cmd.Transaction = JS_Ztxn

        If cmdParms IsNot Nothing Then
          For Each parm As SqlParameter In cmdParms
            cmd.Parameters.Add(parm)
          Next
        End If
        Dim v_return As Integer
        v_return = cmd.ExecuteNonQuery()

        Return v_return

      End Using
        Catch ex As Exception
          MsgBox(ex.Message)
    Finally
      CloseUnlessInTransaction()
        End Try
    End Function

    ''' <summary>
    ''' Calls the stored procedure named by cmdText and returns the first column of the first row.
    ''' The result is Nothing when no rows come back and DBNull.Value when that value is SQL NULL.
    ''' Exceptions are not caught here.
    ''' </summary>
    Public Function ExecuteScalar(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As Object
        Try

            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connectionString)
                JS_Zconn.Open()
            End If

            Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                cmd.CommandText = cmdText
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Transaction = JS_Ztxn

                If cmdParms IsNot Nothing Then
                    For Each parm As SqlParameter In cmdParms
                        cmd.Parameters.Add(parm)
                    Next
                End If

                Dim v_return As Object
                v_return = cmd.ExecuteScalar()
                Return v_return
            End Using
        Finally
            CloseUnlessInTransaction()
        End Try

    End Function

    ''' <summary>
    ''' Setting JS_Zconn to Nothing after closing it is what makes the next method open a new
    ''' connection instead of using a closed one.
    ''' </summary>
    Public Sub CloseConnection()
        If JS_Zconn IsNot Nothing Then
            JS_Zconn.Close()
            JS_Zconn = Nothing
        End If
    End Sub

    ' An open transaction keeps the shared connection it runs on until it is committed or rolled
    ' back; a finished one has no connection left.
    Private Sub CloseUnlessInTransaction()
        ' CommitTransaction leaves JS_Ztxn assigned. This Connection check is what lets calls made
        ' after a commit close their connection again.
        If JS_Ztxn Is Nothing OrElse JS_Ztxn.Connection Is Nothing Then CloseConnection()
    End Sub

    ''' <summary>
    ''' Starts a local transaction on the shared connection, opening it with the main connection
    ''' string if needed. Until commit or rollback, methods using CloseUnlessInTransaction keep
    ''' JS_Zconn open and attach JS_Ztxn, so they join this transaction. A second call while one is
    ''' pending fails, because SqlConnection does not support parallel transactions.
    ''' </summary>
    Public Sub BeginTransaction()
        If JS_Zconn Is Nothing Then
            JS_Zconn = New SqlConnection(connectionString)
            JS_Zconn.Open()
        End If
        JS_Ztxn = JS_Zconn.BeginTransaction()
    End Sub

    ''' <summary>
    ''' Commits, then closes and clears the connection in every case, including when the commit
    ''' throws; the exception is passed on to the caller. JS_Ztxn must have been set first, or the
    ''' call fails before anything is committed.
    ''' </summary>
    Public Sub CommitTransaction()
        Try
            JS_Ztxn.Commit()
        Catch ex As Exception
            Throw ex
        Finally
            CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Can be called with or without a pending transaction. The Finally clears JS_Ztxn and the
    ''' connection even if Rollback throws, so the object returns to the no-transaction state.
    ''' </summary>
    Public Sub RollbackTransaction()
        Try
            If JS_Ztxn IsNot Nothing Then
                JS_Ztxn.Rollback()
            End If
        Finally
            JS_Ztxn = Nothing
            CloseConnection()
        End Try
    End Sub


    ''' <summary>
    ''' Returns an empty DataTable carrying the columns of tableName. The condition 1 = 0 matches no
    ''' row, but DataTable.Load still builds the columns from the reader's schema. tableName is
    ''' spliced into the SQL as written.
    ''' </summary>
    Public Function GetSchema(ByVal tableName As String) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Dim cmdText As String = "select * from " + tableName + " where 1 = 0"

                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            ' This group of query builders closes and clears the shared connection on every exit.
            ' They also never attach JS_Ztxn, so they belong outside a transaction.
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' keyValue is placed into the SQL as written, so the caller supplies any quotes. For example,
    ''' keyField "Id" with keyValue "5" ends the query with "and Id =  5", while a text key has to
    ''' be passed as "'A1'".
    ''' </summary>
    Public Function GetRecordsByKeyValue(ByVal tableName As String, ByVal keyField As String, ByVal keyValue As String) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If
                Dim cmdText As String = "select * from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + " and " + keyField + " =  " + keyValue + "" 'For Loading all of field 
                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' tablequery is a bare condition appended after ccc_co_query and " and ", for example "Active
    ''' = 1".
    ''' </summary>
    Public Function GetRecordsByQuery(ByVal tableName As String, ByVal tablequery As String) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If
                Dim cmdText As String = "select * from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + " and " + tablequery 'For Loading all of field 
                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The message box appears first and the exception is then rethrown, so the caller sees
            ' both a dialog and the exception.
            MsgBox("GetRecordsByQuery " + ex.Message.ToString)
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Selects tableColumn from tableName ordered by tableOrder, through the alternate connection
    ''' string when no connection is open. No ccc_co_query condition is added.
    ''' </summary>
    Public Function GetRecordsByColumn_Stp_Setting_DataBase(ByVal tableName As String, ByVal tableColumn As String, ByVal tableOrder As String, Optional ByVal tablequery As String = "NULL") As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connection_EvraroSet_String)
                    JS_Zconn.Open()
                End If

                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    ' The string "NULL", not Nothing, marks "no condition". For example,
                    ' tableColumn "Code, Name", tableName "T" and tableOrder "Code" give "select
                    ' Code, Name from T order by Code". tablequery "Active = 1" inserts " where
                    ' Active = 1" before the order by.
                    If tablequery = "NULL" Then
                        cmd.CommandText = "select " + tableColumn + " from " + tableName + " order by " + tableOrder
                    Else
                        cmd.CommandText = "select " + tableColumn + " from " + tableName + " where " + tablequery + " order by " + tableOrder
                    End If
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox("GetRecordsByQuery " + ex.Message.ToString)
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same query shape as GetRecordsByColumn_Stp_Setting_DataBase, but a connection opened here
    ''' uses the main connection string.
    ''' </summary>
    Public Function GetRecordsByColumn_Without_CoPath(ByVal tableName As String, ByVal tableColumn As String, ByVal tableOrder As String, Optional ByVal tablequery As String = "NULL") As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    If tablequery = "NULL" Then
                        cmd.CommandText = "select " + tableColumn + " from " + tableName + " order by " + tableOrder
                    Else
                        cmd.CommandText = "select " + tableColumn + " from " + tableName + " where " + tablequery + " order by " + tableOrder
                    End If
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox("GetRecordsByQuery " + ex.Message.ToString)
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
    Public Function XGetRecordsByColumn_Without_CoPath(ByVal P_Table As String, ByVal cmdParms As String) As DataTable
        Try
            ' The shared connection is opened before the DataTable is created, and the Finally
            ' below closes and clears it on every exit.
            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connectionString)
                JS_Zconn.Open()
            End If
            Using dt As New DataTable
                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.Parameters.Add(cmdParms)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Like GetRecordsByColumn_Without_CoPath, but ccc_co_query is always the first condition. With
    ''' the default "NULL" it is the only condition; otherwise tablequery is joined after " and ".
    ''' </summary>
    Public Function GetRecordsByColumn(ByVal tableName As String, ByVal tableColumn As String, ByVal tableOrder As String, Optional ByVal tablequery As String = "NULL") As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    If tablequery = "NULL" Then
                        cmd.CommandText = "select " + tableColumn + " from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + " order by " + tableOrder
                    Else
                        cmd.CommandText = "select " + tableColumn + " from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + " and " + tablequery + " order by " + tableOrder
                    End If
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox("GetRecordsByQuery " + ex.Message.ToString)
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads every column of every row of tableName that satisfies ccc_co_query.
    ''' </summary>
    Public Function GetAllRecords(ByVal tableName As String) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Dim cmdText As String = "select * from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + "" 'For Loading all of field 
                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the largest primaryKeyField value among rows matching ccc_co_query, or 0 when none
    ''' match.
    ''' </summary>
    Public Function GetMaxID(ByVal tableName As String, ByVal primaryKeyField As String) As Integer
        Try
            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connectionString)
                JS_Zconn.Open()
            End If

            Dim maxID As Integer = 0

            Dim cmdText As String = "select max(" + primaryKeyField + ") from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + ""
            Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                cmd.CommandText = cmdText
                cmd.CommandType = CommandType.Text
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    If reader.Read Then
                        ' MAX over no rows returns one row holding SQL NULL, whose ToString is
                        ' empty, so that case maps to 0. For example, keys 4, 9 and 17 give 17. A
                        ' maximum beyond the Integer range makes Convert.ToInt32 throw
                        ' OverflowException, which is rethrown.
                        If reader(0).ToString = String.Empty Then
                            maxID = 0
                        Else
                            maxID = Convert.ToInt32(reader.GetValue(0))
                        End If
                    End If
                    Return maxID
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Takes the maximum of primaryKeyField read as a number, with values that ISNUMERIC rejects
    ''' counting as 0. For example, "7", "A12" and "15" give 15, and all-non-numeric values give 0.
    ''' tableQuery is a further condition after ccc_co_query.
    ''' </summary>
    Public Function GetMaxID_ByQuery(ByVal tableName As String, ByVal primaryKeyField As String, ByVal tableQuery As String) As Integer
        Try
            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connectionString)
                JS_Zconn.Open()
            End If

            Dim maxID As Integer = 0

            Dim cmdText As String = "select max(CASE WHEN ISNUMERIC(" + primaryKeyField + ")= 1 THEN CAST(" + primaryKeyField + " AS decimal) ELSE 0 END) as P_MaxNo from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + " and " + tableQuery + ""
            Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                cmd.CommandText = cmdText
                cmd.CommandType = CommandType.Text
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    If reader.Read Then
                        If reader(0).ToString = String.Empty Then
                            maxID = 0
                        Else
                            ' The value arrives as a decimal, and Convert.ToInt32 rounds it to the
                            ' nearest integer with halves going to the even neighbour. For
                            ' example, 12.5 becomes 12 and 13.5 becomes 14.
                            maxID = Convert.ToInt32(reader.GetValue(0))
                        End If
                    End If
                    Return maxID
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' compareValueSet is the full parenthesised list, trimmed and placed after "in". For example,
    ''' operandField "Id" with " (1,2,3) " ends the query with "and Id in  (1,2,3)". Text values
    ''' must carry their own quotes.
    ''' </summary>
    Public Function GetRecordsByInClause(ByVal tableName As String, ByVal operandField As String, ByVal compareValueSet As String) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If

                Dim cmdText As String = "select * from " + tableName + " where " + EltaNex.EltaNex.ccc_co_query + " and " + operandField + " in  " + compareValueSet.Trim() + "" 'For Loading all of field 
                Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Counts rows matching ccc_co_query whose primaryKeyField is not NULL, since COUNT of a column
    ''' skips NULLs. Passing "*" as primaryKeyField counts all matching rows.
    ''' </summary>
    Public Function GetCountID(ByVal tableName As String, ByVal primaryKeyField As String) As Integer
        Try
            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connectionString)
                JS_Zconn.Open()
            End If

            Dim CountID As Integer = 0

            Dim cmdText As String = "select count(" + primaryKeyField + ") from " + tableName + " Where " + EltaNex.EltaNex.ccc_co_query + ""
            Using cmd As SqlCommand = JS_Zconn.CreateCommand()
                cmd.CommandText = cmdText
                cmd.CommandType = CommandType.Text
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    If reader.Read Then
                        ' COUNT always returns a number, 0 when no rows match, so the empty-string
                        ' branch does not change the result.
                        If reader(0).ToString = String.Empty Then
                            CountID = 0
                        Else
                            CountID = Convert.ToInt32(reader.GetValue(0))
                        End If
                    End If
                    Return CountID
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
End Class
