Imports System.Data.SqlClient

''' <summary>
''' Keeps one shared SqlConnection and SqlTransaction in public fields. Each method opens a
''' connection only when JS_Zconn is Nothing and otherwise reuses the one already there.
''' </summary>
Public Class DataAccess_NewCompany
    ''' <summary>
    ''' This field initializer runs when the object is constructed, so the string captures the
    ''' EltaNex user, password and server values at that moment. Later changes to those values do
    ''' not reach an existing instance.
    ''' </summary>
    Public connectionString As String =
        "Persist Security Info=False;UID=" & EltaNex.EltaNex.All_User_Id & ";Password=" & EltaNex.EltaNex.All_User_Pass &
        ";Initial Catalog=evraro_nw_comp;Data Source=" & EltaNex.EltaNex.All_Server_Nm & ";"
    Public JS_Zconn As SqlConnection = Nothing
    ''' <summary>
    ''' BeginTransaction sets this field. Commit and rollback leave it pointing at the finished
    ''' transaction.
    ''' </summary>
    Public JS_Ztxn As SqlTransaction = Nothing

    ''' <summary>
    ''' Lets a caller read the current transaction or hand in one of its own.
    ''' </summary>
    Public Property Transaction() As SqlTransaction
        Get
            Return JS_Ztxn
        End Get
        Set(ByVal Value As SqlTransaction)
            JS_Ztxn = Value
        End Set
    End Property

#Region "CloseConnection"
    ''' <summary>
    ''' Closing the connection and setting the field to Nothing lets the next method create and open
    ''' a fresh connection. A second call does nothing.
    ''' </summary>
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
    ''' Opens the shared connection if needed and starts a transaction on it. SqlConnection allows
    ''' only one pending transaction at a time, so calling this again before commit or rollback
    ''' fails.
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
    ''' The Finally block closes the connection whether or not Commit succeeds, so each transaction
    ''' needs a new BeginTransaction. If no transaction was begun, JS_Ztxn is Nothing and a
    ''' NullReferenceException is rethrown after the close.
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
    ''' Does nothing when there is no transaction. Unlike CommitTransaction, it leaves the
    ''' connection open, so callers release it with CloseConnection.
    ''' </summary>
    Public Sub RollbackTransaction()
        If JS_Ztxn IsNot Nothing Then
            JS_Ztxn.Rollback()
        End If
    End Sub
#End Region
#End Region

#Region "Get Records By Table Column"
    ''' <summary>
    ''' The string "NULL" marks "no filter": with the default, the WHERE clause is left out.
    ''' Example: ("T", "A,B", "A", "B &gt; 5") runs select A,B from T where B &gt; 5 order by A. All
    ''' four arguments go into the SQL text as given.
    ''' </summary>
    Public Function GetRecordsByColumn_NewCompany(ByVal tableName As String, ByVal tableColumn As String, ByVal tableOrder As String, Optional ByVal tablequery As String = "NULL") As DataTable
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
            ' Shows the message in a box and still rethrows, so the caller gets the exception as
            ' well.
            MsgBox("GetRecordsByQuery " & ex.Message.ToString())
            Throw ex
        Finally
            ' Closes the shared connection even on success, so calling this between
            ' BeginTransaction and CommitTransaction closes the connection that the transaction
            ' runs on.
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Runs cmdText with the parameters added in array order (a Nothing array means no parameters)
    ''' and fills the result into the table named P_Table.
    ''' </summary>
    Public Sub FillDataSet_NewCompany(ByVal v_ds As DataSet, ByVal P_Table As String, ByVal cmdText As String, ByVal cmdParms As SqlParameter())
        Try
            If v_ds Is Nothing Then
                v_ds = New DataSet()
            End If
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
                Using da As New SqlDataAdapter(cmd)
                    cmd.ExecuteNonQuery()
                    da.Fill(v_ds, P_Table)
                End Using
            End Using

        Finally
            If JS_Zconn IsNot Nothing Then
                JS_Zconn.Close()
                JS_Zconn = Nothing
            End If
        End Try
    End Sub
End Class
