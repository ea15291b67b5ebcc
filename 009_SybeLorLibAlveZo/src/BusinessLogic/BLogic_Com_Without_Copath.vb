' Wraps DataAccess_Without_Copath with business checks written as plain SQL that adds no company
' condition of its own: fetching a maximum ID or column data, testing whether a value already
' exists before an insert or edit, and deleting rows by a caller-supplied condition. Each public
' method builds or forwards a SQL string to the one data-access object made in the constructor,
' then turns the result into a Boolean, a count or a table. The duplicate check and the deletes
' report their outcome through MsgBox, so callers see a message box rather than an error.
Imports SybeLor.LibAlveZo.DataAccess
Imports SybeLor.LibAlveZo.Objects
Namespace BusinessLogic
    Public Class BLogic_Com_Without_Copath

        ''' <summary>
        ''' Single data-access object created in the constructor and used by every method in the
        ''' class.
        ''' </summary>
        Private Obj_DataAccess_Without_Copath As DataAccess_Without_Copath
        Public Sub New()
            Obj_DataAccess_Without_Copath = New DataAccess_Without_Copath
        End Sub
        Public Function GetLastRecord_Without_Copath_Query(ByVal P_Table, ByVal P_Column, ByVal P_Query) As Integer
            ' Assigning Nothing to the Integer result first makes it 0, and the data-access result
            ' then replaces it.
            GetLastRecord_Without_Copath_Query = Nothing
            GetLastRecord_Without_Copath_Query = Obj_DataAccess_Without_Copath.GetMaxID_ByQuery_Without_CoPath(P_Table, P_Column, P_Query)
        End Function
        Public Function GetData_ByColumn_Without_CoPath(ByVal P_Table, ByVal P_Column, ByVal P_Order, ByVal P_Query) As DataTable
            GetData_ByColumn_Without_CoPath = New DataTable
            GetData_ByColumn_Without_CoPath = Obj_DataAccess_Without_Copath.GetRecordsByColumn_Without_CoPath(P_Table, P_Column, P_Order, P_Query)
        End Function
        ''' <summary>
        ''' Returns True when P_TextValue is not yet present in P_Column of P_Table, and False with
        ''' a message when it is. P_Mode 1 checks for any match, as for a new record. Any other mode
        ''' also excludes P_DupTextValue, the record's current value, so an edit that keeps its own
        ''' value passes. P_Query "NULL" means no extra filter, and any filter is applied only when
        ''' P_Type is not "NUMERIC".
        ''' </summary>
        Public Function SearchID_Without_Copath_One_Column(ByVal P_Table As String, ByVal P_Column As String, ByVal P_Mode As Integer, ByVal P_TextValue As String, ByVal P_DupTextValue As String, Optional ByVal P_Query As String = "NULL", Optional ByVal P_Type As String = "NUMERIC") As Boolean

            '*** Its Used to Check ID Are Good in Case of No Company
            If P_TextValue.ToString.Trim = "" Then
                ' Blank or whitespace-only text is treated as invalid, not as unused, so the
                ' method returns False without querying.
                MsgBox(LibAlveZo.Utils.JS_Validation.MSG_NULLVALUE)
                SearchID_Without_Copath_One_Column = False
                Exit Function
            End If
            Dim Vr_Count As Integer
            Dim dt_Id_Count As New DataTable
            If P_Mode = 1 Then
                If P_Type = "NUMERIC" Then
                    ' Numeric text goes in unquoted when it parses, e.g. "5" gives where col = 5.
                    ' Other text falls back to a quoted literal through ToSqlNumber.
                    dt_Id_Count = Obj_DataAccess_Without_Copath.GetDataByReader_Without_CoPath("select " & P_Column & "  from " & P_Table & " Where " & P_Column & " = " & ToSqlNumber(P_TextValue) & "", Nothing)
                Else
                    If P_Query = "NULL" Then
                        ' Text is quoted with embedded single quotes doubled, e.g. O'Neil becomes
                        ' 'O''Neil'.
                        dt_Id_Count = Obj_DataAccess_Without_Copath.GetDataByReader_Without_CoPath("select " & P_Column & " from " & P_Table & " Where " & P_Column & " = '" & Replace(P_TextValue, "'", "''") & "'", Nothing)
                    Else
                        ' P_Query is inserted as raw SQL before the match, so it must be a
                        ' complete condition.
                        dt_Id_Count = Obj_DataAccess_Without_Copath.GetDataByReader_Without_CoPath("select " & P_Column & " from " & P_Table & " Where " & P_Query & " and " & P_Column & " = '" & Replace(P_TextValue, "'", "''") & "'", Nothing)
                    End If
                End If
            Else
                If P_Type = "NUMERIC" Then
                    ' Example: value "5" with old value "3" gives where col = 5 and col <> 3, so a
                    ' stored 5 is a duplicate. Editing a record from 5 to 5 gives col = 5 and col
                    ' <> 5, which finds no row and passes.
                    dt_Id_Count = Obj_DataAccess_Without_Copath.GetDataByReader_Without_CoPath("select " & P_Column & " from " & P_Table & " Where " & P_Column & " = " & ToSqlNumber(P_TextValue) & " and " & P_Column & " <> " & ToSqlNumber(P_DupTextValue) & "", Nothing)
                Else
                    If P_Query = "NULL" Then
                        dt_Id_Count = Obj_DataAccess_Without_Copath.GetDataByReader_Without_CoPath("select " & P_Column & " from " & P_Table & " Where " & P_Column & " = '" & Replace(P_TextValue, "'", "''") & "' and " & P_Column & " <> '" & Replace(P_DupTextValue, "'", "''") & "'", Nothing)
                    Else
                        dt_Id_Count = Obj_DataAccess_Without_Copath.GetDataByReader_Without_CoPath("select " & P_Column & " from " & P_Table & " Where " & P_Query & " and " & P_Column & " = '" & Replace(P_TextValue, "'", "''") & "' and " & P_Column & " <> '" & Replace(P_DupTextValue, "'", "''") & "'", Nothing)
                    End If
                End If
            End If
            ' Only the row count matters, and one or more rows means the value is taken.
            Vr_Count = dt_Id_Count.Rows.Count
            dt_Id_Count = Nothing
            If Vr_Count <> 0 Then
                MsgBox(LibAlveZo.Utils.JS_Validation.MSG_DUPLICATEVALUE)
                Return False
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Formats a value for a numeric comparison. Text that parses as a Decimal under invariant
        ''' culture is written back in invariant form; sign, decimal point and exponent are allowed,
        ''' thousands separators are not. For example, " 1e3 " gives 1000 and "12.50" gives 12.50.
        ''' Anything else, such as "12,5", is returned as a quoted string literal with its quotes
        ''' escaped.
        ''' </summary>
        Private Shared Function ToSqlNumber(ByVal P_Value As String) As String
            Dim Vr_Number As Decimal
            If P_Value IsNot Nothing AndAlso Decimal.TryParse(P_Value.Trim, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Vr_Number) Then
                Return Vr_Number.ToString(System.Globalization.CultureInfo.InvariantCulture)
            End If
            Return "'" & Replace(P_Value, "'", "''") & "'"
        End Function
        ''' <summary>
        ''' Deletes the rows of P_Table matching the raw condition P_Query and returns the value
        ''' from ExecuteNonQuery_Without_CoPath. When P_DisplayMsg is True, zero shows the not-done
        ''' message and any other value shows the done message.
        ''' </summary>
        Public Function DelData_Without_CoPath(ByVal P_Table As String, ByVal P_Query As String, Optional ByVal P_DisplayMsg As Boolean = True) As Integer
            DelData_Without_CoPath = Nothing
            DelData_Without_CoPath = Obj_DataAccess_Without_Copath.ExecuteNonQuery_Without_CoPath("Delete from " & P_Table & " where " & P_Query & "", Nothing)
            'Delete Record From Master Table
            If DelData_Without_CoPath = 0 Then
                If P_DisplayMsg = True Then
                    MsgBox(LibAlveZo.Utils.JS_Validation.MSG_DELETE_NOTDONE)
                End If
            Else
                If P_DisplayMsg = True Then
                    MsgBox(LibAlveZo.Utils.JS_Validation.MSG_DELETE_DONE)
                End If
            End If
        End Function
        ''' <summary>
        ''' Performs the same delete and messages as DelData_Without_CoPath. P_DisplayMsg defaults
        ''' to True, so messages appear unless the caller passes False.
        ''' </summary>
        Public Function DelData_Without_CoPath_And_NoMsg(ByVal P_Table As String, ByVal P_Query As String, Optional ByVal P_DisplayMsg As Boolean = True) As Integer
            DelData_Without_CoPath_And_NoMsg = Nothing
            DelData_Without_CoPath_And_NoMsg = Obj_DataAccess_Without_Copath.ExecuteNonQuery_Without_CoPath("Delete from " & P_Table & " where " & P_Query & "", Nothing)
            'Delete Record From Master Table
            If DelData_Without_CoPath_And_NoMsg = 0 Then
                If P_DisplayMsg = True Then
                    MsgBox(LibAlveZo.Utils.JS_Validation.MSG_DELETE_NOTDONE)
                End If
            Else
                If P_DisplayMsg = True Then
                    MsgBox(LibAlveZo.Utils.JS_Validation.MSG_DELETE_DONE)
                End If
            End If
        End Function

    End Class
End Namespace
