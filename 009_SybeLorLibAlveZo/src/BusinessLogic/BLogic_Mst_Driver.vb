' Reads and saves single rows of MST_DRIVER through DataAccess. GetDataObj maps the first row of a
' query into an Obj_Mst_Driver, or returns Nothing when there are no rows. SaveDataObj edits the
' row whose MST_CODE is nonzero, or builds a new row when the code is zero. A new row gets the
' next code. The row is written back with DataTableUpdate, and the method returns 1, 0 on an
' error, or -1 when the code is missing.
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
Public Class BLogic_Mst_Driver
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_DRIVER"

    Public Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' The caller passes the table and query. Fields come from the first returned row only.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Driver
        Dim Tmp_Dt_Df As New DataTable
        Tmp_Dt_Df = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim OBJ As New Obj_Mst_Driver

        If Tmp_Dt_Df.Rows.Count > 0 Then
            ' Val turns an empty or non-numeric code into 0.
            OBJ.T_MST_CODE = Val(Tmp_Dt_Df.Rows(0)("mst_code").ToString)
            OBJ.T_DRIVER_NM = Tmp_Dt_Df.Rows(0)("driver_nm").ToString
            OBJ.T_DRIVER_LICENCENO = Tmp_Dt_Df.Rows(0)("driver_licenceno").ToString
        Else
            OBJ = Nothing
        End If
        Return OBJ
    End Function

    Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Driver) As Integer
        Dim tmpDataTable As DataTable
        Dim dtrAddress As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Try

            Obj_DataAccess = New DataAccess
            ' A nonzero code means edit, so that row is loaded by MST_CODE.
            If objAddress.T_MST_CODE <> 0 Then
                tmpDataTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "MST_CODE", objAddress.T_MST_CODE.ToString)
                If tmpDataTable Is Nothing OrElse tmpDataTable.Rows.Count = 0 Then
                    ' -1 tells the caller the code did not exist. Nothing is written.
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
            ' For a new row this writes 0, which is replaced by the computed code further down.
            dtrAddress("mst_code") = objAddress.T_MST_CODE
            dtrAddress("driver_nm") = objAddress.T_DRIVER_NM
            dtrAddress("driver_licenceno") = objAddress.T_DRIVER_LICENCENO

            If objAddress.T_MST_CODE = 0 Then
                ' No name prefix is checked here. The new code is always GetMaxID's value plus
                ' one, so 12 gives 13. The object takes the new code too.
                objAddress.T_MST_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "MST_CODE") + 1
                dtrAddress("mst_code") = objAddress.T_MST_CODE
                ' Only a new row is added. An edited row is already in the loaded table and goes
                ' out as an update.
                tmpDataTable.Rows.Add(dtrAddress)
            Else

            End If

            ' Pushes the table's added or changed rows to the database.
            Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, tmpDataTable)
            SaveDataObj = 1
        Catch ex As Exception
            ' On any error the DataAccess transaction is rolled back, the message is shown and 0
            ' is returned.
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
