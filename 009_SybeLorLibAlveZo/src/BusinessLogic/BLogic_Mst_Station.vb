Imports SybeLor.LibAlveZo.Objects
Namespace BusinessLogic
''' <summary>
''' Moves MST_STATION rows to and from Obj_Mst_Station objects through DataAccess: GetDataObj reads
''' one row, and SaveDataObj inserts or updates one.
''' </summary>
Public Class BLogic_Mst_Station
    ''' <summary>
    ''' Only GetDataObj uses this field, because SaveDataObj declares a local of the same name and
    ''' creates its own DataAccess on each call.
    ''' </summary>
    Private Obj_DataAccess As DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_STATION"

    Public Sub New()
        Obj_DataAccess = New DataAccess
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row matches. Only the first row is read.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Station
        Dim Tmp_Dt_Df As New DataTable
        ' The empty DataTable made above is replaced by whatever the query returns, and both
        ' arguments are passed through unchanged.
        Tmp_Dt_Df = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

        Dim OBJ As New Obj_Mst_Station

        If Tmp_Dt_Df.Rows.Count > 0 Then
            ' Val reads only the leading numeric part, so "12A" gives 12 and an empty or
            ' non-numeric value gives 0.
            OBJ.T_ST_CODE = Val(Tmp_Dt_Df.Rows(0)("st_code").ToString)
            OBJ.T_ST_NAME = Tmp_Dt_Df.Rows(0)("st_name").ToString
            OBJ.T_DIST = Tmp_Dt_Df.Rows(0)("dist").ToString
            OBJ.T_STATE = Tmp_Dt_Df.Rows(0)("state").ToString
            OBJ.T_PIN_CODE = Tmp_Dt_Df.Rows(0)("pin_code").ToString
            OBJ.T_DISTANCE = Tmp_Dt_Df.Rows(0)("DISTANCE").ToString
            OBJ.T_STATE_CODE = Val(Tmp_Dt_Df.Rows(0)("STATE_CODE").ToString)
        Else
            OBJ = Nothing
        End If
        Return OBJ
    End Function

    ''' <summary>
    ''' Returns 1 on success, 0 after a caught exception, and -1 when a non-zero st_code has no
    ''' stored row. An st_code of 0 inserts.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Station) As Integer
        Dim tmpDataTable As DataTable
        Dim dtrAddress As DataRow
        Dim Obj_DataAccess As DataAccess = Nothing
        Try

            Obj_DataAccess = New DataAccess
            ' A non-zero code means an update, so the stored row with that key is fetched and
            ' edited in place.
            If objAddress.T_ST_CODE <> 0 Then
                tmpDataTable = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "st_code", objAddress.T_ST_CODE.ToString)
                If tmpDataTable Is Nothing OrElse tmpDataTable.Rows.Count = 0 Then
                    SaveDataObj = -1
                    Exit Function
                End If
                dtrAddress = tmpDataTable.Rows(0)
            Else
                ' For an insert, GetSchema gives an empty table with the column layout, so NewRow
                ' has matching columns. The row is added only after its code is chosen.
                tmpDataTable = Obj_DataAccess.GetSchema(TABLE_NAME)
                dtrAddress = tmpDataTable.NewRow
            End If
            ' The company path and code come from the shared EltaNex values, not from objAddress,
            ' so each save writes the current ones.
            dtrAddress("co_path") = EltaNex.EltaNex.ccc_co_path
            dtrAddress("co_code") = EltaNex.EltaNex.ccc_co_code
            ' On an insert this writes 0, and the chosen code replaces it below.
            dtrAddress("st_code") = objAddress.T_ST_CODE
            dtrAddress("st_name") = objAddress.T_ST_NAME
            dtrAddress("dist") = objAddress.T_DIST
            dtrAddress("state") = objAddress.T_STATE
            dtrAddress("pin_code") = objAddress.T_PIN_CODE
            dtrAddress("DISTANCE") = objAddress.T_DISTANCE
            dtrAddress("STATE_CODE") = objAddress.T_STATE_CODE
            dtrAddress("view_log") = objAddress.T_VIEW_LOG

            If objAddress.T_ST_CODE = 0 Then
                objAddress.T_ST_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "ST_CODE")

                Dim intTmp As Integer = 0
                Try
                    ' A station name beginning with XYZ gives its own code, so "XYZ250" is saved
                    ' as 250. Names under three characters throw and fall back to 0.
                    If objAddress.T_ST_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                        intTmp = Val(objAddress.T_ST_NAME.ToString.Substring(3, objAddress.T_ST_NAME.Length - 3).ToString)
                    End If
                Catch ex As Exception
                    intTmp = 0
                End Try

                ' Zero comes from no prefix or a non-numeric tail. It uses GetMaxID's value plus
                ' one, so 80 gives 81.
                If intTmp = 0 Then
                    dtrAddress("ST_CODE") = objAddress.T_ST_CODE + 1
                Else
                    dtrAddress("ST_CODE") = intTmp
                End If
                ' The final code is copied back onto the caller's object, so after an insert the
                ' caller can read the new key.
                objAddress.T_ST_CODE = dtrAddress("ST_CODE")

                ' Only new rows are added here, because an updated row already belongs to the
                ' fetched table.
                tmpDataTable.Rows.Add(dtrAddress)
            Else

            End If

            ' This pushes the added or changed row back through a Select over the whole table.
            Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, tmpDataTable)
            SaveDataObj = 1
        Catch ex As Exception
            ' On failure it rolls back, shows the exception text and returns 0.
            Obj_DataAccess.RollbackTransaction()
            MsgBox(ex.Message)
            SaveDataObj = 0
        Finally
            ' Finally also runs after the early Exit Function, and the -1 set there is kept.
            tmpDataTable = Nothing
            dtrAddress = Nothing
            Obj_DataAccess = Nothing
        End Try
    End Function

End Class
End Namespace
