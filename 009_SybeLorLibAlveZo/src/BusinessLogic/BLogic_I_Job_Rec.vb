' Reads and writes job receipt records, stored as a header row in I_JOB_REC and item rows in
' I_JOB_IT. GetDataObj copies the first row of a query result into an Obj_I_Job_Rec. SaveDataObj
' prepares a changed or new header row and a fresh detail row for each grid line, then passes both
' tables to SaveFinal_ROLL, which writes them in one SQL transaction. DataDelete_ROLL removes an
' entry's detail rows and header together. Company scope comes from the shared values ccc_co_path,
' ccc_co_code and ccc_co_query, and the connection string comes from All_sSQL_Strg.
Imports EltaNex.EltaNex
Imports Js_DataGridView
Imports System.Data
Imports System.Data.SqlClient
Namespace BusinessLogic
Public Class BLogic_I_Job_Rec

    Private Obj_DataAccess As DataAccess
    ''' <summary>
    ''' Both table names feed the adapter selects and the delete statements, so a rename must change
    ''' them here only.
    ''' </summary>
    Private Shared ReadOnly Table_Name_DTL As String = "I_JOB_IT"
    Private Shared ReadOnly Table_Name As String = "I_JOB_REC"

    Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Returns Nothing when the query finds no rows, and only row 0 is read. Each column passes
    ''' through ToString, so a DBNull value arrives as an empty string. CO_CODE is written on save
    ''' but not read back here.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As SybeLor.LibAlveZo.Objects.Obj_I_Job_Rec
        Dim RsltTbl As New DataTable
        RsltTbl = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim retaddress As New SybeLor.LibAlveZo.Objects.Obj_I_Job_Rec
        If RsltTbl.Rows.Count > 0 Then
            retaddress.T_CO_PATH = RsltTbl.Rows(0)("CO_PATH").ToString
            retaddress.T_ENT_NO = RsltTbl.Rows(0)("ENT_NO").ToString
            retaddress.T_TR_CODE = RsltTbl.Rows(0)("TR_CODE").ToString
            retaddress.T_SRAL_NO = RsltTbl.Rows(0)("SRAL_NO").ToString
            retaddress.T_NCBILL_NO = RsltTbl.Rows(0)("NCBILL_NO").ToString
            retaddress.T_BILL_DATE = RsltTbl.Rows(0)("BILL_DATE").ToString
            retaddress.T_AC_CODE = RsltTbl.Rows(0)("AC_CODE").ToString
            retaddress.T_TO_PCS = RsltTbl.Rows(0)("TO_PCS").ToString
            retaddress.T_TO_SND_QTY = RsltTbl.Rows(0)("TO_SND_QTY").ToString
            retaddress.T_TO_REC_QTY = RsltTbl.Rows(0)("TO_REC_QTY").ToString
            retaddress.T_SUB_TOT = RsltTbl.Rows(0)("SUB_TOT").ToString
            retaddress.T_NET_TOT = RsltTbl.Rows(0)("NET_TOT").ToString
            retaddress.T_ROUND_OFF = RsltTbl.Rows(0)("ROUND_OFF").ToString
            retaddress.T_PER_1 = RsltTbl.Rows(0)("PER_1").ToString
            retaddress.T_AMT_1 = RsltTbl.Rows(0)("AMT_1").ToString
            retaddress.T_PER_2 = RsltTbl.Rows(0)("PER_2").ToString
            retaddress.T_AMT_2 = RsltTbl.Rows(0)("AMT_2").ToString
            retaddress.T_TDS_PER = RsltTbl.Rows(0)("TDS_PER").ToString
            retaddress.T_TDS_AMT = RsltTbl.Rows(0)("TDS_AMT").ToString
            retaddress.T_EDU_PER = RsltTbl.Rows(0)("EDU_PER").ToString
            retaddress.T_EDU_AMT = RsltTbl.Rows(0)("EDU_AMT").ToString
            retaddress.T_REMARK_1 = RsltTbl.Rows(0)("REMARK_1").ToString
            retaddress.T_REMARK_2 = RsltTbl.Rows(0)("REMARK_2").ToString
            retaddress.T_ADD_CB = RsltTbl.Rows(0)("ADD_CB").ToString
            retaddress.T_SGC = RsltTbl.Rows(0)("SGC").ToString
            retaddress.T_FLT_CODE = RsltTbl.Rows(0)("FLT_CODE").ToString
            retaddress.T_BR_CODE = RsltTbl.Rows(0)("BR_CODE").ToString
        Else
            retaddress = Nothing
        End If
        Return retaddress
    End Function

    ''' <summary>
    ''' Returns -1 when an entry number is given but no header row has it. Returns 1 when the
    ''' transaction commits and 0 when SaveFinal_ROLL reports an error. The catch blocks return
    ''' False, which converts to 0 as an Integer.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As SybeLor.LibAlveZo.Objects.Obj_I_Job_Rec, ByVal P_Dgv As Js_DataGridView.Js1_DataGridView, ByVal P_BtnClick As Integer) As Integer
        Dim Ret_EntNo As Integer
        Dim ObjTbl As DataTable = Nothing
        Dim ObjRow As DataRow
        Dim ObjDataAccess As DataAccess = Nothing
        ObjDataAccess = New DataAccess
        Try
            'MAIN TABLE WRITE CODE HERE
            If Not objAddress.T_ENT_NO = Nothing Then
                ObjTbl = ObjDataAccess.GetRecordsByKeyValue(Table_Name, "ENT_NO", objAddress.T_ENT_NO.ToString)
                If ObjTbl Is Nothing OrElse ObjTbl.Rows.Count = 0 Then
                    Return -1
                Else
                    ObjRow = ObjTbl.Rows(0)
                End If
            Else
                ObjTbl = ObjDataAccess.GetSchema(Table_Name)
                ObjRow = ObjTbl.NewRow
            End If

            ObjRow("CO_PATH") = ccc_co_path
            ObjRow("CO_CODE") = ccc_co_code
            ObjRow("ENT_NO") = objAddress.T_ENT_NO
            ObjRow("TR_CODE") = objAddress.T_TR_CODE
            ObjRow("SRAL_NO") = objAddress.T_SRAL_NO
            ObjRow("NCBILL_NO") = objAddress.T_NCBILL_NO
            ObjRow("BILL_DATE") = objAddress.T_BILL_DATE
            ObjRow("AC_CODE") = objAddress.T_AC_CODE
            ObjRow("TO_PCS") = objAddress.T_TO_PCS
            ObjRow("TO_SND_QTY") = objAddress.T_TO_SND_QTY
            ObjRow("TO_REC_QTY") = objAddress.T_TO_REC_QTY
            ObjRow("SUB_TOT") = objAddress.T_SUB_TOT
            ObjRow("NET_TOT") = objAddress.T_NET_TOT
            ObjRow("ROUND_OFF") = objAddress.T_ROUND_OFF
            ObjRow("PER_1") = objAddress.T_PER_1
            ObjRow("AMT_1") = objAddress.T_AMT_1
            ObjRow("PER_2") = objAddress.T_PER_2
            ObjRow("AMT_2") = objAddress.T_AMT_2
            ObjRow("TDS_PER") = objAddress.T_TDS_PER
            ObjRow("TDS_AMT") = objAddress.T_TDS_AMT
            ObjRow("EDU_PER") = objAddress.T_EDU_PER
            ObjRow("EDU_AMT") = objAddress.T_EDU_AMT
            ObjRow("REMARK_1") = objAddress.T_REMARK_1
            ObjRow("REMARK_2") = objAddress.T_REMARK_2
            ObjRow("ADD_CB") = objAddress.T_ADD_CB
            ObjRow("SGC") = objAddress.T_SGC
            ObjRow("FLT_CODE") = objAddress.T_FLT_CODE
            ObjRow("BR_CODE") = objAddress.T_BR_CODE

            ' For a new entry the number is the current maximum plus one, so a maximum of 41 gives
            ' 42. objAddress.T_ENT_NO is left holding the maximum, not the new number. Only new
            ' rows are added to ObjTbl. An edited row already belongs to it, so the adapter later
            ' updates that row instead of inserting one.
            If objAddress.T_ENT_NO = Nothing Then
                objAddress.T_ENT_NO = ObjDataAccess.GetMaxID(Table_Name, "ENT_NO")
                ObjRow("ENT_NO") = objAddress.T_ENT_NO + 1
                ObjTbl.Rows.Add(ObjRow)
            End If
            ' Read back from the row, so inserts return the newly assigned number. The detail rows
            ' and the delete in SaveFinal_ROLL depend on this.
            Ret_EntNo = ObjRow("ent_no").ToString

        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        Finally

        End Try

        Dim ObjVchrW_Dtl As New SybeLor.LibAlveZo.Objects.Obj_I_Job_It
        Dim ObjTbl_Dtl As DataTable = Nothing
        Dim ObjRow_Dtl As DataRow
        Try
            ' The last grid row is never saved. With 4 grid rows, indices 0 to 2 are written as
            ' SR_NO 1 to 3. With one grid row the loop does not run.
            For LopCntr As Integer = 0 To P_Dgv.Rows.Count - 2
                ' The detail schema is fetched once, on the first pass, and every row is added to
                ' that same table.
                If LopCntr = 0 Then
                    ObjTbl_Dtl = ObjDataAccess.GetSchema(Table_Name_DTL)
                End If
                ObjRow_Dtl = ObjTbl_Dtl.NewRow

                ObjRow_Dtl("CO_PATH") = ccc_co_path
                ObjRow_Dtl("CO_CODE") = ccc_co_code
                ObjRow_Dtl("ENT_NO") = Ret_EntNo
                ObjRow_Dtl("TR_CODE") = 0
                ObjRow_Dtl("SRAL_NO") = 0
                ObjRow_Dtl("SR_NO") = LopCntr + 1
                ' Val turns empty or non-numeric cells into 0 instead of raising an error.
                ObjRow_Dtl("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", LopCntr).Value)
                ObjRow_Dtl("IT_PCS") = Val(P_Dgv.Item("col_pcs", LopCntr).Value)
                ObjRow_Dtl("SND_QTY") = 0.0
                ObjRow_Dtl("SND_QTY_TP") = 0.0
                ObjRow_Dtl("REC_QTY") = Val(P_Dgv.Item("col_qty", LopCntr).Value)
                ObjRow_Dtl("SH_TG") = 0.0
                ObjRow_Dtl("IT_RATE") = Val(P_Dgv.Item("col_rate", LopCntr).Value)
                ObjRow_Dtl("IT_AMOUNT") = Val(P_Dgv.Item("col_amt", LopCntr).Value)
                ObjRow_Dtl("CP") = ""
                ObjRow_Dtl("GP_CODE") = 0
                ObjRow_Dtl("GP_CUT") = 0.0
                ObjRow_Dtl("GP_PCS") = 0
                ObjRow_Dtl("GP_TP") = 0
                ObjRow_Dtl("LOTNO") = ""
                ObjRow_Dtl("SGC") = ""
                ObjRow_Dtl("SND_ENTNO") = 0
                ObjRow_Dtl("FLT_CODE") = 0
                ObjRow_Dtl("RATE_PER") = 0.0
                ObjRow_Dtl("SHORT_PCS") = 0
                ObjRow_Dtl("SHORT_QTY") = 0.0
                ObjRow_Dtl("PLAIN_PCS") = 0
                ObjRow_Dtl("PLAIN_QTY") = 0.0
                ObjRow_Dtl("CONS_PCS") = 0
                ObjRow_Dtl("CONS_QTY") = 0.0
                ObjRow_Dtl("CUT_PEND") = ""

                ObjTbl_Dtl.Rows.Add(ObjRow_Dtl)
            Next
            ' When no grid lines were saved, an empty detail table still goes to SaveFinal_ROLL so
            ' its second Update has a table to work with.
            If ObjTbl_Dtl Is Nothing Then ObjTbl_Dtl = ObjDataAccess.GetSchema(Table_Name_DTL)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        Finally

        End Try

        Dim HasError As Boolean = False
        ' HasError is passed ByRef and is set only in SaveFinal_ROLL's catch block.
        SaveFinal_ROLL(ObjTbl, ObjTbl_Dtl, P_Dgv, Ret_EntNo, P_BtnClick, HasError)
        If HasError = False Then Return 1 Else Return 0
    End Function

    ' FOR RECEIVE
    Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dgv, ByVal P_EntNo, ByVal P_BtnClick, ByRef p_HasError)
        ' Writes in a fixed order on one connection and transaction: the header update, then the
        ' optional removal of old details, then the detail inserts. Any failure rolls back all
        ' three, sets p_HasError and shows the message.
        Dim ObjConn_Strg As String = All_sSQL_Strg
        Dim Objconn As New SqlConnection(ObjConn_Strg)
        Dim ObjAdap As New SqlDataAdapter
        Dim objComBuilder As New SqlCommandBuilder
        Dim ObjTrans As SqlTransaction = Nothing
        Dim objCommand As SqlCommand
        objCommand = Objconn.CreateCommand
        Try
            Objconn.Open()
            ObjTrans = Objconn.BeginTransaction
            objCommand.Transaction = ObjTrans
            objCommand.CommandType = CommandType.Text
            ' SqlCommandBuilder derives the INSERT and UPDATE commands from this select. Updating
            ' an edited row this way needs a primary key on the table.
            objCommand.CommandText = "select * from " & Table_Name & ""
            ObjAdap = New SqlDataAdapter(objCommand)
            objComBuilder = New SqlCommandBuilder(ObjAdap)
            ObjAdap.Update(P_Dt_Main_Table)

            ' A value of 2 replaces the entry's existing detail rows. The old rows are deleted
            ' first, inside the same transaction, so the rebuilt rows do not stack on top of them.
            If P_BtnClick = 2 Then
                objCommand.CommandText = "delete from " & Table_Name_DTL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
                objCommand.Parameters.AddWithValue("@ENT_NO", P_EntNo)
                objCommand.ExecuteNonQuery()
                ' The parameter is cleared so the following detail select, which reuses this
                ' command, runs without it.
                objCommand.Parameters.Clear()
            End If

            objCommand.CommandText = "select * from " & Table_Name_DTL & ""
            ObjAdap = New SqlDataAdapter(objCommand)
            objComBuilder = New SqlCommandBuilder(ObjAdap)
            ObjAdap.Update(P_Dt_Detail_Table)

            ObjTrans.Commit()
        Catch ex As Exception
            ' The transaction is still Nothing if Open or BeginTransaction failed, and then there
            ' is nothing to roll back.
            If ObjTrans IsNot Nothing Then ObjTrans.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            If Not Objconn Is Nothing Then
                Objconn.Close()
                Objconn = Nothing
            End If
        End Try

    End Sub

    ' FOR DELETE VOUCHR-Rec
    Public Function DataDelete_ROLL(ByVal P_EntNo) As Integer
        ' Deletes the detail rows before the header, both in one transaction, and returns 1 on
        ' commit or 0 after rollback. Open and BeginTransaction are outside the Try, so a failure
        ' there reaches the caller as an exception.
        Dim ObjConn_Strg As String = All_sSQL_Strg
        Dim Objconn As New SqlConnection(ObjConn_Strg)
        Dim ObjAdap As New SqlDataAdapter
        Dim objComBuilder As New SqlCommandBuilder
        Dim ObjTrans As SqlTransaction
        Dim objCommand As SqlCommand
        objCommand = Objconn.CreateCommand
        Objconn.Open()
        ObjTrans = Objconn.BeginTransaction
        Try
            objCommand.Transaction = ObjTrans
            objCommand.CommandText = "delete from " & Table_Name_DTL & " where " & ccc_co_query & " and ent_no=@ENT_NO"
            objCommand.Parameters.AddWithValue("@ENT_NO", P_EntNo)
            objCommand.ExecuteNonQuery()
            ' The @ENT_NO parameter added for the detail delete is still on the command and is
            ' reused here.
            objCommand.CommandText = "delete from " & Table_Name & "     where " & ccc_co_query & " and ent_no=@ENT_NO"
            objCommand.ExecuteNonQuery()
            ObjTrans.Commit()
            Return 1
        Catch ex As Exception
            ObjTrans.Rollback()
            Return 0
        Finally
            If Not Objconn Is Nothing Then
                Objconn.Close()
                Objconn = Nothing
            End If
        End Try
    End Function


End Class
End Namespace
