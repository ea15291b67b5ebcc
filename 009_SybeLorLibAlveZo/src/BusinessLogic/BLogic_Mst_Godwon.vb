Imports System.Data
Imports EltaNex
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
    ''' <summary>
    ''' Warehouse master rows in MST_GODWON, read and written through DataAccess, with co_path set
    ''' from ccc_co_path.
    ''' </summary>
    Public Class BLogic_Mst_Godwon
        Dim Obj_DataAccess As New DataAccess

        Private Shared ReadOnly TABLE_NAME As String = "MST_GODWON"

        ''' <summary>
        ''' Method to get Obj_Mst_Godwon object based on primary key
        ''' </summary>
        ''' <param name="P_Table"></param>
        ''' <param name="P_Query"></param>
        ''' <returns>Return Obj_Mst_Godwon</returns>
        ''' <remarks>If record found, the values are set to the Obj_Mst_Godwon object properties. 
        ''' Otherwise, NULL is returned.</remarks>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Godwon

            Dim objData As DataTable = New DataTable
            objData = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim objAddress As Obj_Mst_Godwon = New Obj_Mst_Godwon
            If objData.Rows.Count > 0 Then
                'if the data is available then set the data to the Address object
                objAddress.T_MST_CODE = (Val(objData.Rows(0)("mst_code").ToString))
                objAddress.T_MST_NAME = objData.Rows(0)("mst_name").ToString
                objAddress.T_B_SORT_NM = objData.Rows(0)("b_sort_nm").ToString
                objAddress.T_ADDRESS_1 = objData.Rows(0)("address_1").ToString
                objAddress.T_ADDRESS_2 = objData.Rows(0)("address_2").ToString
                ' Val gives 0 for blank or non-numeric pump_status.
                objAddress.T_PUMP_STATUS = (Val(objData.Rows(0)("pump_status").ToString))
            Else
                'set nothing to the Address object
                objAddress = Nothing
            End If

            ' Nothing when the query finds no row.
            Return objAddress

        End Function

        ''' <summary>
        ''' Method to Update or Insert table MST_GODWON with values got from MST_GODWON
        ''' </summary>
        ''' <param name="objAddress"></param>
        ''' <returns>Returns 1 for success and 0 for failure and -1 for invalid operation
        ''' Note : For invalid operation, Update operation is done when the address ID is not found 
        ''' in the database</returns>
        ''' <remarks></remarks>
        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Godwon) As Integer
            Dim dt As DataTable
            Dim address As DataRow
            Dim Obj_DataAccess As DataAccess = Nothing
            Try

                'create db access object
                Obj_DataAccess = New DataAccess()
                ' A nonzero code means edit. An unknown code returns -1 without writing.
                If objAddress.T_MST_CODE <> 0 Then
                    'Check whether the MST_GODWON ID exists in the database
                    dt = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "MST_CODE", objAddress.T_MST_CODE.ToString)
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        Return -1
                    Else
                        'ID found - get the row to be updated
                        address = dt.Rows(0)
                    End If
                Else
                    'Adding Mode - get the table schema
                    dt = Obj_DataAccess.GetSchema(TABLE_NAME)
                    address = dt.NewRow()
                End If
                'Set data to the row
                address("co_path") = ccc_co_path
                address("mst_code") = (objAddress.T_MST_CODE)
                address("mst_name") = (objAddress.T_MST_NAME)
                address("b_sort_nm") = (objAddress.T_B_SORT_NM)
                address("address_1") = (objAddress.T_ADDRESS_1)
                address("address_2") = (objAddress.T_ADDRESS_2)
                address("pump_status") = (objAddress.T_PUMP_STATUS)
                ' GetDataObj does not load T_VIEW_LOG, so whatever the caller set there is
                ' written.
                address("view_log") = objAddress.T_VIEW_LOG

                If objAddress.T_MST_CODE = 0 Then
                    'Get the maximum code
                    objAddress.T_MST_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "MST_CODE") + 1
                    address("mst_code") = (objAddress.T_MST_CODE)
                    dt.Rows.Add(address)
                End If

                'Update the data to the database
                Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, dt)
                Return 1
            Catch ex As Exception
                If Obj_DataAccess IsNot Nothing Then Obj_DataAccess.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                dt = Nothing
                address = Nothing
                Obj_DataAccess = Nothing
            End Try
        End Function

    End Class
End Namespace
