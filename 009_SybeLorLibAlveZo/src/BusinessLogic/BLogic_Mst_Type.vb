' Reads and writes MST_TYPE rows, carrying the code, name and the two GST fields in Obj_Mst_Type.
' GetDataObj fills a new object from the first row of a caller-supplied query, or returns Nothing
' when the query finds no rows. SaveDataObj edits the row for a nonzero mst_code, or inserts one
' for code zero. For inserts, the new code is settled on the object first and copied to the row
' afterwards.
Imports SybeLor.LibAlveZo.Objects
Imports System.Data

Namespace BusinessLogic

    Public Class BLogic_Mst_Type
        Dim Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_TYPE"

        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

        Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Query As Object) As Obj_Mst_Type
            Dim _objDataTable As New DataTable
            _objDataTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim _objObject As New Obj_Mst_Type

            If _objDataTable.Rows.Count > 0 Then
                ' Only row 0 is read; Val turns non-numeric code text into 0.
                _objObject.T_MST_CODE = Val(_objDataTable.Rows(0).Item("mst_code").ToString())
                _objObject.T_MST_NAME = _objDataTable.Rows(0).Item("mst_name").ToString()
                _objObject.T_REG_GST = _objDataTable.Rows(0).Item("reg_gst").ToString()
                _objObject.T_TAX_GST = _objDataTable.Rows(0).Item("tax_gst").ToString()

            Else
                _objObject = Nothing
            End If
            Return _objObject
        End Function

        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Type) As Integer
            Dim dt As DataTable
            Dim dr As DataRow
            Dim da As DataAccess = Nothing
            Try
                da = New DataAccess()
                ' A nonzero code selects the existing row to change, returning -1 if it has
                ' vanished. A zero code starts a fresh row from the table schema.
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

                dr("co_path") = EltaNex.EltaNex.ccc_co_path
                dr("co_code") = EltaNex.EltaNex.ccc_co_code
                dr("mst_code") = objAddress.T_MST_CODE
                dr("mst_name") = objAddress.T_MST_NAME
                dr("view_log") = objAddress.T_VIEW_LOG
                dr("reg_gst") = objAddress.T_REG_GST
                dr("tax_gst") = objAddress.T_TAX_GST
                If objAddress.T_MST_CODE = 0 Then
                    ' The object is left holding the new code.
                    objAddress.T_MST_CODE = da.GetMaxID(TABLE_NAME, "mst_code")
                    Dim auto_code As Integer = 0
                    Try
                        ' A name of fewer than three characters makes Substring throw, and the
                        ' Catch resets to 0. "XYZ7" gives Substring(3, 1) = "7", so the code is 7.
                        ' Any other name, or a bare "XYZ", takes the highest code plus one, e.g.
                        ' 12 gives 13.
                        If (objAddress.T_MST_NAME.ToString).Substring(0, 3).ToString() = "XYZ" Then
                            auto_code = Val(objAddress.T_MST_NAME.ToString().Substring(3, objAddress.T_MST_NAME.Length - 3).ToString())
                        End If
                    Catch ex As Exception
                        auto_code = 0
                    End Try
                    If auto_code = 0 Then
                        ' The object receives the chosen code first and the row copies it below,
                        ' so the two hold the same value.
                        objAddress.T_MST_CODE = objAddress.T_MST_CODE + 1
                    Else
                        objAddress.T_MST_CODE = auto_code
                    End If
                    dr("MST_CODE") = objAddress.T_MST_CODE
                    dt.Rows.Add(dr)
                End If

                da.DataTableUpdate("Select * from " & TABLE_NAME, dt)

                Return 1
            Catch ex As Exception
                ' Any failure, including one raised inside DataTableUpdate, shows its message and
                ' returns 0; the caller sees -1 only when an edit target is missing.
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
