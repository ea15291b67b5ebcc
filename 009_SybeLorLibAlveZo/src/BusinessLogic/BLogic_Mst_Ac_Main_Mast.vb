' Reads and writes account records in MST_AC_MAIN_MAST as Obj_Mst_Ac_Main_Mast objects through one
' DataAccess. GetDataObj runs a caller-given query and copies the first row into a new object,
' returning Nothing when there is no row. SaveDataObj updates the row matching AC_CODE, or inserts
' a new row with the next code when AC_CODE is 0. The code fields are parsed with Val when read.
' GetDataObj also reads name columns such as GRAC_HEAD and ST_NAME that SaveDataObj never writes,
' so the read query must supply them.
Imports SybeLor.LibAlveZo.Objects
Imports EltaNex.EltaNex
Namespace BusinessLogic
    Public Class BLogic_Mst_Ac_Main_Mast
        private	Obj_DataAccess As DataAccess
        Private Shared ReadOnly TABLE_NAME As String = "MST_AC_MAIN_MAST"

        Public Sub New()
            Obj_DataAccess = New DataAccess()
        End Sub
        ' Methods to insert, retrieve, and update Obj_Mst_Ac_Main_Mast data
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_Ac_Main_Mast

            Dim dt As New DataTable
            ' Only row 0 is used. Every column read below must be present in the query result, or
            ' the indexer throws.
            dt = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)

            Dim objAddress As New Obj_Mst_Ac_Main_Mast
            If dt.Rows.Count > 0 Then
                objAddress.T_CO_PATH = dt.Rows(0)("co_path").ToString
                ' Val turns an empty or null value into 0 and keeps only the leading numeric part
                ' of other text.
                objAddress.T_AC_CODE = Val(dt.Rows(0)("AC_CODE").ToString)
                objAddress.T_AC_NAME = dt.Rows(0)("AC_NAME").ToString
                objAddress.T_GRAC_CODE = Val(dt.Rows(0)("GRAC_CODE").ToString)
                objAddress.T_ADD_1 = dt.Rows(0)("add_1").ToString
                objAddress.T_ADD_2 = dt.Rows(0)("add_2").ToString
                objAddress.T_ST_CODE = Val(dt.Rows(0)("st_code").ToString)
                objAddress.T_DIST = dt.Rows(0)("dist").ToString
                objAddress.T_STATE = dt.Rows(0)("state").ToString
                objAddress.T_PHONE_O = dt.Rows(0)("phone_o").ToString
                objAddress.T_PHONE_R = dt.Rows(0)("phone_r").ToString
                objAddress.T_MOBILE = dt.Rows(0)("mobile").ToString
                objAddress.T_BR_CODE = Val(dt.Rows(0)("br_code").ToString)
                objAddress.T_TRNS_CODE = Val(dt.Rows(0)("trns_code").ToString)
                objAddress.T_AC_AC_CODE = Val(dt.Rows(0)("ac_ac_code").ToString)
                objAddress.T_GRAC_HEAD = dt.Rows(0)("grac_head").ToString
                objAddress.T_ST_NAME = dt.Rows(0)("st_name").ToString
                objAddress.T_BROKER_NAME = dt.Rows(0)("broker_name").ToString
                objAddress.T_TRNS_NAME = dt.Rows(0)("trns_name").ToString
            Else
                ' Callers must check for Nothing before use.
                objAddress = Nothing
            End If
            Return objAddress
        End Function

        ''' <summary>
        ''' Returns 1 on success, -1 when a nonzero AC_CODE has no stored row, and 0 after a
        ''' rollback and message box on any exception.
        ''' </summary>
        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_Ac_Main_Mast) As Integer
            Dim dt As DataTable
            Dim dr As DataRow
            ' This local hides the class field of the same name, so the method works only with its
            ' own new instance.
            Dim Obj_DataAccess As DataAccess = Nothing
            Try
                Obj_DataAccess = New DataAccess()
                ' AC_CODE 0 means insert; any other value must match an existing row.
                If Not objAddress.T_AC_CODE = 0 Then
                    dt = Obj_DataAccess.GetRecordsByKeyValue(TABLE_NAME, "AC_CODE", objAddress.T_AC_CODE.ToString)
                    If dt Is Nothing OrElse dt.Rows.Count = 0  Then
                        Return -1
                    End If
                    dr = dt.Rows(0)
                Else
                    dt = Obj_DataAccess.GetSchema(TABLE_NAME)
                    dr = dt.NewRow()
                End If
                dr("CO_PATH") = objAddress.T_CO_PATH
                ' CO_CODE comes from ccc_co_code rather than from the object, so both inserts and
                ' updates are stamped with that value.
                dr("CO_CODE") = ccc_co_code
                dr("GRAC_CODE") = objAddress.T_GRAC_CODE
                dr("AC_CODE") = objAddress.T_AC_CODE
                dr("AC_NAME") = objAddress.T_AC_NAME
                dr("ADD_1") = objAddress.T_ADD_1
                dr("ADD_2") = objAddress.T_ADD_2
                dr("ST_CODE") = objAddress.T_ST_CODE
                dr("DIST") = objAddress.T_DIST
                dr("STATE") = objAddress.T_STATE
                dr("PHONE_O") = objAddress.T_PHONE_O
                dr("PHONE_R") = objAddress.T_PHONE_R
                dr("MOBILE") = objAddress.T_MOBILE
                dr("BR_CODE") = objAddress.T_BR_CODE
                dr("TRNS_CODE") = objAddress.T_TRNS_CODE
                dr("AC_AC_CODE") = objAddress.T_AC_AC_CODE
                If objAddress.T_AC_CODE = 0 Then
                    ' The maximum is taken over all rows with no filter. With a highest AC_CODE of
                    ' 120 the new row and T_AC_CODE both get 121.
                    objAddress.T_AC_CODE = Obj_DataAccess.GetMaxID(TABLE_NAME, "AC_CODE")
                    objAddress.T_AC_CODE = objAddress.T_AC_CODE + 1
                    dr("AC_CODE") = objAddress.T_AC_CODE
                    ' Only new rows are added. An edited fetched row is already in dt.
                    dt.Rows.Add(dr)
                End If
                ' Writes either the added row or the changes to the fetched row back to the table.
                Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, dt)
                Return 1
            Catch ex As Exception
                Obj_DataAccess.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                dt = Nothing
                dr = Nothing
                Obj_DataAccess = Nothing
            End Try
        End Function
    End Class
End Namespace
