Imports System.Data.SqlClient

''' <summary>
''' Points EltaNex at the SQL Server stand-in that test.sh starts on this machine (port EVRARO_SQL_PORT), as the
''' program's start would, and chooses a company of the caller's own so that test classes do not see each other's rows.
''' </summary>
Public Module Db
    Public ReadOnly Property Server As String = "127.0.0.1," & If(Environment.GetEnvironmentVariable("EVRARO_SQL_PORT"), "14330")

    Public Function ConnectionString(catalog As String) As String
        Return "Data Source=" & Server & ";Initial Catalog=" & catalog & ";User ID=evraro;Password=evraro"
    End Function

    ''' <summary>Sets the connections and chooses the company (made on first use) through Co_Set_Field.</summary>
    Public Sub UseCompany(coPath As String)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        EltaNex.EltaNex.All_Server_Nm = Server
        EltaNex.EltaNex.All_User_Id = "evraro"
        EltaNex.EltaNex.All_User_Pass = "evraro"
        EltaNex.EltaNex.All_sSQL_Strg = ConnectionString("evraro")
        EltaNex.EltaNex.All1_sSQL_strg = ConnectionString("evraro_set")
        EltaNex.EltaNex.Evraro_cn = New SqlConnection(EltaNex.EltaNex.All_sSQL_Strg)
        EltaNex.EltaNex.JS_Set_cn = New SqlConnection(EltaNex.EltaNex.All1_sSQL_strg)
        Using cn As New SqlConnection(EltaNex.EltaNex.All_sSQL_Strg)
            cn.Open()
            If Scalar(cn, "SELECT COUNT(*) FROM J_COMPANY WHERE CO_PATH = @p0", coPath) = 0 Then
                Execute(cn, "INSERT INTO J_COMPANY (CO_CODE, CO_PATH, CO_NAME, FROM_DATE, TO_DATE) VALUES (@p0, @p1, @p2, @p3, @p4)",
                        Scalar(cn, "SELECT ISNULL(MAX(CO_CODE), 0) + 1 FROM J_COMPANY"), coPath, coPath & " TEXTILES",
                        New Date(2024, 4, 1), New Date(2025, 3, 31))
            End If
        End Using
        EltaNex.EltaNex.ccc_co_path = coPath
        EltaNex.EltaNex.Co_Set_Field()
    End Sub

    ''' <summary>Runs one statement with its values as parameters @p0, @p1, ... on the main database.</summary>
    Public Function Execute(sql As String, ParamArray values As Object()) As Integer
        Using cn As New SqlConnection(EltaNex.EltaNex.All_sSQL_Strg)
            cn.Open()
            Return Execute(cn, sql, values)
        End Using
    End Function

    ''' <summary>The first column of the first row of a query on the main database, with parameters @p0, @p1, ...</summary>
    Public Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using cn As New SqlConnection(EltaNex.EltaNex.All_sSQL_Strg)
            cn.Open()
            Return Scalar(cn, sql, values)
        End Using
    End Function

    Private Function Command(cn As SqlConnection, sql As String, values As Object()) As SqlCommand
        Dim cmd As New SqlCommand(sql, cn)
        For i = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    Private Function Execute(cn As SqlConnection, sql As String, ParamArray values As Object()) As Integer
        Return Command(cn, sql, values).ExecuteNonQuery()
    End Function

    Private Function Scalar(cn As SqlConnection, sql As String, ParamArray values As Object()) As Object
        Return Command(cn, sql, values).ExecuteScalar()
    End Function
End Module
