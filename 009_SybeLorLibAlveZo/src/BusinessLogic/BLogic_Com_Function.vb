Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports SybeLor.LibAlveZo.Utils
Imports SybeLor.LibAlveZo.BusinessLogic
Imports EltaNex
Imports SybeLor.LibAlveZo.Database.WinSoftADO

Namespace BusinessLogic
''' <summary>
''' Wraps one DataAccess instance with helpers that build SQL text from table, column and filter
''' strings, run it, and return the rows as DataTables or DataSets or bind them to Windows Forms
''' controls. The combo and list fillers bind DataSource, DisplayMember and ValueMember only when
''' rows come back. The SearchID methods treat any matching row as "already used", return False and
''' either show a message box or hand the text back through a ByRef argument. GetOs_Amt_ForBook and
''' Get_Closing_Balance add up the rows of UNION ALL queries, and most WHERE clauses begin with
''' ccc_co_query. GetDataSet and GetDataSet_Setting skip DataAccess: they open their own connection
''' and overwrite the shared cmd, da, ds and success fields, so those fields describe only the
''' latest such call.
''' </summary>
Public Class BLogic_Com_Function
    ''' <summary>
    ''' Created once in the constructor and shared by every method except GetDataSet and
    ''' GetDataSet_Setting.
    ''' </summary>
    Private Obj_DataAccess As DataAccess
    ''' <summary>
    ''' cmd, da and ds are written only by GetDataSet and GetDataSet_Setting, and each call replaces
    ''' the objects left by the previous one.
    ''' </summary>
    Private cmd As SqlCommand
    Private da As SqlDataAdapter
    Private ds As DataSet
    ''' <summary>
    ''' Set to True after a fill completes and to False when GetDataSet or GetDataSet_Setting
    ''' catches an exception. No other method changes it, so read it right after one of those two
    ''' calls.
    ''' </summary>
    Public success As Boolean
    Sub New()
        Obj_DataAccess = New DataAccess
    End Sub
    ''' <summary>
    ''' The untyped parameters are late bound, so P_Cbo can be any control that exposes DataSource,
    ''' DisplayMember and ValueMember at run time. The column list is "code,name" and rows are
    ''' ordered by the name column. For example, P_Code "ac_code" and P_Name "ac_name" request
    ''' "ac_code,ac_name" ordered by ac_name. Both branches hand GetRecordsByColumn the same text,
    ''' because the literal "NULL" is passed exactly when P_Query equals "NULL".
    ''' </summary>
    Public Sub FillCbo(ByRef P_Cbo, ByVal P_Table, ByVal P_Code, ByVal P_Name, Optional ByVal P_Query = "NULL")
        Dim DT_FillCbo As New DataTable
        If P_Query = "NULL" Then
            DT_FillCbo = Obj_DataAccess.GetRecordsByColumn(P_Table, "" & P_Code & "," & P_Name & "", P_Name, "NULL")
        Else
            DT_FillCbo = Obj_DataAccess.GetRecordsByColumn(P_Table, "" & P_Code & "," & P_Name & "", P_Name, P_Query)
        End If
        ' On an empty result the control is left untouched, so it keeps whatever list it was bound
        ' to before.
        If DT_FillCbo.Rows.Count > 0 Then
            P_Cbo.DataSource = DT_FillCbo
            P_Cbo.DisplayMember = P_Name
            P_Cbo.ValueMember = P_Code
        End If
    End Sub
    ''' <summary>
    ''' Same as FillCbo, except that rows are ordered by P_Order instead of the display column, so a
    ''' list can show names while being sorted by code or by any other column.
    ''' </summary>
    Public Sub FillCbo_OrderBy(ByRef P_Cbo, ByVal P_Table, ByVal P_Code, ByVal P_Name, ByVal P_Order, Optional ByVal P_Query = "NULL")
        Dim DT_FillCbo As New DataTable
        If P_Query = "NULL" Then
            DT_FillCbo = Obj_DataAccess.GetRecordsByColumn(P_Table, "" & P_Code & "," & P_Name & "", P_Order, "NULL")
        Else
            DT_FillCbo = Obj_DataAccess.GetRecordsByColumn(P_Table, "" & P_Code & "," & P_Name & "", P_Order, P_Query)
        End If
        If DT_FillCbo.Rows.Count > 0 Then
            P_Cbo.DataSource = DT_FillCbo
            P_Cbo.DisplayMember = P_Name
            P_Cbo.ValueMember = P_Code
        End If
    End Sub

    ''' <summary>
    ''' Same binding as FillCbo, but rows come from GetRecordsByColumn_Without_CoPath instead of
    ''' GetRecordsByColumn.
    ''' </summary>
    Public Sub FillCbo_Without_CoPath(ByRef P_Cbo, ByVal P_Table, ByVal P_Code, ByVal P_Name, Optional ByVal P_Query = "NULL")
        Dim DT_FillCbo_CoPath As New DataTable
        If P_Query = "NULL" Then
            DT_FillCbo_CoPath = Obj_DataAccess.GetRecordsByColumn_Without_CoPath(P_Table, "" & P_Code & "," & P_Name & "", P_Name, "NULL")
        Else
            DT_FillCbo_CoPath = Obj_DataAccess.GetRecordsByColumn_Without_CoPath(P_Table, "" & P_Code & "," & P_Name & "", P_Name, P_Query)
        End If
        If DT_FillCbo_CoPath.Rows.Count > 0 Then
            P_Cbo.DataSource = DT_FillCbo_CoPath
            P_Cbo.DisplayMember = P_Name
            P_Cbo.ValueMember = P_Code
        End If
    End Sub
    ''' <summary>
    ''' Prefixes "Top 200 " to the column list, so at most 200 rows are loaded. For example, codes
    ''' "it_code" and "it_name" become "Top 200 it_code,it_name". Binding is late bound, so the
    ''' control passed in must expose DataSource, DisplayMember and ValueMember at run time.
    ''' </summary>
    Public Sub Fill_ListView(ByRef P_ListView, ByVal P_Table, ByVal P_Code, ByVal P_Name, ByVal TP_Order_By, Optional ByVal P_Query = "NULL")
        Dim DT_FillListView As New DataTable
        If P_Query = "NULL" Then
            DT_FillListView = Obj_DataAccess.GetRecordsByColumn(P_Table, "Top 200 " & P_Code & "," & P_Name & "", TP_Order_By, "NULL")
        Else
            DT_FillListView = Obj_DataAccess.GetRecordsByColumn(P_Table, "Top 200 " & P_Code & "," & P_Name & "", TP_Order_By, P_Query)
        End If
        If DT_FillListView.Rows.Count > 0 Then
            P_ListView.DataSource = DT_FillListView
            P_ListView.DisplayMember = P_Name
            P_ListView.ValueMember = P_Code
        End If
    End Sub
    ''' <summary>
    ''' Loads at most 40 rows through the Without_CoPath variant and binds them the same way
    ''' Fill_ListView does.
    ''' </summary>
    Public Sub Fill_ListView_Without_CoPath(ByRef P_ListView, ByVal P_Table, ByVal P_Code, ByVal P_Name, ByVal TP_Order_By, Optional ByVal P_Query = "NULL")
        Dim DT_FillListView_With_CoPath As New DataTable
        If P_Query = "NULL" Then
            DT_FillListView_With_CoPath = Obj_DataAccess.GetRecordsByColumn_Without_CoPath(P_Table, "Top 40 " & P_Code & "," & P_Name & "", TP_Order_By, "NULL")
        Else
            DT_FillListView_With_CoPath = Obj_DataAccess.GetRecordsByColumn_Without_CoPath(P_Table, "Top 40 " & P_Code & "," & P_Name & "", TP_Order_By, P_Query)
        End If
        If DT_FillListView_With_CoPath.Rows.Count > 0 Then
            P_ListView.DataSource = DT_FillListView_With_CoPath
            P_ListView.DisplayMember = P_Name
            P_ListView.ValueMember = P_Code
        End If
    End Sub
    ''' <summary>
    ''' Runs the stored procedure P_Sp_name with P_cmdParms and binds the result to the grid. The
    ''' procedure must return at least four columns, because Columns(3) is sized directly and a
    ''' narrower result throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Fill_GridView(ByRef P_DataGridView As DataGridView, ByVal P_Sp_name As String, ByVal P_Column_All As String, ByVal P_Column1 As String, ByVal P_Column2 As String, ByVal P_Order As String, ByVal P_cmdParms() As System.Data.SqlClient.SqlParameter, Optional ByVal P_Column3 As String = "NULL", Optional ByVal P_Column4 As String = "NULL")
        Dim DT_Sp_name As New DataTable
        DT_Sp_name = Obj_DataAccess.GetDataByReader_SP_Parameters(P_Sp_name, P_cmdParms)

        ' DataGridTest refers to the same DataTable returned by the call above; no copy is made.
        Dim DataGridTest As New DataTable
        DataGridTest = DT_Sp_name

        ' Clearing DataSource first makes the grid drop the columns it generated for the previous
        ' table before it generates columns for the new one.
        P_DataGridView.DataSource = Nothing
        P_DataGridView.DataSource = DataGridTest

        P_DataGridView.Columns(0).Width = 30
        P_DataGridView.Columns(1).Width = 250
        P_DataGridView.Columns(2).Width = 300
        P_DataGridView.Columns(3).Width = 100

        ' Only the first column stays editable; every other column is made read-only.
        For Each c As DataGridViewColumn In P_DataGridView.Columns
            If c.Index <> 0 Then
                c.ReadOnly = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Pass-through to GetRecordsByQuery; P_Query is handed on unchanged.
    ''' </summary>
    Public Function GetData(ByVal P_Table, ByVal P_Query) As DataTable
        Dim DT_GetData As New DataTable
        DT_GetData = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Return DT_GetData
    End Function
    ''' <summary>
    ''' Pass-through to the Stp_Setting_DataBase variant of GetRecordsByColumn, with the column
    ''' list, order and filter supplied by the caller.
    ''' </summary>
    Public Function GetData_ByColumn_Stp_Setting_DataBase(ByVal P_Table, ByVal P_Column, ByVal P_Order, ByVal P_Query) As DataTable
        Dim DT_GetData_ByColumn As New DataTable
        DT_GetData_ByColumn = Obj_DataAccess.GetRecordsByColumn_Stp_Setting_DataBase(P_Table, P_Column, P_Order, P_Query)
        Return DT_GetData_ByColumn
    End Function
    ''' <summary>
    ''' Builds "select * from  &lt;table&gt; where &lt;P_String&gt;", so P_String must be a complete
    ''' condition. For example, table "mst_x" with "id = 5" gives "select * from  mst_x where id =
    ''' 5". The DataSet is filled by FillDataSet_Evraro_Setting, with P_Table also passed to it.
    ''' </summary>
    Public Function GetData_ByDataSet_Stp_Setting_DataBase(ByVal P_Table, ByVal P_String) As DataSet
        Dim DS_GetData_ByDataSet_Stp_Setting_DataBase As New DataSet
        Obj_DataAccess.FillDataSet_Evraro_Setting(DS_GetData_ByDataSet_Stp_Setting_DataBase, P_Table, "select * from  " & P_Table & " where " & P_String & "", Nothing)
        Return DS_GetData_ByDataSet_Stp_Setting_DataBase
    End Function
    ''' <summary>
    ''' Pass-through to GetRecordsByColumn_Without_CoPath.
    ''' </summary>
    Public Function GetData_ByColumn_Without_CoPath(ByVal P_Table, ByVal P_Column, ByVal P_Order, ByVal P_Query) As DataTable
        Dim DT_GetData_ByColumn As New DataTable
        DT_GetData_ByColumn = Obj_DataAccess.GetRecordsByColumn_Without_CoPath(P_Table, P_Column, P_Order, P_Query)
        Return DT_GetData_ByColumn
    End Function
    ''' <summary>
    ''' Pass-through to GetRecordsByColumn, with the same argument order as the fill helpers: table,
    ''' columns, order, filter.
    ''' </summary>
    Public Function GetData_ByColumn(ByVal P_Table, ByVal P_Column, ByVal P_Order, ByVal P_Query) As DataTable
        Dim DT_GetData_ByColumn As New DataTable
        DT_GetData_ByColumn = Obj_DataAccess.GetRecordsByColumn(P_Table, P_Column, P_Order, P_Query)
        Return DT_GetData_ByColumn
    End Function
    ''' <summary>
    ''' Builds a confirmation text from two heading and value pairs. For example, ("Bill", 12,
    ''' "Party", "ABC") gives "Confirm Delete Bill : 12 [  Party : ABC  ] ". Each argument has
    ''' ToString called on it, so passing Nothing throws NullReferenceException.
    ''' </summary>
    Public Function GetDeleteMsg(ByVal P_1Hd, ByVal P_1No, ByVal P_2Hd, ByVal P_2No) As String
        Dim TP_DeleteMess As String
        TP_DeleteMess = "Confirm Delete " & P_1Hd.ToString & " : " & P_1No.ToString & " [  " & P_2Hd.ToString & " : " & P_2No.ToString & "  ] "
        Return TP_DeleteMess
    End Function
    ''' <summary>
    ''' Deletes rows that match both ccc_co_query and P_Query and returns the count reported by
    ''' ExecuteNonQuery. The "not done" message appears whenever that count is zero, regardless of
    ''' P_DisplayMsg. P_DisplayMsg only suppresses the success message.
    ''' </summary>
    Public Function DelData(ByVal P_Table As String, ByVal P_Query As String, Optional ByVal P_DisplayMsg As Boolean = True) As Integer
        ' New Integer simply yields 0; the explicit reset on the next line has the same effect.
        Dim Therows As New Integer
        Therows = 0
        Therows = Obj_DataAccess.ExecuteNonQuery("Delete from " & P_Table & " where " & ccc_co_query & " and " & P_Query & "", Nothing)
        If Therows = 0 Then
            MsgBox(JS_Validation.MSG_DELETE_NOTDONE)
        Else
            If P_DisplayMsg = True Then
                MsgBox(JS_Validation.MSG_DELETE_DONE)
            End If
        End If
        Return Therows
    End Function

    ''' <summary>
    ''' Pass-through to DataAccess.GetSchema for the named table.
    ''' </summary>
    Public Function Get_Schema_Table(ByVal P_Table As String) As DataTable
        Dim DT_GetData_ByColumn As New DataTable
        DT_GetData_ByColumn = Obj_DataAccess.GetSchema(P_Table)
        Return DT_GetData_ByColumn
    End Function
    ''' <summary>
    ''' Gives DataTableUpdate a select over the whole table together with the edited DataTable; how
    ''' the changes are written back is decided inside DataTableUpdate.
    ''' </summary>
    Public Sub Set_DataTable_Update(ByVal P_Table As String, ByVal P_DataTable As DataTable)
        Obj_DataAccess.DataTableUpdate("Select * from " & P_Table, P_DataTable)
    End Sub
    ''' <summary>
    ''' Same as Set_DataTable_Update, but goes through DataTableUpdate_Ac_Main.
    ''' </summary>
    Public Sub Set_DataTable_Update_Ac_Main(ByVal P_Table As String, ByVal P_DataTable As DataTable)
        Obj_DataAccess.DataTableUpdate_Ac_Main("Select * from " & P_Table, P_DataTable)
    End Sub
    ''' <summary>
    ''' Passes the table name twice: once inside the select text and once as a separate argument to
    ''' DataSetUpdate.
    ''' </summary>
    Public Sub Set_DataSet_Update(ByVal P_Table As String, ByVal P_DataSet As DataSet)
        Obj_DataAccess.DataSetUpdate("Select * from " & P_Table, P_DataSet, P_Table)
    End Sub
    ''' <summary>
    ''' Same as Set_DataSet_Update, but goes through the Stp_Setting_DataBase variant.
    ''' </summary>
    Public Sub Set_DataSet_Update_Stp_Setting_DataBase(ByVal P_Table As String, ByVal P_DataSet As DataSet)
        Obj_DataAccess.DataSetUpdate_Stp_Setting_DataBase("Select * from " & P_Table, P_DataSet, P_Table)
    End Sub

    ''' <summary>
    ''' Runs DROP TABLE on P_Table. A message is shown only when the reported count is non-zero and
    ''' P_DisplayMsg is True; the zero branch is empty, so nothing is shown in that case.
    ''' </summary>
    Public Function Drop_Table(ByVal P_Table As String, Optional ByVal P_DisplayMsg As Boolean = False) As Integer
        Dim Therows As New Integer
        Therows = 0
        Therows = Obj_DataAccess.ExecuteNonQuery("Drop Table " & P_Table & "", Nothing)
        If Therows = 0 Then
        Else
            If P_DisplayMsg = True Then
                MsgBox(JS_Validation.MSG_DELETE_DONE)
            End If
        End If
        Return Therows
    End Function
    ''' <summary>
    ''' Same statement as Drop_Table, but never shows a message and simply returns the count.
    ''' </summary>
    Public Function Drop_TableQuery(ByVal P_Table As String) As Integer
        Dim Therows As New Integer
        Therows = 0
        Therows = Obj_DataAccess.ExecuteNonQuery("Drop Table " & P_Table & "", Nothing)
        Return Therows
    End Function

    ''' <summary>
    ''' Returns the ExecuteScalar result converted with CInt. A Nothing result becomes 0, but a
    ''' DBNull.Value result makes CInt throw InvalidCastException.
    ''' </summary>
    Public Function Execute_Query_Parameter(ByVal P_Query As String, ByVal Para() As Object) As Integer
        Dim Therows As New Integer
        Therows = 0
        Therows = CInt(Obj_DataAccess.ExecuteScalar(P_Query, Para))
        Return Therows
    End Function

    ''' <summary>
    ''' Runs P_Query through ExecuteNonQuery with no parameters and returns the affected row count
    ''' as reported by DataAccess.
    ''' </summary>
    Public Function Execute_Query_Only(ByVal P_Query As String, Optional ByVal P_Nothing As String = "", Optional ByVal P_DisplayMsg As Boolean = True) As Integer
        Dim Therows As New Integer
        Therows = 0
        Therows = Obj_DataAccess.ExecuteNonQuery(P_Query, Nothing)
        Return Therows
    End Function
    ''' <summary>
    ''' Same as Execute_Query_Only, but through ExecuteNonQuery_Setting.
    ''' </summary>
    Public Function Execute_Query_Only_SettingDataBase(ByVal P_Query As String, Optional ByVal P_Nothing As String = "", Optional ByVal P_DisplayMsg As Boolean = True) As Integer
        Dim Therows As New Integer
        Therows = 0
        Therows = Obj_DataAccess.ExecuteNonQuery_Setting(P_Query, Nothing)
        Return Therows
    End Function
    ''' <summary>
    ''' Returns the string array produced by ExecuteNonQuery_WithErrorMsg_Setting as is; what each
    ''' element means is decided by that DataAccess method.
    ''' </summary>
    Public Function Execute_Query_Only_WithMsgError_SettingDataBase(ByVal P_Query As String, Optional ByVal P_Nothing As String = "", Optional ByVal P_DisplayMsg As Boolean = True) As String()
        Dim stringArray() As String
        stringArray = Obj_DataAccess.ExecuteNonQuery_WithErrorMsg_Setting(P_Query, Nothing)
        Return stringArray
    End Function

    ''' <summary>
    ''' Same as the Setting variant above, but through ExecuteNonQuery_WithErrorMsg.
    ''' </summary>
    Public Function Execute_Query_Only_WithMsgError(ByVal P_Query As String, Optional ByVal P_Nothing As String = "", Optional ByVal P_DisplayMsg As Boolean = True) As String()
        Dim stringArray() As String
        stringArray = Obj_DataAccess.ExecuteNonQuery_WithErrorMsg(P_Query, Nothing)
        Return stringArray
    End Function
    ''' <summary>
    ''' Returns the result of GetMaxID_ByQuery as an Integer; the variable is reset to 0 first only
    ''' as a default.
    ''' </summary>
    Public Function GetLastRecord_Query(ByVal P_Table, ByVal P_Column, ByVal P_Query) As Integer
        Dim DT_GetData As New Integer
        DT_GetData = 0
        DT_GetData = Obj_DataAccess.GetMaxID_ByQuery(P_Table, P_Column, P_Query)
        Return DT_GetData
    End Function
    ''' <summary>
    ''' Returns a one-row table whose column is named max_col. When no rows match, SQL MAX still
    ''' returns one row with a NULL value, so callers must check for DBNull before converting
    ''' max_col.
    ''' </summary>
    Public Function GetLastRecord(ByVal P_Table, ByVal P_Column) As DataTable
        Dim DT_GetData As New DataTable
        DT_GetData = Obj_DataAccess.GetDataByReader("select max(" & P_Column & ") as max_col from " & P_Table & " where " & ccc_co_query & "", Nothing)
        Return DT_GetData
    End Function
    ''' <summary>
    ''' Builds "select * from  &lt;table&gt; where &lt;P_String&gt;" and fills a new DataSet through
    ''' FillDataSet, passing P_Table alongside the query.
    ''' </summary>
    Public Function GetData_ByDataSet(ByVal P_Table, ByVal P_String) As DataSet
        Dim DS_GetData_ByColumn As New DataSet
        Obj_DataAccess.FillDataSet(DS_GetData_ByColumn, P_Table, "select * from  " & P_Table & " where " & P_String & "", Nothing)

        Return DS_GetData_ByColumn
    End Function

    ''' <summary>
    ''' Runs P_Query as written through GetDataByReader; P_Query must be a full statement.
    ''' </summary>
    Public Function GetData_ByExecuteNonQuery_WithOut_ByWhere(ByVal P_Table, ByVal P_Query) As DataTable
        Dim DT_GetData_ByColumn As New DataTable
        DT_GetData_ByColumn = Obj_DataAccess.GetDataByReader(P_Query, Nothing)

        Return DT_GetData_ByColumn
    End Function

    ''' <summary>
    ''' Passes the query and the WHERE text to GetDataByReader_ByWhere as separate arguments; that
    ''' method decides how they are combined.
    ''' </summary>
    Public Function GetData_ByExecuteNonQuery_ByWhere(ByVal P_Table, ByVal P_Query, ByVal P_Where) As DataTable
        Dim DT_GetData_ByColumn As New DataTable
        DT_GetData_ByColumn = Obj_DataAccess.GetDataByReader_ByWhere(P_Query, P_Where, Nothing)

        Return DT_GetData_ByColumn
    End Function

    ''' <summary>
    ''' Runs a full statement through GetDataByReader_Setting_Database and returns its rows.
    ''' </summary>
    Public Function GetData_ByExecuteNonQuery_Stp_Setting_DataBase_WithOut_ByWhere(ByVal P_Query) As DataTable
        Dim DT_GetData_ByColumn As New DataTable
        DT_GetData_ByColumn = Obj_DataAccess.GetDataByReader_Setting_Database(P_Query, Nothing)

        Return DT_GetData_ByColumn
    End Function
    ''' <summary>
    ''' Applies one settings row to a text box and its label. dispname becomes the label text, and a
    ''' yes_no value of "N" hides both controls. TabStop is cleared only when both smry_dtl and
    ''' STOP_TAB equal 1. CDbl on an empty or non-numeric value throws, so both columns must hold
    ''' numbers. Nothing is ever switched back on, so a reused control keeps any hidden or no-tab
    ''' state from earlier calls.
    ''' </summary>
    Public Sub Enable_Disable_TextBox(ByRef P_TextBox, ByRef P_Label, ByRef P_DataRow)
        P_Label.Text = P_DataRow.Item("dispname").ToString
        If P_DataRow.Item("yes_no").ToString.Trim = "N" Then
            P_TextBox.Visible = False
            P_Label.Visible = False
        End If
        If CDbl(P_DataRow.Item("smry_dtl").ToString.Trim) = 1 Then
            If CDbl(P_DataRow.Item("STOP_TAB").ToString.Trim) = 1 Then
                P_TextBox.TabStop = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets width, header and display order from a settings row; late binding converts the strings,
    ''' so a disp_width of "80" gives Width 80. A non-numeric value throws, and a disp_idx outside
    ''' the grid's column range makes the DataGridView throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Enable_Disable_DataGridView_Column(ByRef P_Column, ByRef P_DataRow)
        P_Column.Width() = P_DataRow.Item("disp_width").ToString
        P_Column.HeaderText() = P_DataRow.Item("dispname").ToString
        P_Column.DisplayIndex() = P_DataRow.Item("disp_idx").ToString

        If P_DataRow.Item("yes_no").ToString.Trim = "N" Then
            P_Column.Visible() = False
        End If
    End Sub
    ''' <summary>
    ''' Like Enable_Disable_DataGridView_Column, but it also renames the column from col_name and
    ''' sets its alignment.
    ''' </summary>
    Public Sub Set_DataGridView_Column_Enable_Disable(ByRef P_Column, ByRef P_DataRow)
        P_Column.Name() = P_DataRow.Item("col_name").ToString
        P_Column.Width() = P_DataRow.Item("disp_width").ToString
        P_Column.HeaderText() = P_DataRow.Item("dispname").ToString
        P_Column.DisplayIndex() = P_DataRow.Item("disp_idx").ToString

        ' The alignment test compares col_leftright without trimming, so only the exact value "R"
        ' aligns right and anything else, including "R ", aligns left.
        If P_DataRow.Item("col_leftright").ToString = "R" Then
            P_Column.DefaultCellStyle.Alignment() = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Else
            P_Column.DefaultCellStyle.Alignment() = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        End If

        If P_DataRow.Item("yes_no").ToString.Trim = "N" Then
            P_Column.Visible() = False
        End If

    End Sub
    ''' <summary>
    ''' Doubles embedded single quotes and wraps the value in quotes, so O'Brien becomes 'O''Brien'.
    ''' The SearchID methods use it for every compared value, so numeric columns are compared
    ''' against quoted text as well.
    ''' </summary>
    Private Function SqlString(ByVal P_Value As String) As String
        Return "'" & P_Value.Replace("'", "''") & "'"
    End Function
    ''' <summary>
    ''' Dim keys(1) gives indexes 0 and 1. Only index 0 is filled, with the column found by
    ''' P_Column, which can be a name or an index because Columns is late bound.
    ''' </summary>
    Public Sub Primary_Key_Set_To_DataTable(ByRef P_Data_Table, ByRef P_Column)
        Dim keys(1) As DataColumn
        keys(0) = P_Data_Table.Columns(P_Column)
        P_Data_Table.PrimaryKey = keys
    End Sub
    ''' <summary>
    ''' Returns True when P_TextValue is not yet used in P_Column and False when it is blank or
    ''' already present. Mode 1 counts every row with the value. Any other mode also excludes rows
    ''' holding P_PrvTextValue, so editing a record without changing its value passes: new = "A" and
    ''' prev = "A" give "= 'A' and &lt;&gt; 'A'", which matches no row.
    ''' </summary>
    Public Function SearchID_MultiColumn(ByVal P_Table As String, ByVal P_Mode As Integer, ByVal P_Column As String, ByVal P_TextValue As String, ByVal P_PrvTextValue As String, Optional ByVal P_Query As String = "NULL", Optional ByVal P_Msg As String = "YES", Optional ByVal P_GetSralNo As String = "NULL", Optional ByVal P_DisplayHeader As String = "NULL") As Boolean
        Dim i_Rowcount As New Integer
        Dim DT_SearchID As New DataTable
        If P_TextValue.ToString.Trim = "" Then
            If P_Msg = "YES" Then
                MsgBox(JS_Validation.MSG_NULLVALUE)
            End If
            Return False
        End If
        ' The same variable is reused as the select list, so later checks see the prefixed value.
        ' For example, P_Column "bill_no" and "sral_no" become "bill_no,sral_no", and column 1
        ' then holds sral_no.
        If P_GetSralNo <> "NULL" Then
            P_GetSralNo = P_Column & "," & P_GetSralNo
        End If
        i_Rowcount = 0
        Dim TP_DisplayValue As String = ""
        If P_Mode = 1 Then
            If P_Query = "NULL" Then
                ' With the default P_GetSralNo the statement is "select NULL from ...", which
                ' still returns one row per match, and that is all the count needs.
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetSralNo & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue), Nothing)
            Else
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetSralNo & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Query & "", Nothing)
            End If
        Else
            If P_Query = "NULL" Then
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetSralNo & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Column & " <> " & SqlString(P_PrvTextValue), Nothing)
            Else
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetSralNo & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Column & " <> " & SqlString(P_PrvTextValue) & " and " & P_Query & "", Nothing)
            End If
        End If
        i_Rowcount = DT_SearchID.Rows.Count
        ' When no row matches, Rows(0) throws; the empty Catch swallows it and TP_DisplayValue
        ' stays "".
        If P_GetSralNo <> "NULL" Then
            Try
                TP_DisplayValue = DT_SearchID.Rows(0)(1).ToString
            Catch ex As Exception

            End Try
        End If
        DT_SearchID = Nothing

        ' The integer row count is used as a condition, so any non-zero count counts as a
        ' duplicate.
        If i_Rowcount Then
            If P_Msg = "YES" Then
                MsgBox(JS_Validation.MSG_DUPLICATEVALUE & vbLf & vbLf & Space(8) & "At " & P_DisplayHeader & TP_DisplayValue)
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same contract as SearchID_MultiColumn for a single column. The NUMERIC and other P_Type
    ''' branches build identical text, since all of them quote the values through SqlString. Mode 1
    ''' checks every row; any other mode excludes rows equal to P_DupTextValue.
    ''' </summary>
    Public Function SearchID_One_Column(ByVal P_Table As String, ByVal P_Column As String, ByVal P_Mode As Integer, ByVal P_TextValue As String, ByVal P_DupTextValue As String, Optional ByVal P_Query As String = "NULL", Optional ByVal P_Type As String = "NUMERIC", Optional ByVal P_Msg As String = "YES", Optional ByVal P_GetColumn As String = "NULL", Optional ByVal P_DisplayHeader As String = "NULL") As Boolean
        Dim i_Rowcount As New Integer
        Dim DT_SearchID As New DataTable
        If P_TextValue.ToString.Trim = "" Then
            If P_Msg = "YES" Then
                MsgBox(JS_Validation.MSG_NULLVALUE)
            End If
            Return False
        End If
        ' P_GetColumn becomes P_Column when left at "NULL", so the select list is never the
        ' literal NULL here.
        If P_GetColumn = "NULL" Then
            P_GetColumn = P_Column
        End If
        i_Rowcount = 0
        Dim TP_DisplayValue As String = ""
        Dim TP_GetData As String
        TP_GetData = ""
        If P_Mode = 1 Then
            If P_Type = "NUMERIC" Then
                If P_Query = "NULL" Then
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue), Nothing)
                Else
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Query & "", Nothing)
                End If
            Else
                If P_Query = "NULL" Then
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue), Nothing)
                Else
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Query & "", Nothing)
                End If
            End If
        Else
            If P_Type = "NUMERIC" Then
                If P_Query = "NULL" Then
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Column & " <> " & SqlString(P_DupTextValue), Nothing)
                Else
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Column & " <> " & SqlString(P_DupTextValue) & " and " & P_Query & "", Nothing)
                End If
            Else
                If P_Query = "NULL" Then
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Column & " <> " & SqlString(P_DupTextValue), Nothing)
                Else
                    DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_GetColumn & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column & " = " & SqlString(P_TextValue) & " and " & P_Column & " <> " & SqlString(P_DupTextValue) & " and " & P_Query & "", Nothing)
                End If
            End If
        End If
        i_Rowcount = DT_SearchID.Rows.Count
        ' Because of the substitution above, this test always passes. Reading column 1 succeeds
        ' only when P_GetColumn lists two columns, such as "bill_no,sral_no"; otherwise the
        ' exception is swallowed and no value is appended to the message.
        If P_GetColumn <> "NULL" Then
            Try
                TP_DisplayValue = DT_SearchID.Rows(0)(1).ToString
            Catch ex As Exception

            End Try
        End If
        DT_SearchID = Nothing
        If i_Rowcount Then
            If P_Msg = "YES" Then
                MsgBox(JS_Validation.MSG_DUPLICATEVALUE & " " & TP_DisplayValue.ToString)
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Checks that the pair (P_Column1, P_Column2) is unused. Only the first value is tested for
    ''' blank, and messages are always shown. In edit mode, a row is ignored only when both columns
    ''' equal the old pair. For example, editing (A,1) to (A,2) while another row holds (A,2): "2
    ''' &lt;&gt; 1" is true, so that row is found and the method returns False.
    ''' </summary>
    Public Function SearchID_Two_Column(ByVal P_Table As String, ByVal P_Column1 As String, ByVal P_Column2 As String, ByVal P_Mode As Integer, ByVal P_TextValue1 As String, ByVal P_TextValue2 As String, ByVal P_DupTextValue1 As String, ByVal P_DupTextValue2 As String, Optional ByVal P_Query As String = "NULL") As Boolean
        Dim i_Rowcount As New Integer
        Dim DT_SearchID As New DataTable
        If P_TextValue1.ToString.Trim = "" Then
            MsgBox(JS_Validation.MSG_NULLVALUE)
            Return False
        End If
        i_Rowcount = 0
        If P_Mode = 1 Then
            If P_Query = "NULL" Then
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column1 & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column1 & " = " & SqlString(P_TextValue1) & " and " & P_Column2 & " = " & SqlString(P_TextValue2), Nothing)
            Else
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column1 & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column1 & " = " & SqlString(P_TextValue1) & " and " & P_Column2 & " = " & SqlString(P_TextValue2) & " AND " & P_Query & "", Nothing)
            End If
        Else
            If P_Query = "NULL" Then
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column1 & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column1 & " = " & SqlString(P_TextValue1) & " and " & P_Column2 & " = " & SqlString(P_TextValue2) & " and (" & P_Column1 & " <> " & SqlString(P_DupTextValue1) & " or " & P_Column2 & " <> " & SqlString(P_DupTextValue2) & ")", Nothing)
            Else
                DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column1 & " from " & P_Table & " Where " & ccc_co_query & " and " & P_Column1 & " = " & SqlString(P_TextValue1) & " and " & P_Column2 & " = " & SqlString(P_TextValue2) & " and (" & P_Column1 & " <> " & SqlString(P_DupTextValue1) & " or " & P_Column2 & " <> " & SqlString(P_DupTextValue2) & ") AND " & P_Query & "", Nothing)
            End If
        End If
        i_Rowcount = DT_SearchID.Rows.Count
        DT_SearchID = Nothing
        If i_Rowcount Then
            MsgBox(JS_Validation.MSG_DUPLICATEVALUE)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Adds up the amounts already settled against one entry. It sums T_CASH_RPD adjustments minus
    ''' discounts, optionally adds net totals from the return book table, and adds T_JV_GST_BILL
    ''' adjustments. For example, cash 500 with discount 20, return 100 and JV 30 gives 500 - 20 +
    ''' 100 + 30 = 610.
    ''' </summary>
    Public Function GetOs_Amt_ForBook(ByVal P_XX_EntNo As Integer, ByVal P_Sp_Type As String, Optional ByVal P_ReturnBook As String = "NULL") As Decimal
        Dim TP_Query As String
        ' SUM without GROUP BY always yields one row, and ISNULL turns a sum over no rows into 0,
        ' so each part of the UNION ALL contributes one numeric row.
        TP_Query = "SELECT ISNULL(SUM(ADJUST),0) AS TOT_ADJUST,ISNULL(SUM(TOT_DISC),0) AS TOT_TOT_DISC FROM T_CASH_RPD " + vbCrLf
        TP_Query = TP_Query & "WHERE " & ccc_co_query & " AND XX_ENT = " & P_XX_EntNo & " AND sp_type = '" & P_Sp_Type & "'" & vbCrLf
        ' The return book part is added only when a table name is given; it filters on old_new =
        ' 'N' and has no sp_type condition.
        If P_ReturnBook <> "NULL" Then
            TP_Query = TP_Query + "UNION ALL" + vbCrLf
            TP_Query = TP_Query & "SELECT ISNULL(SUM(NET_TOT),0) AS TOT_ADJUST,0 AS TOT_TOT_DISC FROM " & P_ReturnBook & vbCrLf
            TP_Query = TP_Query & "WHERE  " & ccc_co_query & " AND XX_ENT = " & P_XX_EntNo & " and old_new='N' "
        End If
        TP_Query = TP_Query + "UNION ALL" + vbCrLf
        TP_Query = TP_Query & "SELECT ISNULL(SUM(ADJUST),0) AS TOT_ADJUST,0 AS TOT_TOT_DISC FROM T_JV_GST_BILL" + vbCrLf
        TP_Query = TP_Query & "WHERE  " & ccc_co_query & " AND XX_ENT = " & P_XX_EntNo & " and New='N' AND sp_type = '" & P_Sp_Type & "'"


        Dim TP_Sum As Decimal
        Dim DT_GetData As New DataTable
        TP_Sum = 0


        DT_GetData = Obj_DataAccess.GetDataByReader(TP_Query, Nothing)
        If DT_GetData.Rows.Count > 0 Then
            ' Each row adds TOT_ADJUST and subtracts TOT_TOT_DISC; only the cash row can have a
            ' non-zero discount, because the other parts select 0 for it.
            For tmp_count As Integer = 0 To DT_GetData.Rows.Count - 1
                TP_Sum = TP_Sum + Val(DT_GetData.Rows(tmp_count)("TOT_ADJUST")) - Val(DT_GetData.Rows(tmp_count)("TOT_TOT_DISC"))
            Next
        End If
        DT_GetData = Nothing
        Return TP_Sum
    End Function
    '===================================================================================================
    Public Function SearchID_Agency_Cash_Bank(ByVal P_Table As String, ByVal P_Column As String, ByVal P_XX_EntNo As Integer, ByVal P_Sp_Type As String, ByVal P_NewOld As String, ByVal P_Message As String, ByVal P_ccc_co_gst As String, Optional ByRef P_Pass_Message As String = "NO") As Boolean
        Dim DT_SearchID As New DataTable
        Dim TP_Whr_Str As String

        Dim TP_day As Integer
        TP_day = 0
        Dim TP_RecDate As Date
        Dim TP_BillDate As Date
        Dim TP_Pend As String
        TP_Pend = "Z"
        ' For new entries, a pend value is read from t_agency_trandata when P_ccc_co_gst is
        ' "NEWAGENCY" and from t_trandata otherwise. TP_Pend keeps "Z" when nothing is found or
        ' the entry is not new.
        If P_NewOld = "N" Then
            If P_ccc_co_gst = "NEWAGENCY" Then
                DT_SearchID = Obj_DataAccess.GetDataByReader("select pend from t_agency_trandata where " & ccc_co_query & " and ent_no = " & P_XX_EntNo & " and sp_type = '" & P_Sp_Type & "'", Nothing)
            Else
                DT_SearchID = Obj_DataAccess.GetDataByReader("select pend from t_trandata where " & ccc_co_query & " and ent_no = " & P_XX_EntNo & " and sp_type = '" & P_Sp_Type & "'", Nothing)
            End If
            If DT_SearchID.Rows.Count > 0 Then
                TP_Pend = DT_SearchID.Rows(0)("pend").ToString
            End If
        End If
        TP_Whr_Str = "select " & P_Column & " from " & P_Table & " where " & ccc_co_query & " and xx_ent = " & P_XX_EntNo & " and sp_type = '" & P_Sp_Type & "' and new = '" & P_NewOld & "' "
        DT_SearchID = Obj_DataAccess.GetDataByReader(TP_Whr_Str, Nothing)
        If DT_SearchID.Rows.Count > 0 Then
        Else
            DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column & " from " & P_Table & " where " & ccc_co_query & " and xx_ent = " & P_XX_EntNo & " and sp_type = '" & P_Sp_Type & "' and new = '" & P_NewOld & "' ", Nothing)
        End If
        If DT_SearchID.Rows.Count > 0 Then
            ' Strings are converted to Date implicitly, so an empty or unparseable rec_date or
            ' bill_date throws InvalidCastException.
            TP_RecDate = DT_SearchID.Rows(0)("REC_DATE").ToString
            TP_BillDate = DT_SearchID.Rows(0)("BILL_DATE").ToString
            ' Counts whole days from the bill date to the receipt date; a bill dated ten days
            ' before the receipt gives 10.
            TP_day = DateDiff(DateInterval.Day, TP_BillDate, TP_RecDate)
            ' P_Pass_Message serves as both mode flag and output. The default "NO" shows a message
            ' box, and any other value is replaced with the built text. A status of "X" is
            ' displayed as "C", and the date shows the first 10 characters of rec_date's string
            ' form.
            If P_Pass_Message = "NO" Then
                MsgBox(P_Message.ToString + "  Rs. " + DT_SearchID.Rows(0)("Adjust").ToString + _
                  " | Sral No " + DT_SearchID.Rows(0)("sral_no").ToString + "  |  Date. " + DT_SearchID.Rows(0)("rec_date").ToString.Substring(0, 10) + _
                   "  | Status. " + IIf(DT_SearchID.Rows(0)("status").ToString = "X", "C", DT_SearchID.Rows(0)("status").ToString) + " | Total Day " + TP_day.ToString + " | ")
            Else
                ' With no pend value, the row's own status is shown; otherwise the pend value is
                ' shown as the status.
                If TP_Pend = "Z" Then
                    Try
                        P_Pass_Message = P_Message.ToString + "  Rs. " + DT_SearchID.Rows(0)("adjust").ToString + _
                      " | Sral No " + DT_SearchID.Rows(0)("sral_no").ToString + "  |  Date. " + DT_SearchID.Rows(0)("rec_date").ToString.Substring(0, 10) + _
                       "  | Status. " + IIf(DT_SearchID.Rows(0)("status").ToString = "X", "C", DT_SearchID.Rows(0)("status").ToString) + " | Total Day " + TP_day.ToString + " | "
                    Catch ex As Exception
                        ' If building the text with the status fails, it is rebuilt with an empty
                        ' status field.
                        P_Pass_Message = P_Message.ToString & "  Rs. " & DT_SearchID.Rows(0)("adjust").ToString & _
                        " | Sral No " & DT_SearchID.Rows(0)("sral_no").ToString & "  |  Date. " & DT_SearchID.Rows(0)("rec_date").ToString.Substring(0, 10) & _
                         "  | Status.  | Total Day " & TP_day.ToString & " | "
                    End Try

                Else
                    P_Pass_Message = P_Message.ToString & "  Rs. " & DT_SearchID.Rows(0)("adjust").ToString & _
                  " | Sral No " & DT_SearchID.Rows(0)("sral_no").ToString & "  |  Date. " & DT_SearchID.Rows(0)("rec_date").ToString.Substring(0, 10) & _
                   "  | Status. " & TP_Pend & " | Total Day " & TP_day.ToString & " | "
                End If
            End If
            ' The result is set through the function name; False means a matching adjustment was
            ' found.
            SearchID_Agency_Cash_Bank = False
        Else
            SearchID_Agency_Cash_Bank = True
        End If
        TP_day = 0
        TP_RecDate = Nothing
        TP_BillDate = Nothing
    End Function
    ''' <summary>
    ''' Same check as SearchID_Agency_Cash_Bank, but pend is always read from t_trandata and the
    ''' text also reports the book column, so P_Column must include book as well.
    ''' </summary>
    Public Function SearchID_Cash_Bank(ByVal P_Table As String, ByVal P_Column As String, ByVal P_XX_EntNo As Integer, ByVal P_Sp_Type As String, ByVal P_NewOld As String, ByVal P_Message As String, Optional ByRef P_Pass_Message As String = "NO") As Boolean
        Dim DT_SearchID As New DataTable
        Dim TP_Whr_Str As String

        Dim TP_day As Integer
        TP_day = 0
        Dim TP_RecDate As Date
        Dim TP_BillDate As Date
        Dim TP_Pend As String
        TP_Pend = "Z"
        If P_NewOld = "N" Then
            ' Runs only for new entries; a missing row leaves TP_Pend at "Z", and the row's status
            ' is then used.
            DT_SearchID = Obj_DataAccess.GetDataByReader("select pend from t_trandata where " & ccc_co_query & " and ent_no = " & P_XX_EntNo & " and sp_type = '" & P_Sp_Type & "'", Nothing)
            If DT_SearchID.Rows.Count > 0 Then
                TP_Pend = DT_SearchID.Rows(0)("pend").ToString
            End If
        End If
        TP_Whr_Str = "select " & P_Column & " from " & P_Table & " where " & ccc_co_query & " and xx_ent = " & P_XX_EntNo & " and sp_type = '" & P_Sp_Type & "' and new = '" & P_NewOld & "' "
        DT_SearchID = Obj_DataAccess.GetDataByReader(TP_Whr_Str, Nothing)
        If DT_SearchID.Rows.Count > 0 Then
        Else
            DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column & " from " & P_Table & " where " & ccc_co_query & " and xx_ent = " & P_XX_EntNo & " and sp_type = '" & P_Sp_Type & "' and new = '" & P_NewOld & "' ", Nothing)
        End If
        If DT_SearchID.Rows.Count > 0 Then
            TP_RecDate = DT_SearchID.Rows(0)("REC_DATE").ToString
            TP_BillDate = DT_SearchID.Rows(0)("BILL_DATE").ToString
            ' Counts days from bill date to receipt date, as in the agency variant.
            TP_day = DateDiff(DateInterval.Day, TP_BillDate, TP_RecDate)
            If P_Pass_Message = "NO" Then
                MsgBox(P_Message.ToString + "  Rs. " + DT_SearchID.Rows(0)("adjust").ToString + _
                  " | Sral No " + DT_SearchID.Rows(0)("sral_no").ToString + "  |  Date. " + DT_SearchID.Rows(0)("rec_date").ToString.Substring(0, 10) + _
                   "  | Status. " + IIf(DT_SearchID.Rows(0)("status").ToString = "X", "C", DT_SearchID.Rows(0)("status").ToString) + "  |  Book. " + _
                   DT_SearchID.Rows(0)("book").ToString + " | Total Day " + TP_day.ToString + " | ")
            Else
                ' The pend value replaces the row status in the returned text whenever one was
                ' found.
                If TP_Pend = "Z" Then
                    P_Pass_Message = P_Message.ToString + "  Rs. " + DT_SearchID.Rows(0)("adjust").ToString + _
                               " | Sral No " + DT_SearchID.Rows(0)("sral_no").ToString + "  |  Date. " + DT_SearchID.Rows(0)("rec_date").ToString.Substring(0, 10) + _
                                "  | Status. " + IIf(DT_SearchID.Rows(0)("status").ToString = "X", "C", DT_SearchID.Rows(0)("status").ToString) + "  |  Book. " + _
                                DT_SearchID.Rows(0)("book").ToString + " | Total Day " + TP_day.ToString + " | "
                Else
                    P_Pass_Message = P_Message.ToString & "  Rs. " & DT_SearchID.Rows(0)("adjust").ToString & _
                                " | Sral No " & DT_SearchID.Rows(0)("sral_no").ToString & "  |  Date. " & DT_SearchID.Rows(0)("rec_date").ToString.Substring(0, 10) & _
                                 "  | Status. " & TP_Pend & "  |  Book. " & DT_SearchID.Rows(0)("book").ToString & " | Total Day " & TP_day.ToString & " | "
                End If
            End If
            SearchID_Cash_Bank = False
        Else
            SearchID_Cash_Bank = True
        End If
        TP_day = 0
        TP_RecDate = Nothing
        TP_BillDate = Nothing
    End Function
    '====================================================================================================================================


    Public Function SearchID_Return_Goods(ByVal P_Table As String, ByVal P_Column As String, ByVal P_XX_EntNo As Integer, ByVal P_NewOld As String, ByVal P_Message As String, Optional ByRef P_Pass_Message As String = "NO") As Boolean
        ' Returns False when a return-goods row exists for the entry with the given old_new flag.
        ' P_Column must include net_tot, sral_no and bill_date. The text is shown in a message box
        ' when P_Pass_Message is "NO" and is otherwise returned through it.
        Dim DT_SearchID As New DataTable
        DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column & " from " & P_Table & " where " & ccc_co_query & " and xx_ent = " & P_XX_EntNo & " and old_new = '" & P_NewOld & "'", Nothing)
        If DT_SearchID.Rows.Count > 0 Then
            If P_Pass_Message = "NO" Then
                MsgBox(P_Message.ToString & "  Rs. " & DT_SearchID.Rows(0)("net_tot").ToString & " | Sral No " & DT_SearchID.Rows(0)("sral_no").ToString & "  |  Date. " & DT_SearchID.Rows(0)("bill_date").ToString)
            Else
                P_Pass_Message = P_Message.ToString & "  Rs. " & DT_SearchID.Rows(0)("net_tot").ToString & " | Sral No " & DT_SearchID.Rows(0)("sral_no").ToString & "  |  Date. " & DT_SearchID.Rows(0)("bill_date").ToString
            End If
            Return False
        End If
        Return True
    End Function

    '========================================================================================================================================
    Public Function SearchID_Mill_Reciept(ByVal P_Table As String, ByVal P_Column As String, ByVal P_XX_EntNo As Integer, ByVal P_Message As String) As Boolean
        ' Looks for receipt rows that point back to the entry through snd_entno and always shows a
        ' message when one exists. P_Column must include sral_no, it_pcs, rec_qty and cp.
        Dim DT_SearchID As New DataTable
        DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column & " from " & P_Table & " where " & ccc_co_query & " and snd_entno = " & P_XX_EntNo & "", Nothing)
        If DT_SearchID.Rows.Count > 0 Then
            MsgBox(P_Message.ToString & "  SralNo " & DT_SearchID.Rows(0)("sral_no").ToString & " | RecPcs " & DT_SearchID.Rows(0)("it_pcs").ToString & "  |  RecQty " & DT_SearchID.Rows(0)("rec_qty").ToString & "  | Status. " & DT_SearchID.Rows(0)("cp").ToString & "")
            Return False
        End If
        Return True
    End Function
    '========================================================================================================================================
    Public Function SearchID_JobWork_Reciept(ByVal P_Table As String, ByVal P_Column As String, ByVal P_XX_EntNo As Integer, ByVal P_Message As String) As Boolean
        ' Same check and message as SearchID_Mill_Reciept, applied to the job work table passed
        ' in.
        Dim DT_SearchID As New DataTable
        DT_SearchID = Obj_DataAccess.GetDataByReader("select " & P_Column & " from " & P_Table & " where " & ccc_co_query & " and snd_entno = " & P_XX_EntNo & "", Nothing)
        If DT_SearchID.Rows.Count > 0 Then
            MsgBox(P_Message.ToString & "  SralNo " & DT_SearchID.Rows(0)("sral_no").ToString & " | RecPcs " & DT_SearchID.Rows(0)("it_pcs").ToString & "  |  RecQty " & DT_SearchID.Rows(0)("rec_qty").ToString & "  | Status. " & DT_SearchID.Rows(0)("cp").ToString & "")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the first matching row's address as lines: add_1, add_2 and st_name, followed by
    ''' "phone_o,mobile". It returns "" when nothing matches. P_Column must include all five
    ''' columns, and it is also used as the sort order.
    ''' </summary>
    Public Function GetData_Address(ByVal P_Table, ByVal P_Column, ByVal P_Query) As String
        Dim Adress As String
        Adress = ""
        Dim DT_GetData_Address As New DataTable
        DT_GetData_Address = Obj_DataAccess.GetRecordsByColumn(P_Table, P_Column, P_Column, P_Query)
        If DT_GetData_Address.Rows.Count > 0 Then
            Adress = DT_GetData_Address.Rows(0)("add_1").ToString & vbCrLf & DT_GetData_Address.Rows(0)("add_2").ToString & vbCrLf & DT_GetData_Address.Rows(0)("st_name").ToString & vbCrLf & DT_GetData_Address.Rows(0)("phone_o").ToString & "," & DT_GetData_Address.Rows(0)("mobile").ToString
        End If
        DT_GetData_Address = Nothing
        Return Adress
    End Function

    ''' <summary>
    ''' The first query gives the signed opening balance, positive for DR and negative otherwise;
    ''' the second gives the sum of debits minus credits from t_trandata. For example, an opening
    ''' 1000 CR with debits 300 and credits 100 gives -1000 + 200 = -800.00.
    ''' </summary>
    Public Function Get_Closing_Balance(ByVal P_Ac_Code As Integer, Optional ByVal P_Date As String = "NULL") As String
        Dim TP_Query As String
        TP_Query = ""
        Dim TP_OS_Amt As Decimal
        TP_OS_Amt = 0
        TP_Query = "Select case when A.op_drcr='DR' then A.op_bal else -A.op_bal end as cl_bal from mst_ac_mast A where A.co_path='" & ccc_co_path & "' and A.ac_code=" & P_Ac_Code & " group by A.ac_name,A.op_bal,A.op_drcr union all " & _
            "Select sum(B.dr_amount)-sum(B.cr_amount) as cl_bal from mst_ac_mast A,t_trandata B where A.co_path='" & ccc_co_path & "' and B.co_path='" & ccc_co_path & "' and A.co_path=B.co_path and A.ac_code = B.ac_code and A.ac_code=" & P_Ac_Code
        ' The date limit is added only to the transaction query, so the opening balance is always
        ' included. P_Date must be a string that SQL Server can compare with ent_date.
        If P_Date <> "NULL" Then
            TP_Query = TP_Query & " and B.ent_date<='" & P_Date & "'"
        End If
        TP_Query = TP_Query & " group by A.ac_name,A.op_bal,A.op_drcr"
        Dim DT_Get_Closing_Balance As New DataTable
        DT_Get_Closing_Balance = Obj_DataAccess.GetDataByReader(TP_Query, Nothing)
        ' With no transactions, the grouped join returns no row and only the opening balance is
        ' counted; an unknown account gives 0.
        If DT_Get_Closing_Balance.Rows.Count > 0 Then
            Dim irow As Integer
            For irow = 0 To DT_Get_Closing_Balance.Rows.Count - 1
                TP_OS_Amt = TP_OS_Amt + Val(DT_Get_Closing_Balance.Rows(irow)("cl_bal").ToString)
            Next
        Else
            TP_OS_Amt = 0
        End If
        DT_Get_Closing_Balance = Nothing
        ' Format rounds to two decimals before the value is returned as a string.
        TP_OS_Amt = Format(TP_OS_Amt, "#0.00")
        Return TP_OS_Amt

    End Function

    ''' <summary>
    ''' Runs ssql on a new connection built from All_sSQL_Strg and returns every result set. Because
    ''' the connection is new, the Closed check always opens it. CommandTimeout 0 removes the time
    ''' limit. The fill names its tables Table, Table1 and so on. On any error it shows the message,
    ''' sets success to False and returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Function GetDataSet(ByVal ssql As String, Optional ByVal trn As SqlClient.SqlTransaction = Nothing) As DataSet
        Try
            Dim sSQL_strg As String = All_sSQL_Strg
            Dim conn As New SqlClient.SqlConnection(sSQL_strg)
            With conn
                If .State = ConnectionState.Closed Then
                    .Open()
                End If

                If Not cmd Is Nothing Then
                    cmd = Nothing
                End If

                cmd = New SqlCommand
                If Not trn Is Nothing Then cmd.Transaction = trn
                cmd.Connection = conn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = ssql
                cmd.CommandTimeout = 0
                ds = New DataSet
                da = New SqlDataAdapter(cmd)
                da.Fill(ds)

                ' The connection is closed only when no transaction was passed in.
                If trn Is Nothing Then conn.Close()
                success = True
                Return ds
            End With
        Catch ex As Exception
            success = False
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same as GetDataSet, but the connection string comes from All1_sSQL_strg, and it shares the
    ''' same cmd, da, ds and success fields.
    ''' </summary>
    Public Function GetDataSet_Setting(ByVal ssql As String, Optional ByVal trn As SqlClient.SqlTransaction = Nothing) As DataSet
        Try
            Dim sSQL_strg As String = All1_sSQL_strg
            Dim conn As New SqlClient.SqlConnection(sSQL_strg)
            With conn
                If .State = ConnectionState.Closed Then
                    .Open()
                End If

                If Not cmd Is Nothing Then
                    cmd = Nothing
                End If

                cmd = New SqlCommand
                If Not trn Is Nothing Then cmd.Transaction = trn
                cmd.Connection = conn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = ssql
                cmd.CommandTimeout = 0
                ds = New DataSet
                da = New SqlDataAdapter(cmd)
                da.Fill(ds)

                If trn Is Nothing Then conn.Close()
                success = True
                Return ds
            End With
        Catch ex As Exception
            success = False
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
