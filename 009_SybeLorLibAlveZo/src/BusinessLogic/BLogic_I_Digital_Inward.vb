' Reads, saves and deletes digital inward entries in I_DIGITAL_INWARD, with detail rows in
' I_INWARD_DT that share the same Ent_No. GetDataObj maps the first row of a query result into an
' Obj_I_Digital_Inward. SaveDataObj builds the rows in memory as DataTables and hands them to
' SaveFinal_ROLL. In single mode that is one header row; in multi mode it is one row per grid line
' plus rows copied from a temporary table. SaveFinal_ROLL writes them in one SQL transaction,
' first deleting the entry's old rows when replacing. DataDelete_ROLL removes both tables' rows
' for an entry in a single transaction.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.OleDb
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.DataAccess
Imports Js_DataGridView
Imports EltaNex
Imports System.Windows.Forms
Imports System.Management

Namespace BusinessLogic
Public Class BLogic_I_Digital_Inward

    Private Obj_DataAccess As New DataAccess
    ''' <summary>
    ''' Table used by the header save and by the transactional deletes and updates; I_INWARD_DT is
    ''' named inline wherever it is used.
    ''' </summary>
    Private Shared ReadOnly TABLE_NAME As String = "I_DIGITAL_INWARD"
    ''' <summary>
    ''' Runs the caller's query against the caller's table and copies only the first row into a new
    ''' object. Ac_Code and Br_Code go through Val, so a blank or non-numeric value becomes 0.
    ''' BookName, PartyName and BrokerName must be columns of the result, so the query has to supply
    ''' them. With no rows the method returns Nothing rather than an empty object.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_I_Digital_Inward

        Dim dt_tmp As New DataTable
        dt_tmp = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)


        Dim objAddress As New Obj_I_Digital_Inward

        If dt_tmp.Rows.Count > 0 Then

            objAddress.T_Co_Path = dt_tmp.Rows(0).Item("Co_Path").ToString
            objAddress.T_Ent_No = dt_tmp.Rows(0).Item("Ent_No").ToString
            objAddress.T_Tr_Code = dt_tmp.Rows(0).Item("Tr_Code").ToString
            objAddress.T_Lot_No = dt_tmp.Rows(0).Item("Lot_No").ToString
            objAddress.T_ChlnNo = dt_tmp.Rows(0).Item("ChlnNo").ToString
            objAddress.T_InwardDate = dt_tmp.Rows(0).Item("InwardDate").ToString
            objAddress.T_Ac_Code = Val(dt_tmp.Rows(0).Item("Ac_Code").ToString)
            objAddress.T_Br_Code = Val(dt_tmp.Rows(0).Item("Br_Code").ToString)
            objAddress.T_Remark1 = dt_tmp.Rows(0).Item("Remark1").ToString
            objAddress.T_Remark2 = dt_tmp.Rows(0).Item("Remark2").ToString
            objAddress.T_LastYear = dt_tmp.Rows(0).Item("LastYear").ToString
            objAddress.T_XX_EntNo = dt_tmp.Rows(0).Item("xx_entno").ToString
            objAddress.T_XX_SrNo = dt_tmp.Rows(0).Item("xx_SrNo").ToString


            objAddress.T_BookName = dt_tmp.Rows(0).Item("BookName").ToString
            objAddress.T_PartyName = dt_tmp.Rows(0).Item("PartyName").ToString
            objAddress.T_BrokerName = dt_tmp.Rows(0).Item("BrokerName").ToString

        Else

            objAddress = Nothing

        End If

        Return objAddress

    End Function

    ''' <summary>
    ''' Returns 1 when the write succeeds and -1 when a nonzero T_Ent_No names an entry that is not
    ''' found. It returns 0 when building the tables or the transactional write fails, after a
    ''' message box. P_Multi_Entry = "MULTI" saves one row per grid line instead of the single
    ''' header row, with P_TmpTable supplying the I_INWARD_DT rows. P_BtnClick is passed to
    ''' SaveFinal_ROLL, where 2 deletes the existing rows first.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As Obj_I_Digital_Inward, ByVal P_Dgv1 As Js1_DataGridView,
                                ByVal P_BtnClick As Integer, ByVal P_T_LastNew As String,
                                ByVal P_TmpTable As DataTable, Optional ByVal P_Multi_Entry As String = "NULL") As Integer

        Dim TableDetail As DataTable = Nothing
        Dim RowDetail As DataRow

        Dim obj_DataAccess As DataAccess = Nothing
        obj_DataAccess = New DataAccess

        Dim _Entry_No As Integer

        Try

            ' A nonzero entry number is an edit: the stored row is loaded and changed in place, so
            ' the adapter later issues an UPDATE for it.
            If objAddress.T_Ent_No <> 0 Then

                TableDetail = obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "Ent_No", objAddress.T_Ent_No.ToString)
                If TableDetail Is Nothing OrElse TableDetail.Rows.Count = 0 Then
                    Return -1
                End If

                RowDetail = TableDetail.Rows(0)

            Else

                TableDetail = obj_DataAccess.GetSchema(TABLE_NAME)
                RowDetail = TableDetail.NewRow()

            End If

            ' A new entry takes the highest stored Ent_No plus one, e.g. a maximum of 41 gives 42.
            ' _Entry_No is read back from the row, so the edit and new paths both use the row's
            ' own number.
            If objAddress.T_Ent_No = 0 Then

                objAddress.T_Ent_No = obj_DataAccess.GetMaxID(TABLE_NAME, "Ent_No")
                RowDetail("Ent_No") = objAddress.T_Ent_No + 1

            End If

            _Entry_No = RowDetail("Ent_No").ToString

            RowDetail("Co_Path") = EltaNex.EltaNex.ccc_co_path
            RowDetail("Tr_Code") = objAddress.T_Tr_Code
            RowDetail("Lot_No") = objAddress.T_Lot_No
            RowDetail("ChlnNo") = objAddress.T_ChlnNo
            RowDetail("InwardDate") = objAddress.T_InwardDate
            RowDetail("Remark1") = objAddress.T_Remark1
            RowDetail("Remark2") = objAddress.T_Remark2
            RowDetail("Ac_Code") = objAddress.T_Ac_Code
            RowDetail("Br_Code") = objAddress.T_Br_Code
            RowDetail("XX_EntNo") = objAddress.T_XX_EntNo
            RowDetail("XX_SrNo") = objAddress.T_XX_SrNo
            RowDetail("LastYear") = objAddress.T_LastYear
            ' Only a new, detached row is added. In multi mode the header row is left out because
            ' each grid row carries the same header fields, and SaveFinal_ROLL writes Tablemul
            ' rather than TableDetail.
            If RowDetail.RowState = DataRowState.Detached AndAlso P_Multi_Entry <> "MULTI" Then
                TableDetail.Rows.Add(RowDetail)
            End If

        Catch ex As Exception

            MsgBox(ex.Message)
            Return 0

        End Try


        Dim val_From = "P"

        Dim objmul As New Obj_I_Digital_Inward
        Dim Tablemul As DataTable = Nothing
        Dim RowsMul As DataRow

        Dim Table_DataThaka As DataTable = Nothing

        If P_Multi_Entry = "MULTI" Then

            Try
                ' The loop stops at Count - 2, so the grid's last row is never saved: a grid with
                ' 4 rows yields rows 0 to 2. With one row or none the loop does not run and
                ' Tablemul stays Nothing, so SaveFinal_ROLL writes TableDetail instead.
                For i = 0 To P_Dgv1.Rows.Count - 2

                    ' The schema is fetched on the first pass only, so every grid row lands in the
                    ' same DataTable.
                    If i = 0 Then
                        Tablemul = obj_DataAccess.GetSchema(TABLE_NAME)
                    End If

                    RowsMul = Tablemul.NewRow()

                    RowsMul("Co_Path") = EltaNex.EltaNex.ccc_co_path
                    RowsMul("Ent_No") = _Entry_No
                    RowsMul("Tr_Code") = objAddress.T_Tr_Code
                    RowsMul("Lot_No") = objAddress.T_Lot_No
                    RowsMul("ChlnNo") = objAddress.T_ChlnNo
                    RowsMul("InwardDate") = objAddress.T_InwardDate
                    RowsMul("Remark1") = objAddress.T_Remark1
                    RowsMul("Remark2") = objAddress.T_Remark2
                    RowsMul("Ac_Code") = objAddress.T_Ac_Code
                    RowsMul("Br_Code") = objAddress.T_Br_Code
                    RowsMul("SrNo") = Val(P_Dgv1.Item("ColSrNo", i).Value)
                    RowsMul("Item_Code") = Val(P_Dgv1.Item("ColItemCode", i).Value)
                    RowsMul("DesignNo") = P_Dgv1.Item("ColDesignNo", i).Value
                    RowsMul("ColourName") = P_Dgv1.Item("ColColourName", i).Value
                    RowsMul("ItPcs") = Val(P_Dgv1.Item("ColPcs", i).Value)
                    RowsMul("ItCut") = Val(P_Dgv1.Item("ColCut", i).Value)
                    RowsMul("ItQty") = Val(P_Dgv1.Item("ColQty", i).Value)
                    RowsMul("JobRate") = Val(P_Dgv1.Item("ColJobRate", i).Value)
                    RowsMul("ItChadti") = Val(P_Dgv1.Item("ColChadti", i).Value)
                    RowsMul("ItKgs") = Val(P_Dgv1.Item("ColKgs", i).Value)
                    ' Unit_Code and JobAmount are always stored as 0 here, whatever the grid
                    ' holds.
                    RowsMul("Unit_Code") = 0
                    RowsMul("JobAmount") = 0
                    RowsMul("Status") = P_Dgv1.Item("ColStatus", i).Value
                    RowsMul("XX_EntNo") = objAddress.T_XX_EntNo
                    RowsMul("XX_SrNo") = objAddress.T_XX_SrNo
                    RowsMul("LastYear") = objAddress.T_LastYear

                    Tablemul.Rows.Add(RowsMul)

                Next

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try

            Try
                ' Each row of P_TmpTable becomes one I_INWARD_DT row with the same Ent_No, Tr_Code
                ' and Lot_No as the header. A missing or empty table leaves Table_DataThaka as
                ' Nothing, and no detail rows are written.
                If P_TmpTable IsNot Nothing Then
                    Dim _TmpTable_MstImg As New DataTable
                    _TmpTable_MstImg = P_TmpTable

                    For m = 0 To _TmpTable_MstImg.Rows.Count - 1

                        If m = 0 Then
                            Table_DataThaka = obj_DataAccess.GetSchema("I_INWARD_DT")
                        End If

                        RowsMul = Table_DataThaka.NewRow()
                        RowsMul("CO_PATH") = ccc_co_path
                        RowsMul("ENT_NO") = _Entry_No
                        RowsMul("TR_CODE") = objAddress.T_Tr_Code
                        RowsMul("LOT_NO") = objAddress.T_Lot_No
                        RowsMul("ITEMSR_NO") = _TmpTable_MstImg.Rows(m).Item("Tbl_ItemSr_no").ToString
                        RowsMul("NO_SR") = _TmpTable_MstImg.Rows(m).Item("Tbl_No_sr").ToString
                        RowsMul("RECQTY") = _TmpTable_MstImg.Rows(m).Item("Tbl_RecQty").ToString
                        RowsMul("KGS") = _TmpTable_MstImg.Rows(m).Item("Tbl_kgs").ToString

                        ' Only the exact string "Last" marks the rows LAST and keeps the object's
                        ' xx_entno. Any other value stores an empty LastYear and an xx_entno of 0.
                        If P_T_LastNew = "Last" Then
                            RowsMul("LastYear") = "LAST"
                            RowsMul("xx_entno") = objAddress.T_XX_EntNo
                        Else
                            RowsMul("LastYear") = ""
                            RowsMul("xx_entno") = 0
                        End If

                        Table_DataThaka.Rows.Add(RowsMul)

                    Next

                    _TmpTable_MstImg = Nothing
                    RowsMul = Nothing

                End If

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try

        End If

        Dim _HasError As Boolean = False
        ' _HasError is passed ByRef and set only in SaveFinal_ROLL's catch block, so it is the
        ' only sign that the write failed.
        SaveFinal_ROLL(TableDetail, Tablemul, Table_DataThaka, _Entry_No, P_BtnClick, _HasError)

        If _HasError = False Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' The deletes and the adapter updates all run on cmd, which is bound to trans. Either every
    ''' change to both tables is committed, or on any exception all of it is rolled back and
    ''' p_HasError is set. When P_Dt_Detail_Table is present it is written instead of
    ''' P_Dt_Main_Table, so only one of the two is ever saved.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table, ByVal P_Dt_Detail_Table, ByVal P_Dt_DetailTaka_Table, ByVal P_EntNo,
                              ByVal P_BtnClick, ByRef p_HasError)

        Dim connectionstring As String = All_sSQL_Strg

        Dim conn As New SqlConnection(connectionstring)
        Dim mySqlDtAdapt As New SqlDataAdapter()
        Dim mySqlCmdBldr As New SqlCommandBuilder()
        Dim trans As SqlTransaction

        Dim cmd As SqlCommand = conn.CreateCommand()

        conn.Open()

        trans = conn.BeginTransaction()

        Try
            cmd.Transaction = trans

            ' With P_BtnClick = 2 and grid rows present, the entry's existing rows in both tables
            ' are deleted first, so the new rows replace them rather than sit beside them.
            ' ccc_co_query is pasted into each WHERE clause as extra conditions next to ent_no.
            If P_BtnClick = 2 Then
                If P_Dt_Detail_Table IsNot Nothing Then
                    cmd.Parameters.AddWithValue("@ent_no", P_EntNo)

                    cmd.CommandText = "delete from " & TABLE_NAME & "    " & _
                                               "where " & ccc_co_query & " and ent_no=@ent_no"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "delete from I_INWARD_DT   " & _
                                         "where " & ccc_co_query & " and ent_no=@ent_no"
                    cmd.ExecuteNonQuery()

                    ' Cleared so the same command, reused below as the adapters' select command,
                    ' carries no leftover parameter.
                    cmd.Parameters.Clear()
                End If

            End If


            ' SqlCommandBuilder derives INSERT, UPDATE and DELETE commands from the select
            ' statement. Update applies them by row state, so added rows are inserted and modified
            ' rows are updated.
            If P_Dt_Detail_Table IsNot Nothing Then

                cmd.CommandText = "select * from " & TABLE_NAME & "" & ""

                mySqlDtAdapt = New SqlDataAdapter(cmd)
                mySqlCmdBldr = New SqlCommandBuilder(mySqlDtAdapt)

                mySqlDtAdapt.Update(P_Dt_Detail_Table)
            Else
                cmd.CommandType = CommandType.Text

                cmd.CommandText = "select * from " & TABLE_NAME & "" & ""

                mySqlDtAdapt = New SqlDataAdapter(cmd)
                mySqlCmdBldr = New SqlCommandBuilder(mySqlDtAdapt)

                mySqlDtAdapt.Update(P_Dt_Main_Table)
            End If

            If P_Dt_DetailTaka_Table IsNot Nothing Then
                cmd.CommandText = "select * from I_INWARD_DT"

                mySqlDtAdapt = New SqlDataAdapter(cmd)
                mySqlCmdBldr = New SqlCommandBuilder(mySqlDtAdapt)

                mySqlDtAdapt.Update(P_Dt_DetailTaka_Table)
            End If

            trans.Commit()

        Catch ex As Exception
            ' On failure nothing is written, and the caller learns of it only through p_HasError.
            trans.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally

            If conn IsNot Nothing Then
                conn.Close()
                conn = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the entry's rows from both tables in one transaction and returns 1. On an exception
    ''' it rolls back and returns 0 without showing a message. An entry number with no rows still
    ''' returns 1.
    ''' </summary>
    Public Function DataDelete_ROLL(ByVal P_EntNo) As Integer

        Dim connectionstring As String = All_sSQL_Strg

        Dim conn As New SqlConnection(connectionstring)
        Dim mySqlDtAdapt As New SqlDataAdapter()
        Dim mySqlCmdBldr As New SqlCommandBuilder()
        Dim trans As SqlTransaction

        Dim cmd As SqlCommand = conn.CreateCommand()

        conn.Open()

        trans = conn.BeginTransaction()

        Try
            cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@ent_no", P_EntNo)

            cmd.CommandText = "delete from " & TABLE_NAME & "     " & _
                                               "where " & ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            cmd.CommandText = "delete from I_INWARD_DT   " & _
                                 "where " & ccc_co_query & " and ent_no=@ent_no"
            cmd.ExecuteNonQuery()

            trans.Commit()
            Return 1

        Catch ex As Exception
            trans.Rollback()
            Return 0

        Finally

            If conn IsNot Nothing Then
                conn.Close()
                conn = Nothing
            End If

        End Try

    End Function


End Class
End Namespace
