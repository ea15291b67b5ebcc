' Loads and saves unit master records in MST_UNIT. GetDataObj copies the first row of a query into
' an Obj_Mst_Unit. SaveDataObj either edits the stored row for a nonzero unit code or appends a
' new row with a generated code, then writes the table through DataAccess.DataTableUpdate.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Data.OleDb
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.DataAccess
Imports EltaNex
Imports System.Windows.Forms
Imports System.Management

Namespace BusinessLogic
Public Class BLogic_Mst_Unit

    Private Obj_DataAccess As New DataAccess
    Private Shared ReadOnly TABLE_NAME As String = "MST_UNIT"

    ''' <summary>
    ''' Returns Nothing when the query finds no rows; a blank or non-numeric unit_code becomes 0
    ''' through Val.
    ''' </summary>
    Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Unit

        Dim dt_tmp As New DataTable
        dt_tmp = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)


        Dim objAddress As New Obj_Mst_Unit

        If dt_tmp.Rows.Count > 0 Then

            objAddress.T_UNIT_CODE = Val(dt_tmp.Rows(0).Item("unit_code").ToString)
            objAddress.T_UNIT_NAME = dt_tmp.Rows(0).Item("unit_name").ToString
            objAddress.T_QUC = dt_tmp.Rows(0).Item("QUC").ToString

        Else
            objAddress = Nothing
        End If

        Return objAddress

    End Function

    ''' <summary>
    ''' Returns 1 on success and -1 when the given nonzero unit code is not found. It returns 0 when
    ''' the write throws, after calling RollbackTransaction and showing a message box.
    ''' </summary>
    Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Unit) As Integer

        Dim Table As DataTable
        Dim Row As DataRow

        Dim obj_DataAccess As DataAccess = Nothing

        Try

            obj_DataAccess = New DataAccess

            If objAddress.T_UNIT_CODE <> 0 Then

                Table = obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "unit_code", objAddress.T_UNIT_CODE.ToString)
                If Table Is Nothing OrElse Table.Rows.Count = 0 Then
                    Return -1
                End If

                Row = Table.Rows(0)
            Else

                Table = obj_DataAccess.GetSchema(TABLE_NAME)
                Row = Table.NewRow()

            End If

            ' co_path and co_code are taken from the shared ccc_co_path and ccc_co_code values on
            ' every save, so an edited row is also rewritten with the current values.
            Row("co_path") = EltaNex.EltaNex.ccc_co_path
            Row("co_code") = EltaNex.EltaNex.ccc_co_code
            Row("unit_code") = objAddress.T_UNIT_CODE
            Row("unit_name") = objAddress.T_UNIT_NAME
            Row("QUC") = objAddress.T_QUC
            Row("view_log") = objAddress.T_VIEW_LOG

            ' A new unit normally gets the maximum unit_code plus one. A name of "XYZ" followed by
            ' a number uses that number instead, so "XYZ7" gets code 7. objAddress.T_UNIT_CODE
            ' takes the saved code.
            If objAddress.T_UNIT_CODE = 0 Then

                objAddress.T_UNIT_CODE = obj_DataAccess.GetMaxID(TABLE_NAME, "unit_code")

                Dim V_UNIT_CODE_Dig As Integer = 0
                ' A name shorter than three characters makes Substring throw, and the catch turns
                ' that into 0. "XYZ" alone or "XYZabc" also give 0 through Val, so all of these
                ' fall back to the maximum plus one.
                Try
                    If Not objAddress.T_UNIT_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                        Exit Try
                    End If

                    V_UNIT_CODE_Dig = Val(objAddress.T_UNIT_NAME.ToString.Substring(3, objAddress.T_UNIT_NAME.Length - 3).ToString)
                Catch ex As Exception
                    V_UNIT_CODE_Dig = 0
                End Try

                If V_UNIT_CODE_Dig = 0 Then
                    Row("unit_code") = objAddress.T_UNIT_CODE + 1
                Else
                    Row("unit_code") = V_UNIT_CODE_Dig
                End If
                objAddress.T_UNIT_CODE = Row("unit_code")

                ' Only a new row is added here; an edited row already belongs to the table loaded
                ' by key, and DataTableUpdate saves it as a modification.
                Table.Rows.Add(Row)

            End If

            obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, Table)
            Return 1

        Catch ex As Exception
            obj_DataAccess.RollbackTransaction()

            MsgBox(ex.Message)
            Return 0

        Finally

            Table = Nothing
            Row = Nothing
            obj_DataAccess = Nothing

        End Try

    End Function

End Class
End Namespace
