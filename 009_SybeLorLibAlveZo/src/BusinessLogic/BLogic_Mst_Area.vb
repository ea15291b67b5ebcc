' Reads and writes MST_AREA rows through DataAccess, with Obj_Mst_Area as the carrier. GetDataObj
' copies the first row of a caller-supplied query into a new object, or returns Nothing when the
' query finds no rows. SaveDataObj edits the row for a nonzero code, or inserts a row when the
' code is zero. It then hands the table to DataTableUpdate and leaves the stored code on the
' object.
Imports SybeLor.LibAlveZo.Objects
Imports System.Data

Namespace BusinessLogic

    Public Class BLogic_Mst_Area
        ''' <summary>
        ''' Only GetDataObj uses this field; SaveDataObj creates its own DataAccess on each call.
        ''' </summary>
        Dim Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_AREA"

        Public Sub New()
            Obj_DataAccess = New DataAccess
        End Sub

        Public Function GetDataObj(ByVal P_Table As Object, ByVal P_Query As Object) As Obj_Mst_Area
            Dim _objDataTable As New DataTable
            _objDataTable = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim _objObject As New Obj_Mst_Area

            If _objDataTable.Rows.Count > 0 Then
                ' Only row 0 is read, and Val gives 0 for code text that does not start with
                ' digits.
                _objObject.T_AREA_CODE = Val(_objDataTable.Rows(0).Item("area_code").ToString())
                _objObject.T_AREA_NAME = _objDataTable.Rows(0).Item("area_name").ToString()

            Else
                _objObject = Nothing
            End If
            Return _objObject
        End Function

        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Area) As Integer
            Dim dt As DataTable
            Dim dr As DataRow
            Dim da As DataAccess = Nothing
            Try
                da = New DataAccess()
                ' A nonzero code means edit: the matching row is fetched and changed in place, and
                ' -1 is returned if none exists. A zero code means insert, so a blank row comes
                ' from the table's schema.
                If objAddress.T_AREA_CODE <> 0 Then
                    dt = da.GetRecordsByKeyValue(TABLE_NAME, "Area_code", objAddress.T_AREA_CODE.ToString())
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
                dr("Area_code") = objAddress.T_AREA_CODE
                dr("Area_name") = objAddress.T_AREA_NAME
                dr("Note1") = ""
                dr("Note2") = ""
                If objAddress.T_AREA_CODE = 0 Then
                    ' The object holds the highest code until the stored one is known.
                    objAddress.T_AREA_CODE = da.GetMaxID(TABLE_NAME, "Area_code")
                    Dim auto_code As Integer = 0
                    Try
                        ' A name shorter than three characters makes Substring throw, and the
                        ' Catch turns that into 0. "XYZ42" gives Substring(3, 2) = "42", so 42 is
                        ' used. "XYZ" alone, or any other name, falls back to the highest code
                        ' plus one, e.g. 17 gives 18.
                        If (objAddress.T_AREA_NAME.ToString).Substring(0, 3).ToString() = "XYZ" Then
                            auto_code = Val(objAddress.T_AREA_NAME.ToString().Substring(3, objAddress.T_AREA_NAME.Length - 3).ToString())
                        End If
                    Catch ex As Exception
                        auto_code = 0
                    End Try
                    If auto_code = 0 Then
                        dr("Area_code") = objAddress.T_AREA_CODE + 1
                    Else
                        dr("Area_code") = auto_code
                    End If
                    objAddress.T_AREA_CODE = dr("Area_code")
                    dt.Rows.Add(dr)
                End If

                da.DataTableUpdate("Select * from " & TABLE_NAME, dt)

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
