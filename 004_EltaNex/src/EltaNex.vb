Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.win32
Imports System.Windows.Forms


''' <summary>
''' Every member is Shared, so the whole program shares one copy of these connections, company
''' details, print terms and filter strings, and the helpers below read and update that single
''' state. The helpers cover company loading, duplicate checks, next-number generation, combo
''' binding, key filtering and switching form controls on or off.
''' </summary>
Public Class EltaNex
    Public Shared chk_frst As Integer = 1
    ''' <summary>
    ''' Main connection for the company data queries below. Each helper opens it through Js_Open_Cn
    ''' before querying. Nothing in this class creates it, so it must be assigned before any helper
    ''' runs.
    ''' </summary>
    Public Shared Evraro_cn As SqlConnection
    ''' <summary>
    ''' Settings connection, used by Co_Set_Field to read the STP_FUNCTION print texts.
    ''' </summary>
    Public Shared JS_Set_cn As SqlConnection
    Public Shared JS_Image_cn As SqlConnection
    ''' <summary>
    ''' Shared adapter and data set that SearchID, SearchID_ByQry, Co_searchID and Chk_Del_Rc_Pay
    ''' each replace with new instances, so results from an earlier call are gone after the next
    ''' one.
    ''' </summary>
    Public Shared Pub_Dt_Adp As New SqlDataAdapter
    Public Shared Pub_Dt_Set As New DataSet
    Public Shared aa_code As Integer
    Public Shared aa_name As String
    Public Shared aa_condiction As String
    ''' <summary>
    ''' Filled from the J_company row matched in Co_Set_Field.
    ''' </summary>
    Public Shared ccc_co_code As Integer
    Public Shared ccc_login_id As Integer
    Public Shared ccc_co_name As String
    Public Shared ccc_co_head As String
    Public Shared ccc_co_work As String
    ''' <summary>
    ''' Key of the current company. It must be set before Co_Set_Field runs, which trims it and
    ''' looks up J_company by it.
    ''' </summary>
    Public Shared ccc_co_path As String
    Public Shared ccc_co_add1 As String
    Public Shared ccc_co_add2 As String
    Public Shared ccc_co_city As String
    Public Shared ccc_co_phone As String
    Public Shared ccc_co_type As String
    Public Shared ccc_co_gst As String
    Public Shared ccc_co_cst As String
    Public Shared ccc_co_pan As String
    Public Shared ccc_co_tan As String
    Public Shared ccc_shree_head1 As String
    Public Shared ccc_sign1 As String
    Public Shared ccc_rec_sign As String
    Public Shared ccc_chek_by As String
    ''' <summary>
    ''' SQL condition built by Co_Set_Field, such as CO_PATH = '...'. Most lookups here append it to
    ''' their WHERE clause, so they only see the current company's rows.
    ''' </summary>
    Public Shared ccc_co_query As String
    Public Shared All_Server_Nm As String
    Public Shared All_DtBase_Nm As String
    Public Shared All_Setting_DtBase_Nm As String
    Public Shared All1_sSQL_strg As String
    Public Shared All2_sSQL_strg As String
    Public Shared All_sSQL_Strg As String
    Public Shared All_User_Id As String
    Public Shared All_User_Pass As String
    Public Shared All_Report_Path As String
    Public Shared All_Inv_Report_Path As String
    ''' <summary>
    ''' Both financial-year bounds come from the first ten characters of the stored dates' text
    ''' form.
    ''' </summary>
    Public Shared ccc_co_year1 As Date
    Public Shared ccc_co_year2 As Date
    Public Shared Repo_End_Date As Date
    Public Shared ccc_co_old_path As String
    Public Shared ccc_co_new_path As String
    ''' <summary>
    ''' Copies of the filter and path taken in Co_Set_Field right after the filter is built. Because
    ''' strings are immutable, later changes to ccc_co_query or ccc_co_path leave these copies as
    ''' they were.
    ''' </summary>
    Public Shared ccc_co_query_Orignal As String
    Public Shared ccc_co_path_Orignal As String
    Public Shared T_Ini_Path As Integer = 0

    '/********|---------- Paramenter in printing  -------|***************/
    Public Shared prn_terms1 As String
    ''' <summary>
    ''' prn_terms1 to prn_terms7 take the note1 texts of the SALES rows with line_no 1 to 7, in the
    ''' order the reader returns them.
    ''' </summary>
    Public Shared prn_terms2 As String
    Public Shared prn_terms3 As String
    Public Shared prn_terms4 As String
    Public Shared prn_terms5 As String
    Public Shared prn_terms6 As String
    Public Shared prn_terms7 As String
    Public Shared prn_terms8 As String
    ''' <summary>
    ''' The challan terms take the note1 texts of the first three SL_CHALLAN rows returned.
    ''' </summary>
    Public Shared prn_chln_terms1 As String
    Public Shared prn_chln_terms2 As String
    Public Shared prn_chln_terms3 As String
    '/********|----------  Temp obj No's ----------------|***************/
    Public Shared xx_tmp_qry As String                     ' Temp Object qry
    Public Shared xx_tmp_tbl As String                     ' Temp Object Table
    Public Shared xx_tmp_xname As String                   ' Temp Object Name
    Public Shared xx_tmp_hlp_nm As String                  ' Temp Object Get Name
    Public Shared xx_tmp_hlp_nw As String                  ' Temp Object Query 
    Public Shared xx_tmp_xcode As String                   ' Temp Object Code
    Public Shared n_book_slpu As String                    ' Book Entry Sale
    '/********|----------  Temp obj Transport  ----------------|***************/
    Public Shared XX_tr_name As String                     ' Transport Name
    Public Shared XX_nw_name As String                     ' New  Name
    Public Shared XX_tr_sgc As String                      ' New  Salc
    '/********|---------- Window Printing Orientation ----------|***************/
    Public Shared dsp_head1 As String
    Public Shared dsp_head2 As String
    Public Shared dsp_head3 As String
    Public Shared Xx_RecPay As String                      ' rec and pay 


    Public Shared XX_tr_code As Integer                    ' Transport Code
    Public Shared XX_tr_bkcd As Integer                    ' Book Code in BillRegister
    Public Shared XX_flt_code As Integer                   ' Filter Code

    '/********|----------  Place All  Com Obj  --------|***************/
    Public Shared msg_button As Object
    Public Shared myCommand As SqlCommand
    Public Shared bm As System.Windows.Forms.BindingManagerBase
    Public Shared dt_table As DataTable
    Public Shared dr_row As DataRow
    ''' <summary>
    ''' Fixed filter fragments assigned by Fill_Cbo_Data each time a company is loaded.
    ''' </summary>
    Public Shared cond_brk_qry As String
    Public Shared cond_type_qry As String
    Public Shared cond_unit_qry As String
    Public Shared cond_prt_qry As String
    Public Shared All_Report_Sub_Path_Main As String
    Public Shared All_Report_Drv As String
    Public Shared All_Report_Custom_Drv As String
    Public Shared All_Report_Sub_Path_Other As String
    Public Shared All_Report_Sub_Path_Custom As String
    Public Shared All_De_Attach As String
    Public Shared All_Attach_Path As String

    Public Shared Sub Main()
    End Sub

    ''' <summary>
    ''' The parameter is Object, so State and open are resolved at run time. A failure is shown in a
    ''' message box and swallowed, and the caller then goes on with the connection still closed.
    ''' </summary>
    Public Shared Sub Js_Open_Cn(ByRef Xtp_Connection As Object)
        Try
            ' State 0 is ConnectionState.Closed. Only a closed connection is opened, so calling
            ' this on an open connection does nothing, and other states such as Connecting are
            ' left alone.
            If Xtp_Connection.State = 0 Then Xtp_Connection.open()
        Catch ex As Exception
            MsgBox("Js_Open_Cn  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' State 1 is ConnectionState.Open, so only an open connection is closed and repeated calls are
    ''' harmless.
    ''' </summary>
    Public Shared Sub Js_Clos_Cn(ByRef Xtp_Connection As Object)
        Try
            If Xtp_Connection.State = 1 Then Xtp_Connection.close()
        Catch ex As Exception
            MsgBox("Js_Clos_Cn  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current company. It reads the J_company row for ccc_co_path into the ccc_ fields,
    ''' builds ccc_co_query, reads the print terms and signature lines from STP_FUNCTION on
    ''' JS_Set_cn, and finally sets the combo filters. The J_company part has no Try, so its errors
    ''' reach the caller.
    ''' </summary>
    Public Shared Sub Co_Set_Field()
        ccc_co_path = ccc_co_path.Trim()
        Dim Co_Cmd As SqlCommand
        Dim Co_Read As SqlDataReader

        ' there is no Company Head in J_Company Table so make by Static .......
        Call Js_Open_Cn(Evraro_cn)
        Co_Cmd = New SqlCommand("select * from J_company where CO_PATH = @co_path", Evraro_cn)
        Co_Cmd.Parameters.AddWithValue("@co_path", ccc_co_path)
        Co_Read = Co_Cmd.ExecuteReader()
        ' The result of Read is not checked. If no company matches the path, the first field
        ' access throws InvalidOperationException.
        Co_Read.Read()
        ccc_co_head = "Shree"
        ccc_co_code = Co_Read("co_code")
        ccc_co_name = Co_Read("co_name").ToString().Trim()
        ccc_co_add1 = Co_Read("co_add_1").ToString().Trim()
        ccc_co_add2 = Co_Read("co_add_2").ToString().Trim()
        ccc_co_city = Co_Read("co_city").ToString.Trim()
        ccc_co_work = Co_Read("co_work").ToString().Trim()
        ccc_co_type = Co_Read("co_type").ToString().Trim()
        ' The three numbers are joined with no separator, so "123", "456" and "" give "123456".
        ccc_co_phone = Co_Read("co_phone_1").ToString + Co_Read("co_phone_2").ToString + Co_Read("co_mobile_1").ToString
        ' Only the first ten characters of the date text are kept and then converted back to a
        ' Date under the current culture. Text shorter than ten characters, such as a null date
        ' read as "", throws ArgumentOutOfRangeException.
        ccc_co_year1 = Co_Read("from_Date").ToString.Substring(0, 10)
        ccc_co_year2 = Co_Read("to_Date").ToString.Substring(0, 10)
        ccc_co_gst = Co_Read("co_gst_no").ToString().Trim()
        ccc_co_cst = Co_Read("co_cst_no").ToString().Trim()
        ccc_co_pan = Co_Read("co_pan_no").ToString().Trim()
        ccc_co_tan = Co_Read("co_sltax_no").ToString().Trim()
        Co_Read.Close()
        Co_Cmd.Dispose()
        Call Js_Clos_Cn(Evraro_cn)

        ' Single quotes are doubled so the path stays inside the SQL literal. For example, A'B
        ' becomes CO_PATH = 'A''B'.
        ccc_co_query = "CO_PATH = '" & ccc_co_path.Replace("'", "''") & "'"
        ccc_co_query_Orignal = ccc_co_query
        ccc_co_path_Orignal = ccc_co_path
        ' get all print parameter and terms field in STP Function
        Call Js_Open_Cn(JS_Set_cn)
        Try
            ' Rows are taken in reader order, and the query has no ORDER BY. If fewer than seven
            ' rows come back, a field access after a failed Read throws and the Catch shows "1".
            ' Terms already read keep their new values, and the rest keep what they held before. A
            ' null note1 also throws, because it is assigned straight to a String.
            Co_Cmd = New SqlCommand("select * from STP_FUNCTION where file_name='SALES' and line_no>=1 and line_no<=7", JS_Set_cn)
            Co_Read = Co_Cmd.ExecuteReader()
            Co_Read.Read()
            prn_terms1 = Co_Read("note1")
            Co_Read.Read()
            prn_terms2 = Co_Read("note1")
            Co_Read.Read()
            prn_terms3 = Co_Read("note1")
            Co_Read.Read()
            prn_terms4 = Co_Read("note1")
            Co_Read.Read()
            prn_terms5 = Co_Read("note1")
            Co_Read.Read()
            prn_terms6 = Co_Read("note1")
            Co_Read.Read()
            prn_terms7 = Co_Read("note1")
            Co_Read.Close()
            Co_Cmd.Dispose()
        Catch ex As Exception
            MsgBox("1 " & ex.Message)
        End Try
        Try
            Co_Cmd = New SqlCommand("select * from STP_FUNCTION where file_name='SALES' and line_no>=11 and line_no<=14", JS_Set_cn)
            Co_Read = Co_Cmd.ExecuteReader()
            Co_Read.Read()
            ccc_shree_head1 = Co_Read("note1")
            Co_Read.Read()
            ccc_rec_sign = Co_Read("note1")
            Co_Read.Read()
            ccc_chek_by = Co_Read("note1")
            Co_Read.Read()
            ccc_sign1 = Co_Read("note1")
            Co_Read.Close()
            Co_Cmd.Dispose()
        Catch ex As Exception
            MsgBox("2 " & ex.Message)
        End Try
        Try
            ' Selects every SL_CHALLAN row, but only the first three are read.
            Co_Cmd = New SqlCommand("select * from STP_FUNCTION where file_name='SL_CHALLAN'", JS_Set_cn)
            Co_Read = Co_Cmd.ExecuteReader()
            Co_Read.Read()
            prn_chln_terms1 = Co_Read("note1")
            Co_Read.Read()
            prn_chln_terms2 = Co_Read("note1")
            Co_Read.Read()
            prn_chln_terms3 = Co_Read("note1")
            Co_Read.Close()
            Co_Cmd.Dispose()
        Catch ex As Exception
            MsgBox("3 " & ex.Message)
        End Try
        Call Js_Clos_Cn(JS_Set_cn)
        ' Runs last, so the combo filters are reset each time a company is loaded.
        Call Fill_Cbo_Data()
    End Sub

    ''' <summary>
    ''' Assigns constant SQL conditions that callers can append to WHERE clauses. None of them
    ''' depends on the current company.
    ''' </summary>
    Public Shared Sub Fill_Cbo_Data()
        cond_brk_qry = "(ac_code=0 or grac_code=39)"
        cond_type_qry = "(mst_code<>99999)"
        cond_prt_qry = "(grac_code in (16,38,35,42) or grac_code>52)"
        cond_unit_qry = "(unit_code>=0)"
    End Sub

    ''' <summary>
    ''' Hides the toolbar buttons the user has no right to, based on that user's J_login_dt row. The
    ''' parameters are untyped, so Visible is set through late binding. Buttons are only ever
    ''' hidden, never shown, so a button the user may use keeps whatever visibility it already had.
    ''' </summary>
    Public Shared Sub Login_Set(ByVal xtmp_l_id, ByVal xt_btn_new, ByVal xt_btn_edit, ByVal xt_btn_del, _
                                    ByVal xt_btn_Find, ByVal xt_btn_Fst, ByVal xt_btn_Lst, ByVal xt_btn_Prv, ByVal xt_btn_Nxt)
        Dim Login_Cmd As SqlCommand
        Dim Login_Read As SqlDataReader

        Call Js_Open_Cn(Evraro_cn)
        Try
            Login_Cmd = New SqlCommand("select * from J_login_dt where user_code = @user_code", Evraro_cn)
            Login_Cmd.Parameters.AddWithValue("@user_code", xtmp_l_id)
            Login_Read = Login_Cmd.ExecuteReader()
            ' When no row exists, Has_Rights is False and every listed button is hidden. OrElse
            ' stops Login_Read from being indexed when there is no current row.
            Dim Has_Rights As Boolean = Login_Read.Read()
            ' Val of an empty or null value is 0, so a missing right hides the button just as a 0
            ' does.
            If Not Has_Rights OrElse Val(Login_Read("mn_add").ToString) = 0 Then xt_btn_new.Visible = False
            If Not Has_Rights OrElse Val(Login_Read("mn_edit").ToString) = 0 Then xt_btn_edit.Visible = False
            If Not Has_Rights OrElse Val(Login_Read("mn_del").ToString) = 0 Then xt_btn_del.Visible = False
            ' On a single-line If, every statement joined by colons belongs to the condition, so
            ' all five find and navigation buttons are hidden together.
            If Not Has_Rights OrElse Val(Login_Read("mn_find").ToString) = 0 Then xt_btn_Find.Visible = False : xt_btn_Fst.Visible = False : xt_btn_Lst.Visible = False : xt_btn_Prv.Visible = False : xt_btn_Nxt.Visible = False
            Login_Read.Close()
            Login_Cmd.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Call Js_Clos_Cn(Evraro_cn)
    End Sub

    ''' <summary>
    ''' Duplicate check before saving. It returns False with a message when mtext is empty or when
    ''' another row of the current company already has col1 = mtext. Table and column names are
    ''' joined into the SQL text, so they must be valid identifiers, while the compared values are
    ''' passed as parameters.
    ''' </summary>
    Public Shared Function SearchID(ByVal m_tblname As String, ByVal col1 As String, _
                                            ByVal m_fld As String, ByVal m_nmode As Integer, ByVal mtext As String, ByVal md_text As String) As Boolean
        If mtext = "" Then
            MsgBox("Empty value not allowed")
            Return False
        End If
        Call Js_Open_Cn(Evraro_cn)
        ' Mode 1 checks a new record. Any other mode checks an edit and excludes the record's
        ' current value md_text. Renaming "Cash" to "Cash" runs col1 = 'Cash' and col1 <> 'Cash',
        ' which finds nothing and returns True.
        If m_nmode = 1 Then
            Pub_Dt_Adp = New SqlDataAdapter("select " & col1 & " from " & m_tblname & " where " & ccc_co_query & " and " & col1 & " = @name", Evraro_cn)
            Pub_Dt_Adp.SelectCommand.Parameters.AddWithValue("@name", mtext)
        Else
            Pub_Dt_Adp = New SqlDataAdapter("select " & col1 & " from " & m_tblname & " where " & ccc_co_query & " and " & col1 & " = @name and " & col1 & " <> @xdp_name", Evraro_cn)
            Pub_Dt_Adp.SelectCommand.Parameters.AddWithValue("@name", mtext)
            Pub_Dt_Adp.SelectCommand.Parameters.AddWithValue("@xdp_name", md_text)
        End If
        Pub_Dt_Set = New DataSet
        Pub_Dt_Adp.Fill(Pub_Dt_Set, m_tblname)
        ' Rows.Count is converted to Boolean, so any non-zero count means a duplicate.
        If Pub_Dt_Set.Tables(m_tblname).Rows.Count Then
            MsgBox("Duplicate value not allowed")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same check as SearchID, with the caller's condition m_qry added by AND. m_qry must therefore
    ''' be a complete Boolean SQL expression.
    ''' </summary>
    Public Shared Function SearchID_ByQry(ByVal m_tblname As String, ByVal col1 As String, _
                                            ByVal m_fld As String, ByVal m_nmode As Integer, ByVal mtext As String, ByVal md_text As String, ByVal m_qry As String) As Boolean
        If mtext = "" Then
            MsgBox("Empty value not allowed")
            Return False
        End If
        Call Js_Open_Cn(Evraro_cn)
        If m_nmode = 1 Then
            Pub_Dt_Adp = New SqlDataAdapter("select " & col1 & " from " & m_tblname & " where " & ccc_co_query & " and " & m_qry & " and " & col1 & " = @name", Evraro_cn)
            Pub_Dt_Adp.SelectCommand.Parameters.AddWithValue("@name", mtext)
        Else
            Pub_Dt_Adp = New SqlDataAdapter("select " & col1 & " from " & m_tblname & " where " & ccc_co_query & " and " & m_qry & " and " & col1 & " = @name and " & col1 & " <> @xdp_name", Evraro_cn)
            Pub_Dt_Adp.SelectCommand.Parameters.AddWithValue("@name", mtext)
            Pub_Dt_Adp.SelectCommand.Parameters.AddWithValue("@xdp_name", md_text)
        End If
        Pub_Dt_Set = New DataSet
        Pub_Dt_Adp.Fill(Pub_Dt_Set, m_tblname)
        If Pub_Dt_Set.Tables(m_tblname).Rows.Count Then
            MsgBox("Duplicate value not allowed")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Duplicate check without the company filter or parameters. The caller supplies the whole
    ''' condition in m_qry, and mtext serves only the empty check.
    ''' </summary>
    Public Shared Function Co_searchID(ByVal m_tblname As String, ByVal col1 As String, ByVal m_qry As String, ByVal m_qry1 As String, _
                                            ByVal m_fld As String, ByVal m_nmode As Integer, ByVal mtext As String) As Boolean
        If mtext = "" Then
            MsgBox("Empty value not allowed")
            Return False
        End If
        Call Js_Open_Cn(Evraro_cn)
        If m_nmode = 1 Then
            Pub_Dt_Adp = New SqlDataAdapter("select " & col1 & " from " & m_tblname & " where " & m_qry, Evraro_cn)
        Else
            ' m_qry1 is appended directly to m_qry with no separator, so it must start with its
            ' own connector, for example " and code <> 5".
            Pub_Dt_Adp = New SqlDataAdapter("select " & col1 & " from " & m_tblname & " where " & m_qry & m_qry1, Evraro_cn)
        End If
        Pub_Dt_Set = New DataSet
        Pub_Dt_Adp.Fill(Pub_Dt_Set, m_tblname)
        If Pub_Dt_Set.Tables(m_tblname).Rows.Count Then
            MsgBox("Duplicate value not allowed")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False and shows the details when the record matched by m_qry in the current company
    ''' is tied to a receipt or payment entry, and returns True when no row matches. col1 must
    ''' include the adjust, status and ent_no columns, because the first row is read by those names.
    ''' </summary>
    Public Shared Function Chk_Del_Rc_Pay(ByVal m_tblname As String, ByVal col1 As String, ByVal m_qry As String, ByVal m_rc_py As String) As Boolean
        Dim col2, col3, col4, col5, col6 As String
        Dim CASH_CMD As SqlCommand
        Dim Cash_Rd As SqlDataReader
        Call Js_Open_Cn(Evraro_cn)
        Pub_Dt_Adp = New SqlDataAdapter("select " & col1 & " from " & m_tblname & " where " & ccc_co_query & " and " & m_qry, Evraro_cn)
        Pub_Dt_Set = New DataSet
        Pub_Dt_Adp.Fill(Pub_Dt_Set, m_tblname)
        If Pub_Dt_Set.Tables(m_tblname).Rows.Count Then
            col2 = Pub_Dt_Set.Tables(m_tblname).Rows(0)("adjust").ToString
            col5 = Pub_Dt_Set.Tables(m_tblname).Rows(0)("status").ToString
            ' ent_no goes through Val into a numeric literal, so text that is not a number becomes
            ' 0.
            CASH_CMD = New SqlCommand("select * from vw_t_cash_mn where " & ccc_co_query & " and ent_no = " & Val(Pub_Dt_Set.Tables(m_tblname).Rows(0)("ent_no").ToString) & "", Evraro_cn)
            Cash_Rd = CASH_CMD.ExecuteReader()
            ' If no cash entry has that ent_no, the field reads below throw, and with no Try here
            ' the exception reaches the caller.
            Cash_Rd.Read()
            col4 = Cash_Rd("sral_no").ToString
            col3 = Cash_Rd("book").ToString
            col6 = Cash_Rd("rec_date").ToString.Substring(0, 10)
            Cash_Rd.Close()
            CASH_CMD.Dispose()
            ' m_rc_py is used as a label prefix. For example, "Rec " produces "| Rec Amt : ... |
            ' Rec Date : ...".
            MsgBox("| " & m_rc_py & "Amt : " & col2.ToString & "  |  " & m_rc_py & "Date : " & col6.ToString & "  |  Status : " & col5.ToString & "  |  V.No : " & col4.ToString & "  |  Book : " & col3.ToString, MsgBoxStyle.Critical)
            Chk_Del_Rc_Pay = False
        Else
            Chk_Del_Rc_Pay = True
        End If
        Pub_Dt_Adp.Dispose()
        Pub_Dt_Set.Dispose()
        Call Js_Clos_Cn(Evraro_cn)
    End Function

    ''' <summary>
    ''' Makes the combo visible and binds it to whatever xqry returns, showing column xname. The
    ''' data set is local, but binding it as DataSource keeps the table alive with the combo.
    ''' </summary>
    Public Shared Sub FindCboBox(ByVal xcbo As ComboBox, ByVal xqry As String, ByVal xtblname As String, ByVal xname As String, ByVal xcode As String)
        Dim Pub_Acc_Dt_Set As DataSet
        Dim Pub_Acc_Dt_Adp As SqlDataAdapter
        xcbo.Visible = True
        Call Js_Open_Cn(Evraro_cn)
        Pub_Acc_Dt_Adp = New SqlDataAdapter(xqry, Evraro_cn)
        Pub_Acc_Dt_Set = New DataSet
        Pub_Acc_Dt_Adp.Fill(Pub_Acc_Dt_Set, xtblname)
        xcbo.DataSource = Pub_Acc_Dt_Set.Tables(xtblname)
        xcbo.DisplayMember = xname
        Call Js_Clos_Cn(Evraro_cn)
    End Sub

    ''' <summary>
    ''' KeyPress filter that allows digits, plus, minus, point and backspace. Any other key is
    ''' replaced with vbNullChar so it does not reach the box as typed. Position and count are not
    ''' checked, so text like "1-.2." can be entered.
    ''' </summary>
    Public Shared Sub Onlynum(ByVal es As System.Windows.Forms.KeyPressEventArgs, ByVal chk As Boolean)
        If Not (es.KeyChar Like "[0-9]" Or es.KeyChar = "+" Or es.KeyChar = "-" Or _
           es.KeyChar = "." Or es.KeyChar = vbBack) Then
            es.KeyChar = vbNullChar
        End If
    End Sub

    ''' <summary>
    ''' Stricter than Onlynum: only the digits 0 to 9 and backspace (character code 8) pass, so
    ''' signs and decimal points are dropped.
    ''' </summary>
    Public Shared Sub Onlynumeric09(ByVal es As System.Windows.Forms.KeyPressEventArgs, ByVal chk As Boolean)
        If Not Asc(es.KeyChar) = 8 Then
            If Not (es.KeyChar Like "[0-9]") Then
                es.KeyChar = vbNullChar
            End If
        End If
    End Sub

    ''' <summary>
    ''' Next number for m_incfld within the current company, computed as the maximum plus 1. After
    ''' an error it shows a message and returns the Long default of 0.
    ''' </summary>
    Public Shared Function Js_GetNextId(ByVal m_tblname As String, _
                                        ByVal m_incfld As String) As Long
        Dim cmNextid As SqlCommand
        Dim rdNextid As SqlDataReader

        Call Js_Open_Cn(Evraro_cn)
        Try
            cmNextid = New SqlCommand("SELECT max(" & m_incfld & ") as maxno from " & m_tblname & " where " & ccc_co_query & "", Evraro_cn)
            rdNextid = cmNextid.ExecuteReader()
            rdNextid.Read()
            ' An aggregate with no GROUP BY always returns one row. For an empty table MAX is
            ' null, which reads as "", Val gives 0, and the result is 1. A maximum of 41 gives 42.
            If rdNextid.HasRows Then
                Js_GetNextId = Val(rdNextid("maxno").ToString) + 1
            End If
            rdNextid.Close()
            cmNextid.Dispose()
        Catch ex As Exception
            MsgBox("Js_GetNextId -Js- " & ex.Message)
        End Try
        Js_Clos_Cn(Evraro_cn)
    End Function

    ''' <summary>
    ''' Same as Js_GetNextId but over the whole table, with no company filter, so numbers are unique
    ''' across all companies.
    ''' </summary>
    Public Shared Function Js_Co_GetNextId(ByVal m_tblname As String, ByVal m_incfld As String) As Long
        Dim sCmdNexttId As SqlCommand
        Dim drst_NextId As SqlDataReader
        Call Js_Open_Cn(Evraro_cn)
        Try
            sCmdNexttId = New SqlCommand("SELECT max(" & m_incfld & ") as maxno from " & m_tblname & "", Evraro_cn)
            drst_NextId = sCmdNexttId.ExecuteReader()
            drst_NextId.Read()
            If drst_NextId.HasRows Then
                Js_Co_GetNextId = Val(drst_NextId("maxno").ToString) + 1
            Else
                Js_Co_GetNextId = 1
            End If
            drst_NextId.Close()
            sCmdNexttId.Dispose()
        Catch ex As Exception
            MsgBox("Js_CO_GetNextId -Js- " & ex.Message)
        End Try
        Js_Clos_Cn(Evraro_cn)
    End Function

    ''' <summary>
    ''' Next entry number among the current company's rows that match m_qry. A null maximum (no
    ''' rows) gives 1. Otherwise the maximum is parsed with Convert.ToInt32, so text such as "12.5"
    ''' or a value above 2147483647 throws, and with no Try that exception reaches the caller.
    ''' </summary>
    Public Shared Function GetNext_EntNo(ByVal m_tblname As String, ByVal m_incfld As String, _
                                        ByVal m_qry As String) As Long
        Dim pobj_dt_set As New DataSet
        Dim pobj_dt_adp As SqlDataAdapter
        Call Js_Open_Cn(Evraro_cn)
        pobj_dt_adp = New SqlDataAdapter("SELECT max(" & m_incfld & ") as maxno from " & m_tblname & " where " & m_qry & " and " & ccc_co_query & "", Evraro_cn)
        pobj_dt_adp.Fill(pobj_dt_set, m_tblname)
        If pobj_dt_set.Tables(m_tblname).Rows(0)("maxno").ToString = "" Then
            GetNext_EntNo = 1
        Else
            ' 41 becomes the string "42", which is implicitly converted back to the Long 42.
            GetNext_EntNo = Convert.ToString(Convert.ToInt32(pobj_dt_set.Tables(m_tblname).Rows(0)("maxno").ToString) + 1)
        End If
        pobj_dt_adp.Dispose()
        pobj_dt_set.Dispose()
        Call Js_Clos_Cn(Evraro_cn)
    End Function

    ''' <summary>
    ''' Next number for a character column. Values that ISNUMERIC accepts are cast to numeric, and
    ''' all others count as 0. For "7", "A12" and "15" the maximum is 15, so the result is 16. If
    ''' every value is non-numeric the maximum is 0 and the result is 1.
    ''' </summary>
    Public Shared Function GetNext_CHR_TO_INT(ByVal m_tblname As String, ByVal m_incfld As String, ByVal m_qry As String) As Long
        Dim pobj_dt_set As New DataSet
        Dim pobj_dt_adp As SqlDataAdapter
        Call Js_Open_Cn(Evraro_cn)
        pobj_dt_adp = New SqlDataAdapter("SELECT max(CASE WHEN ISNUMERIC(" & m_incfld & ")= 1 THEN CAST(" & m_incfld & " AS numeric) ELSE 0 END) as maxno from " & m_tblname & " where " & m_qry & " and " & ccc_co_query & "", Evraro_cn)
        pobj_dt_adp.Fill(pobj_dt_set, m_tblname)
        If pobj_dt_set.Tables(m_tblname).Rows(0)("maxno").ToString = "" Then
            GetNext_CHR_TO_INT = 1
        Else
            GetNext_CHR_TO_INT = Convert.ToString(Convert.ToInt32(pobj_dt_set.Tables(m_tblname).Rows(0)("maxno").ToString) + 1)
        End If
        pobj_dt_adp.Dispose()
        pobj_dt_set.Dispose()
        Call Js_Clos_Cn(Evraro_cn)
    End Function

    ''' <summary>
    ''' Runs s_tbl on con and binds the combo with its display and value columns. xds_ac and xadp
    ''' are passed ByVal, so the new instances created here never reach the caller's variables, and
    ''' the caller may pass Nothing.
    ''' </summary>
    Public Shared Sub FillCboBox(ByVal s_tbl As String, ByVal tbl_nm As String, ByVal m_fldname As String, ByVal m_UniqueFld As String, _
                                        ByVal cbo As ComboBox, ByVal xds_ac As DataSet, ByVal xadp As SqlDataAdapter, ByVal con As SqlConnection)
        Call Js_Open_Cn(con)
        xadp = New SqlDataAdapter(s_tbl, con)
        xds_ac = New DataSet
        xadp.Fill(xds_ac, tbl_nm)
        cbo.DataSource = xds_ac.Tables(tbl_nm)
        cbo.DisplayMember = m_fldname
        cbo.ValueMember = m_UniqueFld
        xadp.Dispose()
        Call Js_Clos_Cn(con)
    End Sub

    ''' <summary>
    ''' Late bound. xx_dr is a reader positioned on a settings row with dispname and yes_no. After
    ''' labelling the field, and hiding it when yes_no is "N", the reader is advanced. Successive
    ''' calls therefore consume successive rows, and must be made in the same order as those rows.
    ''' </summary>
    Public Shared Sub Ed_Txt(ByRef xx_txt, ByRef xx_lbl, ByRef xx_dr)
        xx_lbl.Text = xx_dr.Item("dispname")                     ' show label
        If xx_dr.Item("yes_no") = "N" Then                        ' not required than set invisible textbox and lable
            xx_txt.Visible = False
            xx_lbl.Visible = False
        End If
        xx_dr.Read()
    End Sub

    ''' <summary>
    ''' Grid-column version of Ed_Txt. It applies the row's width, header and display position,
    ''' hides the column when yes_no is "N", then moves the reader to the next row for the next
    ''' column.
    ''' </summary>
    Public Shared Sub Ed_Grd_Col(ByRef xx_txt, ByRef xx_Dr)
        xx_txt.Width = xx_Dr.Item("disp_width")
        xx_txt.HeaderText = xx_Dr.Item("dispname")
        xx_txt.DisplayIndex = xx_Dr.Item("disp_idx")
        If xx_Dr.Item("yes_no") = "N" Then
            xx_txt.Visible = False
        End If
        xx_Dr.Read()
    End Sub

    ''' <summary>
    ''' Removes rows from the top while more than one remains. The For bound is read once, so four
    ''' rows mean five passes, three removals and one row left.
    ''' </summary>
    Public Shared Sub Dgv_Rows_Remove(ByRef xx_dgv)
        For i = 0 To xx_dgv.Rows.Count
            If xx_dgv.Rows.Count <> 1 Then
                xx_dgv.Rows.Remove(xx_dgv.Rows(0))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the date xday days after xx_date (before it if xday is negative) into the box,
    ''' converted to text under the current culture.
    ''' </summary>
    Public Shared Sub DatePlus(ByVal xx_date As Date, ByVal xday As Integer, ByVal xvalue As MaskedTextBox)
        xvalue.Text = DateAdd(DateInterval.Day, xday, xx_date)
    End Sub

    ''' <summary>
    ''' Swaps the first two three-character groups, so text in dd/MM/yyyy form becomes MM/dd/yyyy.
    ''' The source text must have at least ten characters.
    ''' </summary>
    Public Shared Sub Set_Date_Britis(ByRef Tmp_Xy_Date, ByRef Tmp_Text_Date)
        Tmp_Xy_Date.Text = Tmp_Text_Date.Text.Substring(3, 3) + Tmp_Text_Date.Text.Substring(0, 3) + Tmp_Text_Date.Text.Substring(6, 4)
    End Sub

    '/****************************** Set Amount on given percentage  ****************************/
    Public Shared Sub Amt_Of_Per(ByRef c_amt_1 As String, ByVal c_per_1 As String, ByVal c_sub_amt As String)
        ' A percentage of 0 leaves c_amt_1 unchanged. Otherwise "2500" at "18" gives 450, stored
        ' back through ByRef as text.
        If Val(c_per_1) <> 0 Then
            c_amt_1 = Val(c_sub_amt) * Val(c_per_1) / 100
        End If
    End Sub

    ''' <summary>
    ''' Val reads the leading number, so "12.5" with format "0.00" becomes "12.50", "1,234" becomes
    ''' "1.00", and text that is not a number becomes "0.00".
    ''' </summary>
    Public Shared Sub SetFormat(ByRef set_txt As String, ByVal set_frmt As String)
        set_txt = Format(Val(set_txt), set_frmt)
    End Sub

    '/****************************** Co. Address Displayed in Print & DisplayForm  ****************************/
    Public Shared Sub Disp_Address(ByVal xqry As String, ByVal xtable As String, ByRef xlbl_adrs As Label, ByRef xlbl_adrs1 As Label, ByRef lbl_adrs_TF As String)
        ' The query must return add_1, add_2, st_name, phone_o, cl_bal, cl_drcr, max_lvl, b_name
        ' and grac_head. If no row comes back, xlbl_adrs1 keeps its old text. The copy into
        ' xlbl_adrs happens only when the flag is exactly "T", which is case-sensitive. A missing
        ' column is caught and shown.
        Dim ds_accademy As DataSet
        Dim da_accademy As SqlDataAdapter
        Call Js_Open_Cn(Evraro_cn)
        Try
            da_accademy = New SqlDataAdapter(xqry, Evraro_cn)
            ds_accademy = New DataSet
            da_accademy.Fill(ds_accademy, xtable)
            If ds_accademy.Tables(xtable).Rows.Count <> 0 Then
                xlbl_adrs1.Text = ds_accademy.Tables(xtable).Rows(0)("add_1").ToString + vbCrLf + _
                                ds_accademy.Tables(xtable).Rows(0)("add_2").ToString + vbCrLf + _
                                 ds_accademy.Tables(xtable).Rows(0)("st_name").ToString + vbCrLf + _
                               ds_accademy.Tables(xtable).Rows(0)("phone_o").ToString + vbCrLf + _
                               "Closing Bal :  " + ds_accademy.Tables(xtable).Rows(0)("cl_bal").ToString + " " + ds_accademy.Tables(xtable).Rows(0)("cl_drcr").ToString + vbCrLf + _
                               "Max Limit   :  " + ds_accademy.Tables(xtable).Rows(0)("max_lvl").ToString + vbCrLf + _
                               ds_accademy.Tables(xtable).Rows(0)("b_name").ToString + vbCrLf + _
                               ds_accademy.Tables(xtable).Rows(0)("grac_head").ToString
            End If
            If lbl_adrs_TF = "T" Then xlbl_adrs.Text = xlbl_adrs1.Text
            da_accademy.Dispose()
            ds_accademy.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Call Js_Clos_Cn(Evraro_cn)
    End Sub

    '/****************************** Transport Name, Address in Print  ****************************/
    Public Shared Sub Disp_Sele_By_Prt(ByVal xqry As String, ByVal xtable As String, _
                                       ByRef xcbo_bname As ComboBox, ByRef xcbo_trns As ComboBox, ByRef xcbo_city As ComboBox, _
                                       ByRef xlbl_adrs As Label, ByVal x_btnClick As Integer)
        ' Always rebuilds the address label from add_1, add_2 and st_name. The bank, transport and
        ' city combos are filled only when x_btnClick is 1. If no row is found, every control
        ' keeps its current text.
        Dim ds_accademy As DataSet
        Dim da_accademy As SqlDataAdapter
        Call Js_Open_Cn(Evraro_cn)
        Try
            da_accademy = New SqlDataAdapter(xqry, Evraro_cn)
            ds_accademy = New DataSet
            da_accademy.Fill(ds_accademy, xtable)
            If ds_accademy.Tables(xtable).Rows.Count <> 0 Then
                If x_btnClick = 1 Then
                    xcbo_bname.Text = ds_accademy.Tables(xtable).Rows(0)("b_name").ToString()
                    xcbo_trns.Text = ds_accademy.Tables(xtable).Rows(0)("trns_name").ToString()
                    xcbo_city.Text = ds_accademy.Tables(xtable).Rows(0)("st_name").ToString()
                End If
                xlbl_adrs.Text = ds_accademy.Tables(xtable).Rows(0)("add_1").ToString.Trim() + vbCrLf + _
                                 ds_accademy.Tables(xtable).Rows(0)("add_2").ToString.Trim() + " , " + _
                                 ds_accademy.Tables(xtable).Rows(0)("st_name").ToString.Trim()

            End If
            da_accademy.Dispose()
            ds_accademy.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & " disp_sele_by_prt ")
        End Try
        Call Js_Clos_Cn(Evraro_cn)
    End Sub



    ''' <summary>
    ''' Puts the form into entry mode: the listed action and navigation buttons are disabled, and
    ''' Save (BTN_SV) and Cancel (BTN_CN) are enabled. Only controls placed directly on the form are
    ''' checked, matched by type name Button or JS1_BUTTON and by control name in any letter case.
    ''' </summary>
    Public Shared Sub BtnNewDisable(ByVal f As System.Windows.Forms.Form)
        For Each xbtn As System.Windows.Forms.Control In f.Controls
            If xbtn.GetType().Name.ToString().ToUpper = "BUTTON" Or xbtn.GetType().Name.ToString().ToUpper = "JS1_BUTTON" Then
                If xbtn.Name.ToString().ToUpper = "BTN_NEW" Or xbtn.Name.ToString().ToUpper = "BTN_EDIT" Or xbtn.Name.ToString().ToUpper = "BTN_FIND" Or _
                   xbtn.Name.ToString().ToUpper = "BTN_FST" Or xbtn.Name.ToString().ToUpper = "BTN_PRV" Or xbtn.Name.ToString().ToUpper = "BTN_NXT" Or xbtn.Name.ToString().ToUpper = "BTN_LST" Or _
                   xbtn.Name.ToString().ToUpper = "BTN_DEL" Or xbtn.Name.ToString().ToUpper = "BTN_EXIT" Or xbtn.Name.ToString().ToUpper = "BTN_PRN" Or xbtn.Name.ToString().ToUpper = "BTN_SP_FIND" Or _
                   xbtn.Name.ToString().ToUpper = "BTN_OPENCLOSE" Then xbtn.Enabled = False
                If xbtn.Name.ToString().ToUpper = "BTN_SV" Or xbtn.Name.ToString().ToUpper = "BTN_CN" Then xbtn.Enabled = True
            End If
        Next xbtn
    End Sub

    ''' <summary>
    ''' Reverses BtnNewDisable: the same action and navigation buttons are enabled, and Save and
    ''' Cancel are disabled.
    ''' </summary>
    Public Shared Sub BtnNewEnable(ByVal f As System.Windows.Forms.Form)
        For Each xbtn As System.Windows.Forms.Control In f.Controls
            If xbtn.GetType().Name.ToString().ToUpper = "BUTTON" Or xbtn.GetType().Name.ToString().ToUpper = "JS1_BUTTON" Then
                If xbtn.Name.ToString().ToUpper = "BTN_NEW" Or xbtn.Name.ToString().ToUpper = "BTN_EDIT" Or xbtn.Name.ToString().ToUpper = "BTN_FIND" Or _
                   xbtn.Name.ToString().ToUpper = "BTN_FST" Or xbtn.Name.ToString().ToUpper = "BTN_PRV" Or xbtn.Name.ToString().ToUpper = "BTN_NXT" Or xbtn.Name.ToString().ToUpper = "BTN_LST" Or _
                   xbtn.Name.ToString().ToUpper = "BTN_DEL" Or xbtn.Name.ToString().ToUpper = "BTN_EXIT" Or xbtn.Name.ToString().ToUpper = "BTN_PRN" Or xbtn.Name.ToString().ToUpper = "BTN_SP_FIND" Or _
                   xbtn.Name.ToString().ToUpper = "BTN_OPENCLOSE" Then xbtn.Enabled = True
                If xbtn.Name.ToString().ToUpper = "BTN_SV" Or xbtn.Name.ToString().ToUpper = "BTN_CN" Then xbtn.Enabled = False
            End If
        Next xbtn
    End Sub

    ''' <summary>
    ''' Leaves only BTN_NEW and BTN_EXIT enabled. Every other matching button on the form, including
    ''' Save and Cancel, is disabled.
    ''' </summary>
    Public Shared Sub BtnNewExit(ByVal f As System.Windows.Forms.Form)
        For Each xbtn As System.Windows.Forms.Control In f.Controls
            If xbtn.GetType().Name.ToString().ToUpper = "BUTTON" Or xbtn.GetType().Name.ToString().ToUpper = "JS1_BUTTON" Then
                If xbtn.Name.ToString().ToUpper = "BTN_NEW" Or xbtn.Name.ToString().ToUpper = "BTN_EXIT" Then
                    xbtn.Enabled = True
                Else
                    xbtn.Enabled = False
                End If
            End If
        Next xbtn
    End Sub

    ''' <summary>
    ''' T equal to "F" or "f" disables the form-level TextBox and JS1_TEXTBOX controls, and any
    ''' other value enables them.
    ''' </summary>
    Public Shared Sub TxtDisable(ByVal f As System.Windows.Forms.Form, ByVal T As String)
        For Each ctlText As System.Windows.Forms.Control In f.Controls
            If ctlText.GetType().Name.ToString().ToUpper = "TEXTBOX" Or ctlText.GetType().Name.ToString().ToUpper = "JS1_TEXTBOX" Then
                If T = "F" Or T = "f" Then
                    ctlText.Enabled = False
                Else
                    ctlText.Enabled = True
                End If
            End If
        Next ctlText
    End Sub

    ''' <summary>
    ''' Goes one level into each GroupBox placed directly on the form. There it switches only
    ''' JS1_TEXTBOX and ComboBox controls, so plain TextBoxes inside the groups are left as they
    ''' are.
    ''' </summary>
    Public Shared Sub TxtDesable_Grp(ByVal f As System.Windows.Forms.Form, ByVal TF As String)
        For Each ctlGrp As System.Windows.Forms.Control In f.Controls
            If ctlGrp.GetType().Name.ToString().ToUpper = "GROUPBOX" Then
                For Each ctlText As System.Windows.Forms.Control In ctlGrp.Controls
                    If ctlText.GetType().Name.ToString().ToUpper = "JS1_TEXTBOX" Or ctlText.GetType().Name.ToString().ToUpper = "COMBOBOX" Then
                        If TF = "F" Or TF = "f" Then
                            ctlText.Enabled = False
                        Else
                            ctlText.Enabled = True
                        End If
                    End If
                Next ctlText
            End If
        Next ctlGrp
    End Sub

    ''' <summary>
    ''' Switches only ComboBoxes placed directly on the form, with the same "F" or "f" rule as
    ''' TxtDisable.
    ''' </summary>
    Public Shared Sub CboDisable(ByVal f As System.Windows.Forms.Form, ByVal T As String)
        For Each xCBo As System.Windows.Forms.Control In f.Controls
            If xCBo.GetType().Name.ToString().ToUpper = "COMBOBOX" Then
                If T = "F" Or T = "f" Then
                    xCBo.Enabled = False
                Else
                    xCBo.Enabled = True
                End If
            End If
        Next xCBo
    End Sub

    ''' <summary>
    ''' Switches the form-level CheckBoxes with the same "F" or "f" rule.
    ''' </summary>
    Public Shared Sub ChkDisable(ByVal f As System.Windows.Forms.Form, ByVal T As String)
        For Each xCBo As System.Windows.Forms.Control In f.Controls
            If xCBo.GetType().Name.ToString().ToUpper = "CHECKBOX" Then
                If T = "F" Or T = "f" Then
                    xCBo.Enabled = False
                Else
                    xCBo.Enabled = True
                End If
            End If
        Next xCBo
    End Sub

    ''' <summary>
    ''' Clears JS1_TEXTBOX and ComboBox text inside GroupBoxes placed directly on the form. TXT_PM_1
    ''' to TXT_PM_6 keep their text.
    ''' </summary>
    Public Shared Sub TxtNull(ByVal f As System.Windows.Forms.Form)
        For Each ctlGrp As System.Windows.Forms.Control In f.Controls
            If ctlGrp.GetType().Name.ToString().ToUpper = "GROUPBOX" Then
                For Each ctlText As System.Windows.Forms.Control In ctlGrp.Controls
                    If ctlText.GetType().Name.ToString().ToUpper = "JS1_TEXTBOX" Or ctlText.GetType().Name.ToString().ToUpper = "COMBOBOX" Then
                        If ctlText.Name.ToUpper = "TXT_PM_1" Or ctlText.Name.ToUpper = "TXT_PM_2" Or ctlText.Name.ToUpper = "TXT_PM_3" Or _
                            ctlText.Name.ToUpper = "TXT_PM_4" Or ctlText.Name.ToUpper = "TXT_PM_5" Or ctlText.Name.ToUpper = "TXT_PM_6" Then
                        Else
                            ctlText.Text = ""
                        End If
                    End If
                Next ctlText
            End If
        Next ctlGrp
    End Sub

    ''' <summary>
    ''' Key handling for a checkbox ListView. Enter checks the selected item. Enter or Escape then
    ''' sends Tab to move focus on and sets the caller's ByRef flag to 2. Left toggles the selected
    ''' item's check, F1 checks every item and F2 unchecks every item. When nothing is selected,
    ''' SelectedItems(0) throws and the error is swallowed, so Enter and Left change no item.
    ''' </summary>
    Public Shared Sub Lst_Vw_All_Keydown(ByRef tmp_keychar, ByRef tmp_lst_vw, ByRef tmp_go_keypress)
        If tmp_keychar.KeyCode = Keys.Enter Or tmp_keychar.KeyCode = Keys.Escape Then
            If tmp_keychar.KeyCode = Keys.Enter Then
                Try
                    tmp_lst_vw.SelectedItems(0).Checked = True
                Catch ex As Exception
                End Try
            End If
            SendKeys.Send("{TAB}")
            tmp_go_keypress = 2
        End If
        If tmp_keychar.KeyCode = Keys.Left Then
            Try
                If tmp_lst_vw.SelectedItems(0).Checked = True Then
                    tmp_lst_vw.SelectedItems(0).Checked = False
                Else
                    tmp_lst_vw.SelectedItems(0).Checked = True
                End If
            Catch ex As Exception
            End Try
        End If
        If tmp_keychar.KeyCode = Keys.F1 Then
            For i = 0 To tmp_lst_vw.Items.Count - 1
                tmp_lst_vw.Items(i).Checked = True
            Next
        End If
        If tmp_keychar.KeyCode = Keys.F2 Then
            For i = 0 To tmp_lst_vw.Items.Count - 1
                tmp_lst_vw.Items(i).Checked = False
            Next
        End If
    End Sub

End Class
