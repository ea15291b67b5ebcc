' Reads and saves single rows of MST_ONLN_KEY through DataAccess. GetDataObj copies the first row
' of a caller-built query into an Obj_Mst_Onln_Key, including station and transport names, or
' returns Nothing when there are no rows. SaveDataObj edits the row for a nonzero mst_code or
' builds a new row for code 0. A new row gets max + 1 as its code, and the row is saved with
' DataTableUpdate. It returns 1, 0 on an error, or -1 when the code is missing.
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
Public Class BLogic_Mst_Onln_Key
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_ONLN_KEY"

    Public Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Fields come from the first row of whatever P_Query returns.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Onln_Key
        Dim Tmp_Dt_Df As New DataTable
        Tmp_Dt_Df = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim OBJ As New Obj_Mst_Onln_Key

        If Tmp_Dt_Df.Rows.Count > 0 Then
            OBJ.T_MST_CODE = Val(Tmp_Dt_Df.Rows(0)("mst_code").ToString)
            OBJ.T_MST_NAME = Tmp_Dt_Df.Rows(0)("mst_name").ToString
            OBJ.T_BOOK_TYPE = Tmp_Dt_Df.Rows(0)("book_type").ToString
            OBJ.T_FUNCTION_KEY = Tmp_Dt_Df.Rows(0)("function_key").ToString
            OBJ.T_ADD_1 = Tmp_Dt_Df.Rows(0)("add_1").ToString
            OBJ.T_ADD_2 = Tmp_Dt_Df.Rows(0)("add_2").ToString
            ' Codes pass through Val, so blank or non-numeric values become 0.
            OBJ.T_ST_CODE = Val(Tmp_Dt_Df.Rows(0)("st_code").ToString)
            ' st_name and trns_name are read here, but SaveDataObj never writes them. They come
            ' only from the query's result.
            OBJ.T_ST_NAME = Tmp_Dt_Df.Rows(0)("st_name").ToString
            OBJ.T_TRNS_CODE = Val(Tmp_Dt_Df.Rows(0)("trns_code").ToString)
            OBJ.T_TRNS_NAME = Tmp_Dt_Df.Rows(0)("trns_name").ToString
        Else
            OBJ = Nothing
        End If
        Return OBJ
    End Function

    Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Onln_Key) As Integer
        Dim tmpDataTable As DataTable
        Dim dtrAddress As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Try

            Obj_DataAccess = New DataAccess
            ' A nonzero code edits that row. Zero builds a blank row from the schema.
            If objAddress.T_MST_CODE <> 0 Then
                tmpDataTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "mst_code", objAddress.T_MST_CODE.ToString)
                If tmpDataTable Is Nothing OrElse tmpDataTable.Rows.Count = 0 Then
                    ' Returns -1 for an unknown code, and nothing is written.
                    SaveDataObj = -1
                    Exit Function
                End If
                dtrAddress = tmpDataTable.Rows(0)
            Else
                tmpDataTable = Obj_DataAccess.GetSchema(TABLE_NAME)
                dtrAddress = tmpDataTable.NewRow
            End If
            dtrAddress("co_path") = EltaNex.EltaNex.ccc_co_path
            dtrAddress("co_code") = EltaNex.EltaNex.ccc_co_code
            dtrAddress("mst_code") = objAddress.T_MST_CODE
            dtrAddress("mst_name") = objAddress.T_MST_NAME
            dtrAddress("book_type") = objAddress.T_BOOK_TYPE
            dtrAddress("function_key") = objAddress.T_FUNCTION_KEY
            dtrAddress("add_1") = objAddress.T_ADD_1
            dtrAddress("add_2") = objAddress.T_ADD_2
            ' Only the station and transport codes are stored. Their names are not.
            dtrAddress("st_code") = objAddress.T_ST_CODE
            dtrAddress("trns_code") = objAddress.T_TRNS_CODE
            dtrAddress("view_log") = objAddress.T_VIEW_LOG


            If objAddress.T_MST_CODE = 0 Then
                ' There is no name-prefix rule here. The code is always max + 1, so max 5 gives 6,
                ' and the object gets it too.
                objAddress.T_MST_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "mst_code") + 1
                dtrAddress("mst_code") = objAddress.T_MST_CODE
                ' Only a new row is added. An edited row is already part of the loaded table.
                tmpDataTable.Rows.Add(dtrAddress)
            Else

            End If

            ' Sends the added or changed row to the database.
            Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, tmpDataTable)
            SaveDataObj = 1
        Catch ex As Exception
            ' Any error rolls back the DataAccess transaction, shows the message and returns 0.
            Obj_DataAccess.RollbackTransaction()
            MsgBox(ex.Message)
            SaveDataObj = 0
        Finally
            tmpDataTable = Nothing
            dtrAddress = Nothing
            Obj_DataAccess = Nothing
        End Try
    End Function

End Class
End Namespace
