Imports EltaNex.EltaNex

Namespace BusinessLogic
''' <summary>
''' Loads and saves ledger accounts in MST_AC_MAST. An AC_CODE of 0 marks an account that is not yet
''' saved.
''' </summary>
Public Class BLogic_Mst_Ac_Mast
    ''' <summary>
    ''' Created once by the constructor and used only by GetDataObj. SaveDataObj makes its own
    ''' DataAccess for each call and never touches this field.
    ''' </summary>
    Private Obj_DataAccess As DataAccess
    ''' <summary>
    ''' Used only by SaveDataObj. GetDataObj reads whatever table or query the caller names, so
    ''' loading can use a wider source while saving always writes to this one table.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "MST_AC_MAST"
    Public Sub New()

        Obj_DataAccess = New DataAccess

    End Sub
#Region "Function Database Operation"
    ''' <summary>
    ''' P_Table must supply every column read below, including names from other tables such as
    ''' grac_head, st_name, b_name, book, TY_NAME and SALESMN_NAME. Reading a column that is absent
    ''' throws. Only row 0 is used, and no match returns Nothing.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Query As Object) As Objects.Obj_Mst_Ac_Mast
        Dim data As New DataTable
        ' The whole result set comes back, but only the first row is read below, so the caller's
        ' query and its ordering decide which account is returned when several rows match.
        data = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        ' The object is built before the row count is known. It is replaced with Nothing further
        ' down when the query finds no row, so callers must test the result for Nothing before
        ' using it.
        Dim objAddress As New Objects.Obj_Mst_Ac_Mast
        If data.Rows.Count > 0 Then

            ' Text fields go through ToString, so a null column arrives as an empty string rather
            ' than failing.
            objAddress.T_CO_PATH = data.Rows(0)("co_path").ToString
            objAddress.T_CO_CODE = data.Rows(0)("co_code").ToString
            ' Val turns empty text, and so a null column, into 0. It reads only the leading
            ' number, so "12abc" gives 12.
            objAddress.T_AC_CODE = Val(data.Rows(0)("AC_CODE").ToString)
            objAddress.T_AC_NAME = data.Rows(0)("AC_NAME").ToString
            objAddress.T_GRAC_CODE = Val(data.Rows(0)("GRAC_CODE").ToString)
            objAddress.T_ADD_1 = data.Rows(0)("add_1").ToString
            objAddress.T_ADD_2 = data.Rows(0)("add_2").ToString
            objAddress.T_ADD_3 = data.Rows(0)("add_3").ToString
            objAddress.T_ST_CODE = Val(data.Rows(0)("st_code").ToString)
            objAddress.T_DIST = data.Rows(0)("dist").ToString
            objAddress.T_STATE = data.Rows(0)("state").ToString
            objAddress.T_PHONE_O = data.Rows(0)("phone_o").ToString
            objAddress.T_PHONE_R = data.Rows(0)("phone_r").ToString
            objAddress.T_MOBILE = data.Rows(0)("mobile").ToString
            objAddress.T_CST_NO = data.Rows(0)("cst_no").ToString
            objAddress.T_GST_NO = data.Rows(0)("gst_no").ToString
            objAddress.T_PAN_NO = data.Rows(0)("pan_no").ToString
            ' Val reads only a period as the decimal separator. For example, "1250.50" gives
            ' 1250.5, while text with a comma separator stops at the comma.
            objAddress.T_DR_AMT = Val(data.Rows(0)("dr_amt").ToString)
            objAddress.T_CR_AMT = Val(data.Rows(0)("cr_amt").ToString)
            objAddress.T_OP_BAL = Val(data.Rows(0)("op_bal").ToString)
            ' The balance and its debit/credit marker are separate columns, so OP_BAL keeps its
            ' number and OP_DRCR says which side it is on.
            objAddress.T_OP_DRCR = data.Rows(0)("op_drcr").ToString
            objAddress.T_CL_BAL = Val(data.Rows(0)("cl_bal").ToString)
            objAddress.T_CL_DRCR = data.Rows(0)("cl_drcr").ToString
            objAddress.T_BOOK_YN = Val(data.Rows(0)("book_yn").ToString)
            objAddress.T_BOOK_CD = Val(data.Rows(0)("book_cd").ToString)
            objAddress.T_ROW_FINISH = data.Rows(0)("row_finish").ToString
            objAddress.T_VIEW_LOG = Val(data.Rows(0)("view_log").ToString)
            objAddress.T_PAGE_NO = Val(data.Rows(0)("page_no").ToString)
            objAddress.T_CH_STATUS = Val(data.Rows(0)("ch_status").ToString)
            objAddress.T_ABWML_TYPE = data.Rows(0)("abwml_type").ToString
            objAddress.T_DHARA_PER = Val(data.Rows(0)("dhara_per").ToString)
            objAddress.T_INT_PER = Val(data.Rows(0)("int_per").ToString)
            objAddress.T_DUE_DAYS = Val(data.Rows(0)("due_days").ToString)
            objAddress.T_MIN_LVL = Val(data.Rows(0)("min_lvl").ToString)
            objAddress.T_MAX_LVL = Val(data.Rows(0)("max_lvl").ToString)
            objAddress.T_BR_CODE = Val(data.Rows(0)("br_code").ToString)
            objAddress.T_TRNS_CODE = Val(data.Rows(0)("trns_code").ToString)
            objAddress.T_CAPITAL = Val(data.Rows(0)("capital").ToString)
            objAddress.T_MN_UND = data.Rows(0)("mn_und").ToString
            objAddress.T_MN_CODE = Val(data.Rows(0)("mn_code").ToString)
            objAddress.T_HEAD1 = data.Rows(0)("head1").ToString
            objAddress.T_HEAD2 = data.Rows(0)("head2").ToString
            objAddress.T_HEAD3 = data.Rows(0)("head3").ToString
            objAddress.T_INCLUD_TAX = data.Rows(0)("includ_tax").ToString
            objAddress.T_DTL_SMRY = data.Rows(0)("dtl_smry").ToString
            objAddress.T_TAX_RETAIL = data.Rows(0)("tax_retail").ToString
            objAddress.T_FADD_1 = data.Rows(0)("fadd_1").ToString
            objAddress.T_FADD_2 = data.Rows(0)("fadd_2").ToString
            objAddress.T_FST_NAME = data.Rows(0)("fst_name").ToString
            objAddress.T_FDIST = data.Rows(0)("fdist").ToString
            objAddress.T_FSTATE = data.Rows(0)("fstate").ToString
            objAddress.T_FPHONE = data.Rows(0)("fphone").ToString
            objAddress.T_FMOBILE = data.Rows(0)("fmobile").ToString
            objAddress.T_EMAIL = data.Rows(0)("email").ToString
            objAddress.T_WEBSITE = data.Rows(0)("website").ToString
            objAddress.T_TT_SALE = Val(data.Rows(0)("tt_sale").ToString)
            objAddress.T_TDS_PER = Val(data.Rows(0)("tds_per").ToString)
            objAddress.T_EDU_PER = Val(data.Rows(0)("edu_per").ToString)
            objAddress.T_SUR_PER = Val(data.Rows(0)("sur_per").ToString)
            objAddress.T_ADD_PER = Val(data.Rows(0)("add_per").ToString)
            objAddress.T_AC_ID = data.Rows(0)("ac_id").ToString
            objAddress.T_TIK_UN = Val(data.Rows(0)("tik_un").ToString)
            objAddress.T_AC_ALIAS = data.Rows(0)("ac_alias").ToString
            objAddress.T_IDX_CD = Val(data.Rows(0)("idx_cd").ToString)
            objAddress.T_CONTACT_PERSON = data.Rows(0)("contact_person").ToString
            objAddress.T_AC_BANK_1 = data.Rows(0)("ac_bank_1").ToString
            objAddress.T_AC_BANK_2 = data.Rows(0)("ac_bank_2").ToString
            objAddress.T_AC_NO_1 = data.Rows(0)("ac_no_1").ToString
            objAddress.T_AC_NO_2 = data.Rows(0)("ac_no_2").ToString
            objAddress.T_BRK_COMMI = data.Rows(0)("brk_commi").ToString
            objAddress.T_STATE_CODE = Val(data.Rows(0)("state_code").ToString)
            objAddress.T_NW_GST_NO = data.Rows(0)("nw_gst_no").ToString
            objAddress.T_TY_CODE = Val(data.Rows(0)("ty_code").ToString)
            objAddress.T_TCS_PER = Val(data.Rows(0)("TCS_PER").ToString)
            ' The date is kept as text in whatever form ToString gives. SaveDataObj writes this
            ' same text back into CREATE_DATE unless it starts with a space.
            objAddress.T_CREATE_DATE = data.Rows(0)("CREATE_DATE").ToString
            objAddress.T_SALESMN_CODE = Val(data.Rows(0)("SALESMN_CODE").ToString)
            objAddress.T_AREA_CODE = Val(data.Rows(0)("AREA_CODE").ToString)
            ' A null E_COMM becomes an empty string, which CBool cannot convert, so it is read
            ' as 0. "True", "False" and numeric text convert.
            If data.Rows(0)("E_COMM").ToString <> "" AndAlso CBool(data.Rows(0)("E_COMM").ToString) = True Then
                ' E_COMM is held as 1 or 0, and SaveDataObj writes that number straight back into
                ' the E_COMM column.
                objAddress.T_E_COMM = 1
            Else
                objAddress.T_E_COMM = 0
            End If
            objAddress.T_AGCY_OP_BAL = Val(data.Rows(0)("agcy_op_bal").ToString)
            objAddress.T_AGCY_OP_DRCR = data.Rows(0)("agcy_op_drcr").ToString
            objAddress.T_AC_STATUS = data.Rows(0)("AC_STATUS").ToString
            objAddress.T_AC_STATUS_NOTE = data.Rows(0)("AC_STATUS_NOTE").ToString
            objAddress.T_REMARK_1 = data.Rows(0)("REMARK_1").ToString
            ' Of the fields read from here to the end, SaveDataObj writes back only adhar_no,
            ' HSN_CODE, MSME_NO, MSME_TYPE and EWAY_PASS. The rest are names from linked tables
            ' and serve only for display.
            objAddress.T_GRAC_HEAD = data.Rows(0)("grac_head").ToString
            objAddress.T_ST_NAME = data.Rows(0)("st_name").ToString
            objAddress.T_BROKER_NAME = data.Rows(0)("b_name").ToString
            objAddress.T_TRNS_NAME = data.Rows(0)("trns_name").ToString
            objAddress.T_MN_NAME = data.Rows(0)("mn_name").ToString
            objAddress.T_BOOK = data.Rows(0)("book").ToString
            objAddress.T_ADHAR_NO = data.Rows(0)("adhar_no").ToString
            objAddress.T_HSN_CODE = data.Rows(0)("HSN_CODE").ToString
            objAddress.T_MSME_NO = data.Rows(0)("MSME_NO").ToString
            objAddress.T_MSME_TYPE = data.Rows(0)("MSME_TYPE").ToString
            objAddress.T_TY_NAME = data.Rows(0)("TY_NAME").ToString
            objAddress.T_EWAY_PASS = data.Rows(0)("EWAY_PASS").ToString
            objAddress.T_SALESMN_NAME = data.Rows(0)("SALESMN_NAME").ToString
            objAddress.T_AREA_NAME = data.Rows(0)("AREA_NAME").ToString
        Else
            objAddress = Nothing
        End If
        Return objAddress
    End Function
    ''' <summary>
    ''' Returns 1 when saved, -1 when a nonzero AC_CODE has no stored row, and 0 when an exception
    ''' was shown to the user.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As Objects.Obj_Mst_Ac_Mast) As Integer
        Dim data As DataTable
        Dim nRow As DataRow
        Dim objDataAccess As DataAccess = Nothing
        Try
            ' A fresh DataAccess is made for every save. The row it fetches, the update and any
            ' rollback all go through this one instance.
            objDataAccess = New DataAccess
            ' A nonzero code means an existing account. The stored row is fetched and edited in
            ' place, so DataTableUpdate sees it as modified rather than new.
            If objAddress.T_AC_CODE <> 0 Then
                ' The key is passed as text, for example an AC_CODE of 311 is sent as "311".
                data = objDataAccess.GetRecordsByKeyValue(TABLE_NAME, "AC_CODE", objAddress.T_AC_CODE.ToString)
                ' This return happens before any column is written. The Finally block still runs,
                ' but the Catch does not, so no rollback or message follows.
                If data Is Nothing OrElse data.Rows.Count = 0 Then Return -1
                nRow = data.Rows(0)
            Else
                ' For a new account, NewRow gives a detached row with this table's columns. It
                ' stays out of data until its AC_CODE is settled further down.
                data = objDataAccess.GetSchema(TABLE_NAME)
                nRow = data.NewRow
            End If
            ' Each assignment needs the column to exist and the value to fit the column type. A
            ' missing column or a value that cannot convert throws, which sends control to the
            ' Catch and a return of 0.
            nRow("CO_PATH") = objAddress.T_CO_PATH
            ' CO_CODE always comes from ccc_co_code, so the T_CO_CODE loaded by GetDataObj is
            ' never written back.
            nRow("CO_CODE") = ccc_co_code
            nRow("GRAC_CODE") = objAddress.T_GRAC_CODE
            ' For a new account this is still 0 and is replaced below.
            nRow("AC_CODE") = objAddress.T_AC_CODE
            nRow("AC_NAME") = objAddress.T_AC_NAME
            nRow("ADD_1") = objAddress.T_ADD_1
            nRow("ADD_2") = objAddress.T_ADD_2
            nRow("ADD_3") = objAddress.T_ADD_3
            nRow("ST_CODE") = objAddress.T_ST_CODE
            nRow("DIST") = objAddress.T_DIST
            nRow("STATE") = objAddress.T_STATE
            nRow("PHONE_O") = objAddress.T_PHONE_O
            nRow("PHONE_R") = objAddress.T_PHONE_R
            nRow("MOBILE") = objAddress.T_MOBILE
            nRow("CST_NO") = objAddress.T_CST_NO
            nRow("GST_NO") = objAddress.T_GST_NO
            nRow("PAN_NO") = objAddress.T_PAN_NO
            nRow("DR_AMT") = objAddress.T_DR_AMT
            nRow("CR_AMT") = objAddress.T_CR_AMT
            nRow("OP_BAL") = objAddress.T_OP_BAL
            nRow("OP_DRCR") = objAddress.T_OP_DRCR
            nRow("CL_BAL") = objAddress.T_CL_BAL
            nRow("CL_DRCR") = objAddress.T_CL_DRCR
            nRow("BOOK_YN") = objAddress.T_BOOK_YN
            nRow("BOOK_CD") = objAddress.T_BOOK_CD
            nRow("ROW_FINISH") = objAddress.T_ROW_FINISH
            nRow("VIEW_LOG") = objAddress.T_VIEW_LOG
            nRow("PAGE_NO") = objAddress.T_PAGE_NO
            nRow("CH_STATUS") = objAddress.T_CH_STATUS
            nRow("ABWML_TYPE") = objAddress.T_ABWML_TYPE
            nRow("DHARA_PER") = objAddress.T_DHARA_PER
            nRow("INT_PER") = objAddress.T_INT_PER
            nRow("DUE_DAYS") = objAddress.T_DUE_DAYS
            nRow("MIN_LVL") = objAddress.T_MIN_LVL
            nRow("MAX_LVL") = objAddress.T_MAX_LVL
            nRow("BR_CODE") = objAddress.T_BR_CODE
            nRow("TRNS_CODE") = objAddress.T_TRNS_CODE
            nRow("CAPITAL") = objAddress.T_CAPITAL
            nRow("MN_UND") = objAddress.T_MN_UND
            nRow("MN_CODE") = objAddress.T_MN_CODE
            nRow("HEAD1") = objAddress.T_HEAD1
            nRow("HEAD2") = objAddress.T_HEAD2
            nRow("HEAD3") = objAddress.T_HEAD3
            nRow("INCLUD_TAX") = objAddress.T_INCLUD_TAX
            nRow("DTL_SMRY") = objAddress.T_DTL_SMRY
            nRow("TAX_RETAIL") = objAddress.T_TAX_RETAIL
            nRow("FADD_1") = objAddress.T_FADD_1
            nRow("FADD_2") = objAddress.T_FADD_2
            nRow("FST_NAME") = objAddress.T_FST_NAME
            nRow("FDIST") = objAddress.T_FDIST
            nRow("FSTATE") = objAddress.T_FSTATE
            nRow("FPHONE") = objAddress.T_FPHONE
            nRow("FMOBILE") = objAddress.T_FMOBILE
            nRow("EMAIL") = objAddress.T_EMAIL
            nRow("WEBSITE") = objAddress.T_WEBSITE
            nRow("TT_SALE") = objAddress.T_TT_SALE
            nRow("TDS_PER") = objAddress.T_TDS_PER
            nRow("EDU_PER") = objAddress.T_EDU_PER
            nRow("SUR_PER") = objAddress.T_SUR_PER
            nRow("ADD_PER") = objAddress.T_ADD_PER
            nRow("AC_ID") = objAddress.T_AC_ID
            nRow("TIK_UN") = objAddress.T_TIK_UN
            nRow("AC_ALIAS") = objAddress.T_AC_ALIAS
            nRow("IDX_CD") = objAddress.T_IDX_CD
            nRow("CONTACT_PERSON") = objAddress.T_CONTACT_PERSON
            nRow("AC_BANK_1") = objAddress.T_AC_BANK_1
            nRow("AC_BANK_2") = objAddress.T_AC_BANK_2
            nRow("AC_NO_1") = objAddress.T_AC_NO_1
            nRow("AC_NO_2") = objAddress.T_AC_NO_2
            nRow("BRK_COMMI") = objAddress.T_BRK_COMMI
            nRow("STATE_CODE") = objAddress.T_STATE_CODE
            nRow("ADHAR_NO") = objAddress.T_ADHAR_NO
            nRow("NW_GST_NO") = objAddress.T_NW_GST_NO
            nRow("TY_CODE") = objAddress.T_TY_CODE
            nRow("EWAY_PASS") = objAddress.T_EWAY_PASS
            nRow("TCS_PER") = objAddress.T_TCS_PER
            nRow("SALESMN_CODE") = objAddress.T_SALESMN_CODE
            nRow("AREA_CODE") = objAddress.T_AREA_CODE
            ' E_COMM is written as the 1 or 0 that GetDataObj produced, not as the text read from
            ' the column.
            nRow("E_COMM") = objAddress.T_E_COMM
            nRow("AGCY_OP_BAL") = objAddress.T_AGCY_OP_BAL
            nRow("AGCY_OP_DRCR") = objAddress.T_AGCY_OP_DRCR
            nRow("AC_STATUS") = objAddress.T_AC_STATUS
            ' These two columns are cleared on every save, so values read into T_AC_STATUS_NOTE
            ' and T_REMARK_1 do not survive an edit.
            nRow("AC_STATUS_NOTE") = ""
            nRow("REMARK_1") = ""
            nRow("HSN_CODE") = objAddress.T_HSN_CODE
            nRow("MSME_NO") = objAddress.T_MSME_NO
            nRow("MSME_TYPE") = objAddress.T_MSME_TYPE
            ' A date starting with a space leaves CREATE_DATE as it is. An empty string makes
            ' Substring throw, and the outer Catch then returns 0.
            If Not objAddress.T_CREATE_DATE.ToString.Substring(0, 1) = " " Then nRow("CREATE_DATE") = objAddress.T_CREATE_DATE
            ' Only a new row needs a code and needs adding to data. An edited row is already part
            ' of data from the fetch above.
            If objAddress.T_AC_CODE = 0 Then
                ' maxCode holds the highest existing AC_CODE. The new row gets one more unless the
                ' name sets the code below.
                Dim maxCode As Long = objDataAccess.GetMaxID(TABLE_NAME, "AC_CODE")
                ' Val returns a Double, and storing it in this Integer rounds it. A number too
                ' large for Integer throws inside the Try below and ends as 0, which falls back to
                ' maxCode plus one.
                Dim xyz As Integer = 0
                Try
                    ' A name of the form "XYZ" plus a number asks for that number as the code. For
                    ' example, "XYZ125" gives 125 and "XYZ12A" gives 12. The check is
                    ' case-sensitive. Names shorter than three characters throw, and the inner
                    ' Catch treats them as 0.
                    If objAddress.T_AC_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                        ' A name of just "XYZ" leaves an empty tail, which Val reads as 0, so the
                        ' code again becomes maxCode plus one.
                        xyz = Val(objAddress.T_AC_NAME.ToString.Substring(3, objAddress.T_AC_NAME.Length - 3).ToString)
                    End If
                Catch ex As Exception
                    xyz = 0
                End Try
                ' When no code comes from the name, the code is the highest existing AC_CODE plus
                ' one. For example, a highest code of 310 gives 311.
                If xyz = 0 Then
                    nRow("AC_CODE") = maxCode + 1
                Else
                    ' The number taken from the name is used as it stands, with no lookup against
                    ' maxCode or existing rows.
                    nRow("AC_CODE") = xyz
                End If
                ' The row is added only after AC_CODE is set, so the table never holds a new row
                ' that still carries code 0.
                data.Rows.Add(nRow)
            End If
            ' data holds the single edited or added row, and the select text names the whole table
            ' for the update.
            objDataAccess.DataTableUpdate("Select * from " & TABLE_NAME, data)
            ' The code written to the row is copied back into the object. A new account therefore
            ' leaves with its assigned code, and saving the same object again takes the update
            ' path instead of inserting a second row.
            objAddress.T_AC_CODE = nRow("AC_CODE")
            Return 1
        Catch ex As Exception
            ' Any failure after the DataAccess is created, including the CREATE_DATE Substring and
            ' bad column values, comes here. The rollback goes through the same instance that ran
            ' the update.
            objDataAccess.RollbackTransaction()
            ' The error is shown in a dialog rather than passed on, so callers see only the return
            ' value of 0.
            MsgBox(ex.Message)
            Return 0
        Finally
            ' Runs after every exit, including the early return of -1 and the normal return of 1.
            data = Nothing
            nRow = Nothing
            objDataAccess = Nothing
        End Try
    End Function
#End Region


End Class
End Namespace
