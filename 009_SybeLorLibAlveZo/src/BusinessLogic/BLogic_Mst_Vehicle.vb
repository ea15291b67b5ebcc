' Reads and writes MST_VEHICLE rows, moving vehicle details between rows and Obj_Mst_Vehicle.
' GetDataObj fills a new object from the first row a caller-supplied query returns, or returns
' Nothing if no row comes back. SaveDataObj edits the row for a nonzero mst_code, or appends a new
' row when the code is zero. A new row always takes the next code after the highest one stored,
' and the table is then passed to DataTableUpdate.
Imports SybeLor.LibAlveZo.Objects
Imports System.Data


Namespace BusinessLogic

    Public Class BLogic_Mst_Vehicle
        Dim Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_VEHICLE"

        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

        Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Query As Object) As Obj_Mst_Vehicle
            Dim _objDataTable As New DataTable
            _objDataTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim _objObject As New Obj_Mst_Vehicle

            If _objDataTable.Rows.Count > 0 Then
                ' Only the first row is used; the code goes through Val, and every other column is
                ' taken as text.
                _objObject.T_MST_CODE = Val(_objDataTable.Rows(0).Item("mst_code").ToString())
                _objObject.T_VEHICLE_NO = _objDataTable.Rows(0).Item("vehicle_no").ToString()
                _objObject.T_VEHICLE_TYPE = _objDataTable.Rows(0).Item("vehicle_type").ToString()
                _objObject.T_ENGINE_NO = _objDataTable.Rows(0).Item("ENGINE_NO").ToString()
                _objObject.T_CHESIS_NO = _objDataTable.Rows(0).Item("CHESIS_NO").ToString()
                _objObject.T_INSURANCE = _objDataTable.Rows(0).Item("INSURANCE").ToString()
                _objObject.T_POLICY = _objDataTable.Rows(0).Item("POLICY").ToString()
            Else
                _objObject = Nothing
            End If
            Return _objObject
        End Function

        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Vehicle) As Integer
            Dim dt As DataTable
            Dim dr As DataRow
            Dim da As DataAccess = Nothing
            Try
                da = New DataAccess()
                ' For a nonzero code, the existing row is edited in place, or -1 is returned when
                ' no row has that code. For a zero code, a blank row comes from the table schema.
                If objAddress.T_MST_CODE <> 0 Then
                    dt = da.GetRecordsByKeyValue(TABLE_NAME, "mst_code", objAddress.T_MST_CODE.ToString())
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        Return -1
                    End If
                    dr = dt.Rows(0)
                Else
                    dt = da.GetSchema(TABLE_NAME)
                    dr = dt.NewRow()
                End If

                ' Both paths overwrite every listed column from the object, so an edit replaces
                ' all vehicle details at once.
                dr("co_path") = EltaNex.EltaNex.ccc_co_path
                dr("mst_code") = objAddress.T_MST_CODE
                dr("vehicle_no") = objAddress.T_VEHICLE_NO
                dr("vehicle_type") = objAddress.T_VEHICLE_TYPE
                dr("ENGINE_NO") = objAddress.T_ENGINE_NO
                dr("CHESIS_NO") = objAddress.T_CHESIS_NO
                dr("INSURANCE") = objAddress.T_INSURANCE
                dr("POLICY") = objAddress.T_POLICY
                If objAddress.T_MST_CODE = 0 Then
                    ' The object takes the stored code.
                    objAddress.T_MST_CODE = da.GetMaxID(TABLE_NAME, "mst_code") + 1
                    dr("mst_code") = objAddress.T_MST_CODE
                    dt.Rows.Add(dr)
                End If

                da.DataTableUpdate("Select * from " & TABLE_NAME, dt)

                ' Returns 1 after the update; any exception shows a message box and yields 0.
                Return 1
            Catch ex As Exception
                da.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                dt = Nothing
                dr = Nothing
                da = Nothing
            End Try
        End Function
    End Class


End Namespace
