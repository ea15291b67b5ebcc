' Builds item-rate rows for one account from a grid and replaces that account's rows in
' MST_IT_RATE_MAST inside one SQL transaction. SaveData_ROLL copies the account, station and main
' item codes into instance fields. It turns each grid row into a new row on the table's schema and
' passes that table to SaveFinal_ROLL. SaveFinal_ROLL deletes the stored account's rows, inserts
' the built rows and commits, or rolls back on any error. It reads Tmp_Ac_Code, so SaveData_ROLL
' must run first on the same instance.
Imports System.Windows.Forms
Imports Js_DataGridView
Imports SybeLor.LibAlveZo.Objects
Namespace BusinessLogic
Public Class BLogic_Mst_Account_Station

    ''' <summary>
    ''' Set at the start of SaveData_ROLL. SaveFinal_ROLL reads only Tmp_Ac_Code, for its delete
    ''' filter.
    ''' </summary>
    Dim Tmp_Ac_Code As Integer
    Dim Tmp_St_Code As Integer
    Dim Tmp_It_Code As Integer

    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_IT_RATE_MAST"
    Public Sub New()
        Obj_DataAccess = New DataAccess
    End Sub


    Public Function SaveData_ROLL(ByVal objAddress As Obj_Mst_It_Rate_Mast, ByVal P_Dgv As Js1_DataGridView) As Integer

        Tmp_Ac_Code = objAddress.T_AC_CODE
        Tmp_St_Code = objAddress.T_ST_CODE
        Tmp_It_Code = objAddress.T_MN_ITEM_CODE

        Dim objResult As New Obj_Mst_It_Rate_Mast
        Dim tmpDataTable As DataTable = Nothing
        Dim dtrAddress As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Obj_DataAccess = New DataAccess
        Dim p_HasError As Boolean
        Dim I As Integer
        Try

            For I = 0 To P_Dgv.Rows.Count - 2

                If I = 0 Then
                    ' The schema is fetched once, on the first pass, so every row lands in one
                    ' table for a single Update.
                    tmpDataTable = Obj_DataAccess.GetSchema(TABLE_NAME)
                End If

                dtrAddress = tmpDataTable.NewRow

                dtrAddress("CO_PATH") = EltaNex.EltaNex.ccc_co_path
                dtrAddress("AC_CODE") = objAddress.T_AC_CODE
                ' A station code of 0 means each row takes its own station from col_city_cd.
                ' Otherwise every row gets the object's station.
                If objAddress.T_ST_CODE = 0 Then
                    ' Val turns an empty or non-numeric cell into 0 instead of throwing.
                    dtrAddress("ST_CODE") = Val(P_Dgv.Item("col_city_cd", I).Value)
                Else
                    dtrAddress("ST_CODE") = objAddress.T_ST_CODE
                End If
                dtrAddress("SR_NO") = I + 1

                dtrAddress("ITEM_CODE") = Val(P_Dgv.Item("col_item_cd", I).Value)
                dtrAddress("RATE") = Val(P_Dgv.Item("col_rate", I).Value)

                dtrAddress("IT_UNIT") = 0
                dtrAddress("MN_ITEM_CODE") = objAddress.T_MN_ITEM_CODE
                dtrAddress("IT_PCS") = Val(P_Dgv.Item("col_pcs", I).Value)
                dtrAddress("IT_QTY") = Val(P_Dgv.Item("col_qty", I).Value)
                tmpDataTable.Rows.Add(dtrAddress)
            Next
        Catch ex As Exception
            ' A build error shows its message and returns 0 before the database is touched.
            MsgBox(ex.Message)
            Return 0
        End Try

        p_HasError = False
        ' p_HasError is passed ByRef, and SaveFinal_ROLL sets it to True on failure.
        SaveFinal_ROLL(tmpDataTable, P_Dgv, p_HasError)

        If p_HasError = False Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' The parameters have no type, so they are Object and are late-bound.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Detail_Table, ByVal P_Dgv, ByRef p_HasError)
        Dim strConnectionString As String = EltaNex.EltaNex.All_sSQL_Strg
        Dim sqlConnection As New System.Data.SqlClient.SqlConnection(strConnectionString)
        Dim sqlAdapter As New System.Data.SqlClient.SqlDataAdapter
        Dim sqlBuilder As New System.Data.SqlClient.SqlCommandBuilder
        Dim sqlCommand As System.Data.SqlClient.SqlCommand = sqlConnection.CreateCommand
        Dim sqlTransaction As System.Data.SqlClient.SqlTransaction

        Dim i As Integer
        ' Open and BeginTransaction sit outside the Try, so an exception there reaches the caller
        ' and p_HasError is not set.
        sqlConnection.Open()
        sqlTransaction = sqlConnection.BeginTransaction()
        Try
            sqlCommand.Transaction = sqlTransaction
            'Delete exists record
            sqlCommand.CommandText = "delete from " & TABLE_NAME & " where " & EltaNex.EltaNex.ccc_co_query & " and ac_code=" & Tmp_Ac_Code & ""
            ' The delete filters on ccc_co_query and the account code only. Rows for every station
            ' of the account are removed, even when one station code was given. It runs in the
            ' same transaction as the insert.
            sqlCommand.ExecuteNonQuery()

            'Insert Detail
            sqlCommand.CommandText = "select * from " & TABLE_NAME & ""
            sqlAdapter = New System.Data.SqlClient.SqlDataAdapter(sqlCommand)
            ' The command builder makes an INSERT from the select. Rows made by NewRow and
            ' Rows.Add are in the Added state, so Update inserts each one.
            sqlBuilder = New System.Data.SqlClient.SqlCommandBuilder(sqlAdapter)
            If P_Dt_Detail_Table IsNot Nothing Then sqlAdapter.Update(P_Dt_Detail_Table)

            sqlTransaction.Commit()
        Catch Ex As Exception
            ' Rollback also undoes the delete, so the account's old rows survive a failed insert.
            sqlTransaction.Rollback()
            p_HasError = True
            MsgBox(Ex.Message)
        Finally
            If sqlConnection IsNot Nothing Then sqlConnection.Close() : sqlConnection = Nothing
        End Try
    End Sub

End Class
End Namespace
