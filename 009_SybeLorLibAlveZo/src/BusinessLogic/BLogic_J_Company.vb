' Reads and writes company records in the J_COMPANY table, converting between a DataTable row and
' an Obj_J_Company object. GetDataObj fetches rows through the without-copath data access, copies
' the first row column by column into a new object, and returns Nothing when nothing matches.
' SaveDataObj goes the other way. It edits the stored row when the company code is nonzero, or
' builds a new row from the table schema when it is zero. It then fills the row from the object
' and writes it back with DataTableUpdate. SaveData_Master_Table pushes an arbitrary caller-built
' DataTable to a named table the same way.
Imports SybeLor.LibAlveZo.Objects
Imports EltaNex.EltaNex
Namespace BusinessLogic
    Public Class BLogic_J_Company
        ''' <summary>
        ''' Supplies the schema for new rows and performs the final DataTableUpdate in SaveDataObj.
        ''' </summary>
        private	Obj_DataAccess As DataAccess
        ''' <summary>
        ''' Used by GetDataObj. SaveDataObj declares a local of the same name, which hides this
        ''' field inside that method.
        ''' </summary>
        private	Obj_DataAccess_Without_Copath As DataAccess_Without_Copath
        Private Shared ReadOnly TABLE_NAME As String = "J_COMPANY"

        Public Sub New()
            Obj_DataAccess = New DataAccess()
            Obj_DataAccess_Without_Copath = New DataAccess_Without_Copath()
        End Sub
        ' Methods to insert, retrieve, and update Obj_J_Company data
        Public Function GetDataObj(ByVal P_Table, ByVal P_Column, ByVal P_Query) As Obj_J_Company

            Dim dt As New DataTable
            ' All columns ("*") are requested for rows where P_Column matches P_Query. Every
            ' column name read below must exist in the result, or the row indexer throws.
            dt = Obj_DataAccess_Without_Copath.GetRecordsByColumn_Without_CoPath(P_Table, "*", P_Column, P_Query)

            Dim objAddress As New Obj_J_Company
            ' Only row 0 is used, so when the query matches several companies the rest are
            ' ignored.
            If dt.Rows.Count > 0 Then
                objAddress.T_CO_CODE = dt.Rows(0)("co_code").ToString
                objAddress.T_CO_PATH = dt.Rows(0)("co_path").ToString
                objAddress.T_CO_SHORT = dt.Rows(0)("co_short").ToString
                objAddress.T_CO_NAME = dt.Rows(0)("co_name").ToString
                objAddress.T_CO_NAME_1 = dt.Rows(0)("co_name_1").ToString
                objAddress.T_CO_SIGNATURE = dt.Rows(0)("co_signature").ToString
                objAddress.T_CO_DESIGNATION = dt.Rows(0)("co_designation").ToString
                objAddress.T_CO_WORK = dt.Rows(0)("co_work").ToString
                objAddress.T_CO_ADD_1 = dt.Rows(0)("co_add_1").ToString
                objAddress.T_CO_ADD_2 = dt.Rows(0)("co_add_2").ToString
                objAddress.T_CO_CITY = dt.Rows(0)("co_city").ToString
                objAddress.T_CO_PHONE_1 = dt.Rows(0)("co_phone_1").ToString
                objAddress.T_CO_PHONE_2 = dt.Rows(0)("co_phone_2").ToString
                objAddress.T_CO_PHONE_3 = dt.Rows(0)("co_phone_3").ToString
                objAddress.T_CO_FAX_1 = dt.Rows(0)("co_fax_1").ToString
                objAddress.T_CO_MOBILE_1 = dt.Rows(0)("co_mobile_1").ToString
                objAddress.T_CO_EMAIL = dt.Rows(0)("co_email").ToString
                objAddress.T_CO_WEBSITE = dt.Rows(0)("co_website").ToString
                objAddress.T_CO_PAN_NO = dt.Rows(0)("co_pan_no").ToString
                objAddress.T_CO_GST_NO = dt.Rows(0)("co_gst_no").ToString
                objAddress.T_CO_CST_NO = dt.Rows(0)("co_cst_no").ToString
                objAddress.T_CO_SLTAX_NO = dt.Rows(0)("co_sltax_no").ToString
                objAddress.T_FROM_DATE = dt.Rows(0)("from_date").ToString
                objAddress.T_TO_DATE = dt.Rows(0)("to_date").ToString
                objAddress.T_VIEW_LOG = dt.Rows(0)("view_log").ToString
                objAddress.T_VW_SELECT = dt.Rows(0)("vw_select").ToString
                ' Val keeps the leading numeric part of the text. A null column's ToString gives
                ' an empty string, which Val turns into 0, so "1" becomes 1 and an empty value
                ' becomes 0.
                objAddress.T_CO_YR_CLOSE_YN = Val(dt.Rows(0)("CO_YR_CLOSE_YN").ToString)
                objAddress.T_NEXT_YR_CO_CODE = Val(dt.Rows(0)("NEXT_YR_CO_CODE").ToString)
                objAddress.T_LAST_YR_CO_CODE = Val(dt.Rows(0)("LAST_YR_CO_CODE").ToString)
                objAddress.T_MAIN_MST_YN = dt.Rows(0)("main_mst_yn").ToString
                objAddress.T_DSP_ON_SCREEN_YN = dt.Rows(0)("dsp_on_screen_yn").ToString
                objAddress.T_CO_F_ADD1 = dt.Rows(0)("co_f_add1").ToString
                objAddress.T_CO_F_ADD2 = dt.Rows(0)("co_f_add2").ToString
                objAddress.T_CO_F_CITY = dt.Rows(0)("co_f_city").ToString
                objAddress.T_CO_TYPE = dt.Rows(0)("co_type").ToString
                objAddress.T_CO_EMAIL_PASS = dt.Rows(0)("co_email_pass").ToString
                objAddress.T_CO_TAN_NO = dt.Rows(0)("co_tan_no").ToString
                objAddress.T_CO_BANK_DETAIL = dt.Rows(0)("co_bank_detail").ToString
                objAddress.T_CO_STATE_CODE = dt.Rows(0)("co_state_code").ToString
                objAddress.T_CO_ADHAR_NO = dt.Rows(0)("co_adhar_no").ToString
                objAddress.T_CO_NW_GST_NO = dt.Rows(0)("co_nw_gst_no").ToString
                objAddress.T_CO_PINCODE = dt.Rows(0)("CO_PINCODE").ToString
                objAddress.T_CO_E_USER_ID = dt.Rows(0)("CO_E_USER_ID").ToString
                objAddress.T_CO_E_USER_PASS = dt.Rows(0)("CO_E_USER_PASS").ToString
                objAddress.T_CO_NEXTYEAR_DB = dt.Rows(0)("CO_NEXTYEAR_DB").ToString
                objAddress.T_CO_APPL_TCS = dt.Rows(0)("CO_APPL_TCS").ToString
                objAddress.T_CO_APPL_TDS = dt.Rows(0)("CO_APPL_TDS").ToString
                objAddress.T_CO_PREVYEAR_DB = dt.Rows(0)("CO_PREVYEAR_DB").ToString
            Else
                ' No match yields Nothing rather than an empty object, so callers must test for
                ' Nothing before using the result.
                objAddress = Nothing
            End If
            Return objAddress
        End Function

        ''' <summary>
        ''' Returns 1 after a successful write, -1 when a nonzero code matches no stored row, and 0
        ''' when any step throws. In the 0 case a message box shows the error.
        ''' </summary>
        Public Function SaveDataObj(ByVal objAddress As Obj_J_Company) As Integer
            Dim dt As DataTable
            Dim dr As DataRow
            Dim Obj_DataAccess_Without_Copath As DataAccess_Without_Copath = Nothing
            Try
                Obj_DataAccess_Without_Copath = New DataAccess_Without_Copath()
                ' A code of zero selects insert. If T_CO_CODE does not convert to a number, CDbl
                ' throws and the method lands in the Catch, returning 0.
                If Not CDbl(objAddress.T_CO_CODE) = 0 Then
                    dt = Obj_DataAccess_Without_Copath.GetRecordsByKeyValue_Without_CoPath(TABLE_NAME, "co_code", objAddress.T_CO_CODE.ToString)
                    If dt Is Nothing OrElse dt.Rows.Count = 0  Then
                        Return -1
                    End If
                    dr = dt.Rows(0)
                Else
                    ' The schema table gives NewRow the full column layout. The new row is not
                    ' part of dt until Rows.Add further down.
                    dt = Obj_DataAccess.GetSchema(TABLE_NAME)
                    dr = dt.NewRow()
                End If
                ' For a new company this writes the incoming 0. That value is replaced once the
                ' next free code has been computed.
                dr("CO_CODE") = objAddress.T_CO_CODE
                dr("CO_PATH") = CStr(objAddress.T_CO_PATH)
                dr("CO_SHORT") = CStr(objAddress.T_CO_SHORT)
                dr("CO_NAME") = CStr(objAddress.T_CO_NAME)
                dr("CO_NAME_1") = CStr(objAddress.T_CO_NAME_1)
                dr("CO_SIGNATURE") = CStr(objAddress.T_CO_SIGNATURE)
                dr("CO_DESIGNATION") = CStr(objAddress.T_CO_DESIGNATION)
                dr("CO_WORK") = CStr(objAddress.T_CO_WORK)
                dr("CO_ADD_1") = CStr(objAddress.T_CO_ADD_1)
                dr("CO_ADD_2") = CStr(objAddress.T_CO_ADD_2)
                dr("CO_CITY") = CStr(objAddress.T_CO_CITY)
                dr("CO_PHONE_1") = CStr(objAddress.T_CO_PHONE_1)
                dr("CO_PHONE_2") = CStr(objAddress.T_CO_PHONE_2)
                dr("CO_PHONE_3") = CStr(objAddress.T_CO_PHONE_3)
                dr("CO_FAX_1") = CStr(objAddress.T_CO_FAX_1)
                dr("CO_MOBILE_1") = CStr(objAddress.T_CO_MOBILE_1)
                dr("CO_EMAIL") = CStr(objAddress.T_CO_EMAIL)
                dr("CO_WEBSITE") = CStr(objAddress.T_CO_WEBSITE)
                dr("CO_PAN_NO") = CStr(objAddress.T_CO_PAN_NO)
                dr("CO_GST_NO") = CStr(objAddress.T_CO_GST_NO)
                dr("CO_CST_NO") = CStr(objAddress.T_CO_CST_NO)
                dr("CO_SLTAX_NO") = CStr(objAddress.T_CO_SLTAX_NO)
                dr("FROM_DATE") = CStr(objAddress.T_FROM_DATE)
                dr("TO_DATE") = CStr(objAddress.T_TO_DATE)
                dr("VIEW_LOG") = objAddress.T_VIEW_LOG
                dr("VW_SELECT") = objAddress.T_VW_SELECT
                ' The year-close flag, next/last year codes and MAIN_MST_YN are written only on
                ' insert. On update the stored values are kept whatever the object holds.
                If CDbl(objAddress.T_CO_CODE) = 0 Then
                    dr("CO_YR_CLOSE_YN") = CInt(objAddress.T_CO_YR_CLOSE_YN)
                    dr("NEXT_YR_CO_CODE") = CInt(objAddress.T_NEXT_YR_CO_CODE)
                    dr("LAST_YR_CO_CODE") = CInt(objAddress.T_LAST_YR_CO_CODE)
                    dr("MAIN_MST_YN") = objAddress.T_MAIN_MST_YN
                End If
                dr("DSP_ON_SCREEN_YN") = objAddress.T_DSP_ON_SCREEN_YN
                dr("CO_F_ADD1") = CStr(objAddress.T_CO_F_ADD1)
                dr("CO_F_ADD2") = CStr(objAddress.T_CO_F_ADD2)
                dr("CO_F_CITY") = CStr(objAddress.T_CO_F_CITY)
                dr("CO_TYPE") = CStr(objAddress.T_CO_TYPE)
                dr("CO_EMAIL_PASS") = CStr(objAddress.T_CO_EMAIL_PASS)
                dr("CO_TAN_NO") = CStr(objAddress.T_CO_TAN_NO)
                dr("CO_BANK_DETAIL") = CStr(objAddress.T_CO_BANK_DETAIL)
                ' CInt throws on a non-numeric state code, which ends the save with 0.
                dr("CO_STATE_CODE") = CInt(objAddress.T_CO_STATE_CODE)
                dr("CO_NW_GST_NO") = CStr(objAddress.T_CO_NW_GST_NO)
                dr("CO_ADHAR_NO") = CStr(objAddress.T_CO_ADHAR_NO)
                dr("CO_PINCODE") = CStr(objAddress.T_CO_PINCODE)
                dr("CO_E_USER_ID") = CStr(objAddress.T_CO_E_USER_ID)
                dr("CO_E_USER_PASS") = CStr(objAddress.T_CO_E_USER_PASS)
                dr("CO_NEXTYEAR_DB") = CStr(objAddress.T_CO_NEXTYEAR_DB)
                dr("CO_APPL_TCS") = CStr(objAddress.T_CO_APPL_TCS)
                dr("CO_APPL_TDS") = CStr(objAddress.T_CO_APPL_TDS)
                dr("CO_PREVYEAR_DB") = CStr(objAddress.T_CO_PREVYEAR_DB)
                Dim Dt_upd As Date
            
                ' CDate parses T_FROM_DATE with the current culture and throws on unparseable
                ' text. Both year columns get the same value; a from-date in 2023 stores 2023 in
                ' each.
                Dt_upd = CDate(objAddress.T_FROM_DATE)
                dr("FROM_YEAR") = Year(Dt_upd)
                dr("FROM_YEAR_INT") = Year(Dt_upd)
                
                If CDbl(objAddress.T_CO_CODE) = 0 Then
                    ' Takes the highest co_code among rows with co_code<>0 and stores it on the
                    ' object as text. With a highest code of 7, T_CO_CODE becomes "7", and the
                    ' next line gives the new row 8. The object therefore keeps 7, not the saved
                    ' code.
                    objAddress.T_CO_CODE =  CStr(Obj_DataAccess_Without_Copath.GetMaxID_ByQuery_Without_CoPath(TABLE_NAME, "co_code", "co_code<>0"))
                    dr("co_code") = CDbl(objAddress.T_CO_CODE) + 1
                    ' Only a new row needs adding. A fetched row already belongs to dt, and its
                    ' edits are tracked by the row's state.
                    dt.Rows.Add(dr)
                End If
                ' The same call covers insert and update, because dt holds either the added row or
                ' the modified fetched row.
                Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, dt)
                
                Return 1
            Catch ex As Exception
                ' Errors are not rethrown. Callers learn of failure only through the 0 return
                ' value, after the rollback and the message box.
                Obj_DataAccess_Without_Copath.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                dt = Nothing
                dr = Nothing
                Obj_DataAccess_Without_Copath = Nothing
            End Try
        End Function

        ''' <summary>
        ''' The parameters are untyped, so calls on them bind late. The table name is concatenated
        ''' into the SELECT text. Whatever pending changes P_Data_Table carries are written, and the
        ''' method returns 1 on success or 0 after a rollback and message box.
        ''' </summary>
        Public Function SaveData_Master_Table(P_DataBase_Table, P_Data_Table) As Integer
            Dim OBJDataAccess As DataAccess = Nothing
            Try
                OBJDataAccess = New DataAccess()
                OBJDataAccess.DataTableUpdate("Select * from " & P_DataBase_Table, P_Data_Table)
                Return 1
            Catch ex As Exception
                OBJDataAccess.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                OBJDataAccess = Nothing
            End Try
        End Function
    End Class
End Namespace
