' Reads and writes MST_TR_PORT rows, moving transport details between rows and Obj_Mst_Tr_Port.
' GetDataObj runs a caller-supplied query and fills a new object from the first row, or returns
' Nothing if no row comes back. SaveDataObj loads the existing row for a nonzero trns_code, or
' builds a new row when the code is zero. It copies every field onto that row, chooses a code for
' new rows and passes the table to DataTableUpdate. The caller learns the outcome from the
' returned number and, for inserts, from the code left on the object.
Imports SybeLor.LibAlveZo.Objects
Imports System.Data

Namespace BusinessLogic

    Public Class BLogic_Mst_Tr_Port
        ''' <summary>
        ''' Only GetDataObj reads through this instance; each save opens its own DataAccess.
        ''' </summary>
        Dim Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_TR_PORT"


        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

        Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Query As Object) As Obj_Mst_Tr_Port
            Dim _objDataTable As New DataTable
            _objDataTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)


            Dim _objObject As New Obj_Mst_Tr_Port

            If _objDataTable.Rows.Count > 0 Then
                ' Only the first row is used, and Val converts the code text, yielding 0 when it
                ' does not start with digits.
                _objObject.T_TRNS_CODE = Val(_objDataTable.Rows(0).Item("trns_code").ToString())
                _objObject.T_TRNS_NAME = _objDataTable.Rows(0).Item("trns_name").ToString()
                _objObject.T_ADD_1 = _objDataTable.Rows(0).Item("add_1").ToString()
                _objObject.T_ADD_2 = _objDataTable.Rows(0).Item("add_2").ToString()
                _objObject.T_CITY = _objDataTable.Rows(0).Item("city").ToString()
                _objObject.T_PHONE_1 = _objDataTable.Rows(0).Item("phone_1").ToString()
                _objObject.T_AC_CODE = _objDataTable.Rows(0).Item("ac_code").ToString()
                _objObject.T_PHONE_1 = _objDataTable.Rows(0).Item("phone_1").ToString()
                _objObject.T_TRNS_GSTIN = _objDataTable.Rows(0).Item("TRNS_GSTIN").ToString()
                _objObject.T_TRNS_Email = _objDataTable.Rows(0).Item("TRNS_Email").ToString()
                _objObject.T_TRNS_PINCODE = _objDataTable.Rows(0).Item("TRNS_PINCODE").ToString()
                _objObject.T_TRNS_STATE = _objDataTable.Rows(0).Item("TRNS_STATE").ToString()
                _objObject.T_TRNS_MODE = _objDataTable.Rows(0).Item("TRNS_MODE").ToString()
            Else
                _objObject = Nothing
            End If
            Return _objObject
        End Function

        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Tr_Port) As Integer
            Dim dt As DataTable
            Dim dr As DataRow
            Dim da As DataAccess = Nothing
            Try
                da = New DataAccess()
                ' Edit when a code is given: the existing row is modified inside the fetched
                ' table, and -1 comes back if the code has no row. Insert otherwise, starting from
                ' an empty row shaped by the table schema.
                If objAddress.T_TRNS_CODE <> 0 Then
                    dt = da.GetRecordsByKeyValue(TABLE_NAME, "trns_code", objAddress.T_TRNS_CODE.ToString())
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        Return -1
                    End If
                    dr = dt.Rows(0)
                Else
                    dt = da.GetSchema(TABLE_NAME)
                    dr = dt.NewRow()
                End If

                ' Both paths copy every one of these fields, so an edit overwrites all of these
                ' columns with whatever the object currently holds.
                dr("co_path") = EltaNex.EltaNex.ccc_co_path
                dr("co_code") = EltaNex.EltaNex.ccc_co_code
                dr("trns_code") = objAddress.T_TRNS_CODE
                dr("trns_name") = objAddress.T_TRNS_NAME
                dr("add_1") = objAddress.T_ADD_1
                dr("add_2") = objAddress.T_ADD_2
                dr("city") = objAddress.T_CITY
                dr("phone_1") = objAddress.T_PHONE_1
                dr("view_log") = objAddress.T_VIEW_LOG
                dr("ac_code") = objAddress.T_AC_CODE
                dr("TRNS_GSTIN") = objAddress.T_TRNS_GSTIN
                dr("TRNS_Email") = objAddress.T_TRNS_Email
                dr("TRNS_PINCODE") = objAddress.T_TRNS_PINCODE
                dr("TRNS_STATE") = objAddress.T_TRNS_STATE
                dr("TRNS_MODE") = objAddress.T_TRNS_MODE


                If objAddress.T_TRNS_CODE = 0 Then
                    ' The object holds this highest code until the code written to the row is known.
                    objAddress.T_TRNS_CODE = da.GetMaxID(TABLE_NAME, "trns_code")
                    Dim auto_code As Integer = 0
                    Try
                        ' Names under three characters make Substring throw, and the Catch yields
                        ' 0. "XYZ105" gives Substring(3, 3) = "105", so 105 becomes the code.
                        ' "AB", "XYZ" or a name without the prefix falls back to the highest code
                        ' plus one, e.g. 40 gives 41.
                        If (objAddress.T_TRNS_NAME.ToString).Substring(0, 3).ToString() = "XYZ" Then
                            auto_code = Val(objAddress.T_TRNS_NAME.ToString().Substring(3, objAddress.T_TRNS_NAME.Length - 3).ToString())
                        End If
                    Catch ex As Exception
                        auto_code = 0
                    End Try
                    If auto_code = 0 Then
                        ' TRNS_CODE and trns_code address the same column, because DataRow lookup
                        ' by name ignores case when only one column matches.
                        dr("TRNS_CODE") = objAddress.T_TRNS_CODE + 1
                    Else
                        dr("TRNS_CODE") = auto_code
                    End If
                    objAddress.T_TRNS_CODE = Val(dr("TRNS_CODE").ToString())
                    dt.Rows.Add(dr)
                End If

                da.DataTableUpdate("Select * from " & TABLE_NAME, dt)

                ' 1 means saved, -1 means the edit target was not found, and 0 means a failure
                ' already reported to the user in a message box.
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
