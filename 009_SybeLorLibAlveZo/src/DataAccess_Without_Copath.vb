Imports System.Data.SqlClient

''' <summary>
''' Uses the same shared-connection pattern as DataAccess_NewCompany, but takes a ready-made
''' connection string. It adds key lookups, parameterised reads, a maximum-number query and a write
''' that can join a transaction.
''' </summary>
Public Class DataAccess_Without_Copath
    ''' <summary>
    ''' Read once, when the instance is constructed.
    ''' </summary>
    Public connectionString As String = EltaNex.EltaNex.All_sSQL_Strg
    Public JS_Zconn As SqlConnection = Nothing
    ''' <summary>
    ''' Only ExecuteNonQuery_Without_CoPath attaches this transaction to its command. The read
    ''' methods run without it.
    ''' </summary>
    Public JS_Ztxn As SqlTransaction = Nothing

    Public Property Transaction() As SqlTransaction
        Get
            Return JS_Ztxn
        End Get
        Set(ByVal Value As SqlTransaction)
            JS_Ztxn = Value
        End Set
    End Property

#Region "CloseConnection"
    Public Sub CloseConnection()
        If JS_Zconn IsNot Nothing Then

            JS_Zconn.Close()
            JS_Zconn = Nothing
        End If
    End Sub
#End Region

#Region "Transaction Open Close"
#Region "Begin"
    ''' <summary>
    ''' Reuses a connection left open by ExecuteNonQuery_Without_CoPath, or opens a new one. It then
    ''' starts the transaction that later writes pick up through JS_Ztxn.
    ''' </summary>
    Public Sub BeginTransaction()
        If JS_Zconn Is Nothing Then
            JS_Zconn = New SqlConnection(connectionString)
            JS_Zconn.Open()
        End If
        JS_Ztxn = JS_Zconn.BeginTransaction
    End Sub
#End Region

#Region "Commit Transaction"
    ''' <summary>
    ''' The Finally block closes the connection even when Commit throws, so the next call opens a
    ''' fresh connection.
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
#End Region

#Region "Rollback Transaction"
    ''' <summary>
    ''' Leaves the connection open, so follow this with CloseConnection to release it.
    ''' </summary>
    Public Sub RollbackTransaction()
        If JS_Ztxn IsNot Nothing Then
            JS_Ztxn.Rollback()
        End If
    End Sub
#End Region
#End Region

#Region "Get Records By Key Value"
    ''' <summary>
    ''' keyValue is placed after the equals sign without quotes, so text keys must arrive already
    ''' quoted. Example: ("ACC", "AC_CODE", "12") runs select * from ACC where AC_CODE =  12, while
    ''' a keyValue of 'X' including its quotes compares against the text X.
    ''' </summary>
    Public Function GetRecordsByKeyValue_Without_CoPath(ByVal tableName As String, ByVal keyField As String, ByVal keyValue As String) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If
                Using cmd As SqlCommand = JS_Zconn.CreateCommand
                    cmd.CommandText = "select * from " & tableName & " where " & keyField & " =  " & keyValue & ""
                    cmd.CommandType = Data.CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            ' Closes the shared connection on every exit, so calling this between BeginTransaction
            ' and CommitTransaction closes the connection the transaction needs.
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
#End Region

#Region "Get Records By Column"
    ''' <summary>
    ''' Runs any SQL text with optional parameters and loads every returned row. With no Catch
    ''' block, exceptions reach the caller unchanged once the connection is closed.
    ''' </summary>
    Public Function GetDataByReader_Without_CoPath(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If
                Using cmd As SqlCommand = JS_Zconn.CreateCommand
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    If cmdParms IsNot Nothing Then
                        For Each parm As SqlParameter In cmdParms
                            cmd.Parameters.Add(parm)
                        Next
                    End If
                    ' DataTable.Load takes the schema from the reader, so column names and types
                    ' follow the SELECT list.
                    Using reader As SqlDataReader = cmd.ExecuteReader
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
#End Region

#Region "Get Records By Table Column"
    ''' <summary>
    ''' Builds the same text as GetRecordsByColumn_NewCompany: "NULL" (the default) drops the WHERE
    ''' clause, and any other tablequery is inserted as the condition.
    ''' </summary>
    Public Function GetRecordsByColumn_Without_CoPath(ByVal tableName As String, ByVal tableColumn As String, ByVal tableOrder As String, Optional ByVal tablequery As String = "NULL") As DataTable
        Try
            Using dt As New DataTable
                If JS_Zconn Is Nothing Then
                    JS_Zconn = New SqlConnection(connectionString)
                    JS_Zconn.Open()
                End If
                Using cmd As SqlCommand = JS_Zconn.CreateCommand
                    If tablequery = "NULL" Then
                        cmd.CommandText = "select " & tableColumn & " from " & tableName & " order by " & tableOrder
                    Else
                        cmd.CommandText = "select " & tableColumn & " from " & tableName & " where " & tablequery & " order by " & tableOrder
                    End If
                    cmd.CommandType = Data.CommandType.Text
                    Using reader As SqlDataReader = cmd.ExecuteReader
                        dt.Load(reader)
                        Return dt
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox("GetRecordsByQuery " & ex.Message.ToString())
            Throw ex
        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
#End Region

#Region "Get Max ID  Records Query Condition Wise"
    ''' <summary>
    ''' Returns the largest numeric value of primaryKeyField among rows matching tableQuery,
    ''' counting non-numeric values as 0. Example: values '3', '12' and 'A7' give max(3, 12, 0) =
    ''' 12. tableQuery must hold a condition, because the WHERE keyword is always written.
    ''' </summary>
    Public Function GetMaxID_ByQuery_Without_CoPath(ByVal tableName As String, ByVal primaryKeyField As String, ByVal tableQuery As String) As Integer
        Try
            If JS_Zconn Is Nothing Then
                JS_Zconn = New SqlConnection(connectionString)
                JS_Zconn.Open()
            End If
            Using cmd As SqlCommand = JS_Zconn.CreateCommand
                ' The CASE stops CAST from failing on non-numeric text. ISNUMERIC decides which
                ' values get cast.
                cmd.CommandText = "select max(CASE WHEN ISNUMERIC(" & primaryKeyField & ")= 1 THEN CAST(" & primaryKeyField & " AS decimal) ELSE 0 END) as P_MaxNo from " & tableName & " where " & tableQuery & ""
                cmd.CommandType = Data.CommandType.Text
                Using reader As SqlDataReader = cmd.ExecuteReader
                    Dim maxID As Integer = 0
                    ' MAX over no rows still returns one row, holding NULL. DBNull.ToString gives
                    ' an empty string, which maps to 0, so an empty or fully filtered table yields
                    ' 0.
                    If reader.Read Then
                        Dim value As String = reader.Item(0).ToString()
                        If value = String.Empty Then
                            maxID = 0
                        Else
                            ' Convert.ToInt32 throws OverflowException if the maximum is outside
                            ' the Int32 range.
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
#End Region

#Region "Insert / Update / Delete"
    ''' <summary>
    ''' The only method that leaves the connection open and attaches JS_Ztxn, so several calls after
    ''' BeginTransaction share one transaction until it is committed or rolled back. Without
    ''' BeginTransaction each statement commits on its own. Returns the row count reported by
    ''' ExecuteNonQuery.
    ''' </summary>
    Public Function ExecuteNonQuery_Without_CoPath(ByVal cmdText As String, ByVal cmdParms As SqlParameter()) As Integer
        If JS_Zconn Is Nothing Then
            JS_Zconn = New SqlConnection(connectionString)
            JS_Zconn.Open()
        End If
        Using cmd As SqlCommand = JS_Zconn.CreateCommand
            cmd.CommandText = cmdText
            cmd.CommandType = CommandType.Text
            cmd.Transaction = JS_Ztxn
            If cmdParms IsNot Nothing Then
                For Each parm As SqlParameter In cmdParms
                    cmd.Parameters.Add(parm)
                Next
            End If
            Dim val As Integer = cmd.ExecuteNonQuery()
            Return val
        End Using
    End Function
#End Region
End Class
