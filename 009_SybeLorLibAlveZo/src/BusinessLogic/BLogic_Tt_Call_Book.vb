' Reads one call-book entry into an Obj_TT_Call_Book, saves one back, and deletes one by entry
' number. GetDataObj runs whatever table and query the caller passes and maps only the first row.
' SaveDataObj fills a DataRow, either the existing row or a new one built from the table schema.
' It then passes the DataTable to SaveFinal_ROLL, which writes it in its own SQL transaction.
' SaveFinal_ROLL relies on the row states that SaveDataObj leaves behind (Added or Modified), so
' it must receive the table that SaveDataObj prepared. Both transactional methods open their own
' connection from EltaNex.EltaNex.All_sSQL_Strg.
Imports System.Data
Imports EltaNex
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
    Public Class BLogic_Tt_Call_Book
        ''' <summary>
        ''' Used by GetDataObj. SaveDataObj declares a local of the same name, which hides this
        ''' field inside that method.
        ''' </summary>
        Dim Obj_DataAccess As New DataAccess

        Private Shared ReadOnly TABLE_NAME As String = "TT_CALL_BOOK"

        ''' <summary>
        ''' Method to get Obj_TT_Call_Book object based on primary key
        ''' </summary>
        ''' <param name="P_Table"></param>
        ''' <param name="P_Query"></param>
        ''' <returns>Return Obj_TT_Call_Book</returns>
        ''' <remarks>If record found, the values are set to the Obj_TT_Call_Book object properties. 
        ''' Otherwise, NULL is returned.</remarks>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_TT_Call_Book

            Dim objData As DataTable = New DataTable
            objData = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim objAddress As Obj_TT_Call_Book = New Obj_TT_Call_Book
            ' Only the first row is read, and zero rows returns Nothing. Val turns blank or
            ' non-numeric text into 0.
            If objData.Rows.Count > 0 Then
                'if the data is available then set the data to the Address object
                objAddress.T_ENT_NO = (Val(objData.Rows(0)("ent_no").ToString))
                objAddress.T_CO_PATH = objData.Rows(0)("co_path").ToString
                objAddress.T_TR_CODE = (Val(objData.Rows(0)("tr_code").ToString))
                objAddress.T_SRAL_NO = (Val(objData.Rows(0)("sral_no").ToString))
                objAddress.T_AC_CODE = (Val(objData.Rows(0)("ac_code").ToString))
                objAddress.T_ENT_DATE = objData.Rows(0)("ent_date").ToString
                objAddress.T_NEW_REGULAR = objData.Rows(0)("new_regular").ToString
                objAddress.T_REMARK = objData.Rows(0)("remark").ToString
                objAddress.T_C_V = objData.Rows(0)("c_v").ToString
                objAddress.T_ATTEND_BY_CD = (Val(objData.Rows(0)("attend_by_cd").ToString))
                objAddress.T_ATTEND_NXT_CD = (Val(objData.Rows(0)("attend_nxt_cd").ToString))
                objAddress.T_NEXT_DATE = objData.Rows(0)("next_date").ToString
                objAddress.T_STATUS = objData.Rows(0)("status").ToString

                ' These name columns are never written by SaveDataObj, so the caller's query must
                ' return them, usually through joins. A column missing from the result makes the
                ' DataRow indexer throw.
                objAddress.T_AC_NAME = objData.Rows(0)("p_name").ToString
                objAddress.T_ST_NAME = objData.Rows(0)("st_name").ToString
                objAddress.T_ATTEND_BY_NAME = objData.Rows(0)("attend_by_name").ToString
                objAddress.T_ATTEND_NXT_NAME = objData.Rows(0)("attend_nxt_name").ToString
            Else
                'set nothing to the Address object
                objAddress = Nothing
            End If

            Return objAddress

        End Function

        ''' <summary>
        ''' Method to Update or Insert table TT_CALL_BOOK with values got from TT_CALL_BOOK
        ''' </summary>
        ''' <param name="objAddress"></param>
        ''' <returns>Returns 1 for success and 0 for failure and -1 for invalid operation
        ''' Note : For invalid operation, Update operation is done when the address ID is not found 
        ''' in the database</returns>
        ''' <remarks></remarks>
        Public Function SaveDataObj(ByVal objAddress As Obj_TT_Call_Book, ByVal P_BtnClick As Integer) As Integer
            Dim retval As Integer
            Dim dt As DataTable = Nothing
            Dim address As DataRow
            Dim Obj_DataAccess As DataAccess = Nothing
            Obj_DataAccess = New DataAccess()

            Dim P_EntNo As Integer = 0
            Try
                ' A nonzero ENT_NO means edit mode. If no row has that number, the method returns
                ' -1 before anything is written. Zero means add mode, which starts from an empty
                ' schema row.
                If objAddress.T_ENT_NO <> 0 Then
                    'Check whether the ENT_NO exists in the database
                    dt = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        retval = -1
                        Return retval
                    Else
                        address = dt.Rows(0)
                    End If
                Else
                    'Adding Mode - get the table schema
                    dt = Obj_DataAccess.GetSchema(TABLE_NAME)
                    address = dt.NewRow()
                End If
                'Set data to the row
                address("CO_PATH") = ccc_co_path
                ' In add mode this writes 0, which is replaced below once the next number is
                ' known.
                address("ENT_NO") = (objAddress.T_ENT_NO)
                address("TR_CODE") = (objAddress.T_TR_CODE)
                address("AC_CODE") = (objAddress.T_AC_CODE)
                address("SRAL_NO") = (objAddress.T_SRAL_NO)
                address("ENT_DATE") = (objAddress.T_ENT_DATE)
                address("NEW_REGULAR") = (objAddress.T_NEW_REGULAR)
                address("REMARK") = (objAddress.T_REMARK)
                address("C_V") = (objAddress.T_C_V)
                address("ATTEND_BY_CD") = (objAddress.T_ATTEND_BY_CD)
                address("ATTEND_NXT_CD") = (objAddress.T_ATTEND_NXT_CD)
                address("NEXT_DATE") = (objAddress.T_NEXT_DATE)
                address("STATUS") = (objAddress.T_STATUS)

                ' The new number is the current maximum plus one, so a maximum of 57 gives 58.
                ' Until a successful save, objAddress.T_ENT_NO holds the maximum (57), not the new
                ' number. Only new rows are added to the table; in edit mode the fetched row is
                ' changed in place and so is marked Modified.
                If objAddress.T_ENT_NO = 0 Then
                    'Get the maximum EntNo
                    objAddress.T_ENT_NO = Obj_DataAccess.GetMaxID(TABLE_NAME, "ENT_NO")
                    address("ENT_NO") = (objAddress.T_ENT_NO) + 1
                    dt.Rows.Add(address)
                End If
                ' P_EntNo is read before the database write so it can be handed back afterwards.
                ' The string is converted implicitly to Integer.
                P_EntNo = address("ent_no").ToString()
            Catch ex As Exception
                ' Errors while preparing the row show a message and return 0 before any database
                ' call is made.
                MsgBox(ex.Message)
                Return 0
            End Try

            '---------------
            Dim HasErrorInTransaction As Boolean = False
            ' HasErrorInTransaction is passed ByRef and becomes True only when the update inside
            ' SaveFinal_ROLL fails and is rolled back.
            SaveFinal_ROLL(dt, P_EntNo, P_BtnClick, HasErrorInTransaction)
            If HasErrorInTransaction = False Then
                retval = 1
                ' Copies the saved entry number back to the caller's object, so after an insert it
                ' holds the new key.
                objAddress.T_ENT_NO = P_EntNo
            Else
                retval = 0
            End If

            Return retval
        End Function
        ''' <summary>
        ''' Opens a connection and begins a transaction, then lets a data adapter push the given
        ''' DataTable's changed rows to TT_CALL_BOOK. It commits on success. On failure it rolls
        ''' back, sets p_HasError and shows the message instead of throwing.
        ''' </summary>
        Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)
            Dim all_sSQL_Strg As String
            all_sSQL_Strg = EltaNex.EltaNex.All_sSQL_Strg
            '-------------------
            Dim SqlConn As New SqlClient.SqlConnection(all_sSQL_Strg)
            Dim DmtAdp As New SqlClient.SqlDataAdapter
            Dim CB As New SqlClient.SqlCommandBuilder
            Dim sSQL As String = ""
            '---
            Dim CommandSQL As SqlClient.SqlCommand
            Dim DbTrans As SqlClient.SqlTransaction
            '----
            CommandSQL = SqlConn.CreateCommand
            '-----
            'Open Connection
            SqlConn.Open()
            'BEGIN TRANSACTION
            DbTrans = SqlConn.BeginTransaction
            Try
                '-------
                Try
                    ' SqlClient requires a command on a connection with an open transaction to be
                    ' enlisted in it, or executing it throws.
                    CommandSQL.Transaction = DbTrans
                    '------
                    CommandSQL.CommandType = CommandType.Text
                    CommandSQL.CommandText = "select * from " & TABLE_NAME & ""
                    DmtAdp = New SqlClient.SqlDataAdapter(CommandSQL)
                    ' The command builder derives the INSERT and UPDATE statements from this
                    ' select's schema, and takes the connection and transaction from it. Updates
                    ' need the table to have a primary key.
                    CB = New SqlClient.SqlCommandBuilder(DmtAdp)
                    ' Only rows whose RowState is Added, Modified or Deleted are sent to the
                    ' database, so the new row from SaveDataObj becomes an INSERT and an edited
                    ' row becomes an UPDATE.
                    DmtAdp.Update(P_Dt_Main_Table)
                    '--
                    DbTrans.Commit()
                Catch ex As Exception
                    DbTrans.Rollback()
                    p_HasError = True
                    MsgBox(ex.Message)
                End Try
            Finally
                '
                If SqlConn IsNot Nothing Then
                    ' Runs on both success and failure, so the connection is never left open after
                    ' the method returns.
                    SqlConn.Close()
                    SqlConn = Nothing
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Deletes the entry with this number within the current company filter, inside its own
        ''' transaction. It returns 1 after commit and 0 after a rollback. The affected row count is
        ''' ignored, so a number that matches no row still returns 1.
        ''' </summary>
        Public Function DataDelete_ROLL(ByVal P_EntNo As Object) As Integer
            Dim all_sSQL_Strg As String
            all_sSQL_Strg = EltaNex.EltaNex.All_sSQL_Strg
            '-------------------
            Dim SqlConn As New SqlClient.SqlConnection(all_sSQL_Strg)
            Dim DmtAdp As New SqlClient.SqlDataAdapter
            Dim CB As New SqlClient.SqlCommandBuilder
            Dim sSQL As String = ""
            '---
            Dim CommandSQL As SqlClient.SqlCommand
            Dim DbTrans As SqlClient.SqlTransaction
            '----
            CommandSQL = SqlConn.CreateCommand
            '-----
            'Open Connection
            SqlConn.Open()
            'BEGIN TRANSACTION
            DbTrans = SqlConn.BeginTransaction
            Try
                '---------
                Try
                    CommandSQL.Transaction = DbTrans
                    '------
                    'Master
                    CommandSQL.CommandText = "delete from " & TABLE_NAME & "     where " & ccc_co_query & " and ent_no=@ent_no"
                    ' The entry number is sent as a parameter, while the company condition is
                    ' concatenated as text from ccc_co_query.
                    CommandSQL.Parameters.AddWithValue("@ent_no", P_EntNo)
                    CommandSQL.ExecuteNonQuery()
                    '--------
                    DbTrans.Commit()
                    '
                    Return (1)
                    '
                Catch ex As Exception
                    DbTrans.Rollback()
                    Return (0)
                End Try
            Finally
                ' Runs after the Return value is set, closing the connection on both outcomes.
                If SqlConn IsNot Nothing Then
                    SqlConn.Close()
                    SqlConn = Nothing
                End If
            End Try
        End Function
    End Class
End Namespace
