' Maps cheque opening entries in MST_CHQ_OPENING to and from Obj_Mst_Chq_Opening objects through
' one DataAccess layer. GetDataObj fills an object from the first row that a caller-supplied query
' returns, including name columns that are only read. SaveDataObj updates the row keyed by a
' nonzero ENT_NO, or inserts a new row numbered one past the current maximum. It stamps the
' company path from ccc_co_path and reports the outcome as 1, 0 or -1.
Imports EltaNex.EltaNex

Namespace BusinessLogic
Public Class BLogic_Mst_Chq_Opening
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_CHQ_OPENING"
    Private Shared ReadOnly TABLE_VW_NAME As String = "VW_MST_CHQ_OPENING"
    Public Sub New()

        Obj_DataAccess = New DataAccess

    End Sub
#Region "Function Database Operation"
    ''' <summary>
    ''' P_Table and P_Query go straight to GetRecordsByQuery. The source must expose book, ac_name
    ''' and pbank as well as the table's own columns, because a missing column makes the row lookup
    ''' throw. Numeric fields pass through Val, so blank or non-numeric text becomes 0, while dates
    ''' and flags stay as text.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Query As Object) As Objects.Obj_Mst_Chq_Opening
        Dim data As New DataTable
        data = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
        Dim objAddress As New Objects.Obj_Mst_Chq_Opening
        If data.Rows.Count > 0 Then

            objAddress.T_CO_PATH = data.Rows(0)("co_path").ToString
            objAddress.T_ENT_NO = Val(data.Rows(0)("ent_no").ToString)
            objAddress.T_SRAL_NO = Val(data.Rows(0)("sral_no").ToString)
            objAddress.T_CSRAL_NO = data.Rows(0)("csral_no").ToString
            objAddress.T_NCSRAL_NO = data.Rows(0)("ncsral_no").ToString
            objAddress.T_REC_PAY = data.Rows(0)("rec_pay").ToString
            objAddress.T_TR_CODE = Val(data.Rows(0)("tr_code").ToString)
            objAddress.T_AC_CODE = Val(data.Rows(0)("ac_code").ToString)
            objAddress.T_REC_DATE = data.Rows(0)("rec_date").ToString
            objAddress.T_REC_AMT = Val(data.Rows(0)("rec_amt").ToString)
            objAddress.T_ACC_BILL = data.Rows(0)("acc_bill").ToString
            objAddress.T_REMARK_1 = data.Rows(0)("remark_1").ToString
            objAddress.T_REMARK_2 = data.Rows(0)("remark_2").ToString
            objAddress.T_CHQ_NO = data.Rows(0)("chq_no").ToString
            objAddress.T_CHQ_DATE = data.Rows(0)("chq_date").ToString
            objAddress.T_CHQ_CODE = Val(data.Rows(0)("chq_code").ToString)
            objAddress.T_CHQ_STK = data.Rows(0)("chq_stk").ToString
            objAddress.T_SLIP_NO = data.Rows(0)("slip_no").ToString
            objAddress.T_CHQ_RETURN = data.Rows(0)("chq_return").ToString
            objAddress.T_RT_DATE = data.Rows(0)("rt_date").ToString
            objAddress.T_PEND = data.Rows(0)("pend").ToString
            objAddress.T_INT_BRANCH_NO = data.Rows(0)("int_branch_no").ToString
            objAddress.T_BOOK_NAME = data.Rows(0)("book").ToString
            objAddress.T_AC_NAME = data.Rows(0)("ac_name").ToString
            objAddress.T_PARTY_BANK = data.Rows(0)("pbank").ToString

        Else
            ' No row gives Nothing rather than an empty object, so callers must check the result
            ' before use.
            objAddress = Nothing
        End If
        Return objAddress
    End Function
    Public Function SaveDataObj(ByVal objAddress As Objects.Obj_Mst_Chq_Opening) As Integer
        Dim data As DataTable
        Dim nRow As DataRow
        Dim objDataAccess As DataAccess = Nothing
        Try
            objDataAccess = New DataAccess
            ' ENT_NO is the key: nonzero means edit an existing entry, and if that entry is gone
            ' the method returns -1 without writing.
            If objAddress.T_ENT_NO <> 0 Then
                data = objDataAccess.GetRecordsByKeyValue(TABLE_NAME, "ENT_NO", objAddress.T_ENT_NO.ToString)
                If data Is Nothing OrElse data.Rows.Count = 0 Then Return -1
                nRow = data.Rows(0)
            Else
                data = objDataAccess.GetSchema(TABLE_NAME)
                nRow = data.NewRow
            End If
            ' CO_PATH always comes from ccc_co_path, never from T_CO_PATH, so saving a loaded
            ' entry stamps it with the current path. The book, account name and party bank fields
            ' are not written back.
            nRow("CO_PATH") = ccc_co_path
            nRow("ENT_NO") = objAddress.T_ENT_NO
            nRow("SRAL_NO") = objAddress.T_SRAL_NO
            nRow("CSRAL_NO") = objAddress.T_CSRAL_NO
            nRow("NCSRAL_NO") = objAddress.T_NCSRAL_NO
            nRow("REC_PAY") = objAddress.T_REC_PAY
            nRow("TR_CODE") = objAddress.T_TR_CODE
            nRow("AC_CODE") = objAddress.T_AC_CODE
            nRow("REC_DATE") = objAddress.T_REC_DATE
            nRow("REC_AMT") = objAddress.T_REC_AMT
            nRow("ACC_BILL") = objAddress.T_ACC_BILL
            nRow("REMARK_1") = objAddress.T_REMARK_1
            nRow("REMARK_2") = objAddress.T_REMARK_2
            nRow("CHQ_NO") = objAddress.T_CHQ_NO
            nRow("CHQ_DATE") = objAddress.T_CHQ_DATE
            nRow("CHQ_CODE") = objAddress.T_CHQ_CODE
            nRow("CHQ_STK") = objAddress.T_CHQ_STK
            nRow("SLIP_NO") = objAddress.T_SLIP_NO
            nRow("CHQ_RETURN") = objAddress.T_CHQ_RETURN
            nRow("RT_DATE") = objAddress.T_RT_DATE
            nRow("PEND") = objAddress.T_PEND
            nRow("INT_BRANCH_NO") = objAddress.T_INT_BRANCH_NO
            If objAddress.T_ENT_NO = 0 Then
                ' A new entry takes the largest ENT_NO plus one; for example, a maximum of 41
                ' gives 42. The object is updated so the caller learns the assigned number, and
                ' only new rows are added to the table.
                objAddress.T_ENT_NO = objDataAccess.GetMaxID(TABLE_NAME, "ENT_NO") + 1
                nRow("ENT_NO") = objAddress.T_ENT_NO
                data.Rows.Add(nRow)
            End If
            objDataAccess.DataTableUpdate("Select * from " & TABLE_NAME, data)
            Return 1
        Catch ex As Exception
            ' On failure the method rolls back, shows the message in a box and returns 0.
            objDataAccess.RollbackTransaction()
            MsgBox(ex.Message)
            Return 0
        Finally
            data = Nothing
            nRow = Nothing
            objDataAccess = Nothing
        End Try
    End Function
#End Region


End Class
End Namespace
