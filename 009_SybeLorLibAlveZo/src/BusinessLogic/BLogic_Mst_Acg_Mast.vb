Imports System.Data
Imports SybeLor.LibAlveZo.Objects

Namespace BusinessLogic
    ''' <summary>
    ''' Account-group master rows in MST_ACG_MAST. Reads and key lookups use
    ''' DataAccess_Without_Copath, while schema and writes use DataAccess. No co_path is set on
    ''' save.
    ''' </summary>
    Public Class BLogic_Mst_Acg_Mast
        Dim Obj_DataAccess As New DataAccess
        Dim Obj_DataAccess_Without_Copath As New DataAccess_Without_Copath

        Private Shared ReadOnly TABLE_NAME As String = "MST_ACG_MAST"


        ''' <summary>
        ''' Method to get Obj_Acg_Mast object based on primary key
        ''' </summary>
        ''' <param name="P_Table"></param>
        ''' <param name="P_Column"></param>
        ''' <param name="P_Query"></param>
        ''' <returns>Return Obj_Acg_Mast</returns>
        ''' <remarks>If record found, the values are set to the Obj_Acg_Mast object properties. 
        ''' Otherwise, NULL is returned.</remarks>
        Public Function GetDataObj(ByVal P_Table, ByVal P_Column, ByVal P_Query) As Obj_Acg_Mast

            Dim objData As DataTable = New DataTable
            objData = Obj_DataAccess_Without_Copath.GetRecordsByColumn_Without_CoPath(P_Table, "*", P_Column, P_Query)

            Dim objAddress As Obj_Acg_Mast = New Obj_Acg_Mast
            If objData.Rows.Count > 0 Then
                'if the data is available then set the data to the Address object
                objAddress.T_GRAC_CODE = (Val(objData.Rows(0)("grac_code").ToString))
                objAddress.T_GRAC_HEAD = objData.Rows(0)("grac_head").ToString
                objAddress.T_GRAC_TYPE = objData.Rows(0)("grac_type").ToString
                objAddress.T_GRCHR_CODE = Val(objData.Rows(0)("grchr_code").ToString)
                objAddress.T_PRIMARY_CD = (objData.Rows(0)("primary_cd").ToString)
                objAddress.T_PRIMARY_YN = objData.Rows(0)("primary_yn").ToString
                objAddress.T_DB_DR_CR = objData.Rows(0)("db_dr_cr").ToString
                objAddress.T_DB_BRK = objData.Rows(0)("db_brk").ToString
                objAddress.T_DB_TRNS = objData.Rows(0)("db_trns").ToString
                objAddress.T_DB_MG = objData.Rows(0)("db_mg").ToString
                objAddress.T_DB_DUE = objData.Rows(0)("db_due").ToString
                objAddress.T_DB_INT = objData.Rows(0)("db_int").ToString
                objAddress.T_DB_ADT = objData.Rows(0)("db_adt").ToString
                objAddress.T_DB_CST = objData.Rows(0)("db_cst").ToString
                objAddress.T_DB_GST = objData.Rows(0)("db_gst").ToString
                objAddress.T_DB_PAN = objData.Rows(0)("db_pan").ToString
                objAddress.T_DB_MAX = objData.Rows(0)("db_max").ToString
                objAddress.T_DB_MIN = objData.Rows(0)("db_min").ToString
                objAddress.T_DB_TDS = objData.Rows(0)("db_tds").ToString
                objAddress.T_DB_EDU = objData.Rows(0)("db_edu").ToString
                objAddress.T_DB_SUR = objData.Rows(0)("db_sur").ToString
                objAddress.T_CH_STATUS = objData.Rows(0)("ch_status").ToString
                ' T_PRIMARY_NM comes from mn_name, so P_Query must return that column or the read
                ' throws ArgumentException.
                objAddress.T_PRIMARY_NM = objData.Rows(0)("mn_name").ToString

            Else
                'set nothing to the Address object
                objAddress = Nothing
            End If

            Return objAddress

        End Function

        ''' <summary>
        ''' Method to Update or Insert table Acg_Mast with values got from Acg_Mast
        ''' </summary>
        ''' <param name="objAddress"></param>
        ''' <returns>Returns 1 for success and 0 for failure and -1 for invalid operation
        ''' Note : For invalid operation, Update operation is done when the address ID is not found 
        ''' in the database</returns>
        ''' <remarks></remarks>
        Public Function SaveDataObj(ByVal objAddress As Obj_Acg_Mast) As Integer
            Dim dt As DataTable
            Dim address As DataRow
            Dim Obj_DataAccess_Without_Copath As DataAccess_Without_Copath = Nothing
            Try

                'create db access object
                Obj_DataAccess_Without_Copath = New DataAccess_Without_Copath()
                ' A nonzero code means edit. An unknown code returns -1 without writing.
                If objAddress.T_GRAC_CODE <> 0 Then
                    'Check whether the Acg_Mast ID exists in the database
                    dt = Obj_DataAccess_Without_Copath.GetRecordsByKeyValue_Without_CoPath(TABLE_NAME, "grac_code", objAddress.T_GRAC_CODE.ToString)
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

                address("grac_code") = (objAddress.T_GRAC_CODE)
                address("grac_head") = (objAddress.T_GRAC_HEAD)
                address("grac_type") = (objAddress.T_GRAC_TYPE)
                address("grchr_code") = (objAddress.T_GRCHR_CODE)
                address("primary_yn") = (objAddress.T_PRIMARY_YN)
                address("db_dr_cr") = (objAddress.T_DB_DR_CR)
                address("db_brk") = (objAddress.T_DB_BRK)
                address("db_trns") = (objAddress.T_DB_TRNS)
                address("db_mg") = (objAddress.T_DB_MG)
                address("db_due") = (objAddress.T_DB_DUE)
                address("db_int") = (objAddress.T_DB_INT)
                address("db_adt") = (objAddress.T_DB_ADT)
                address("db_cst") = (objAddress.T_DB_CST)
                address("db_gst") = (objAddress.T_DB_GST)
                address("db_pan") = (objAddress.T_DB_PAN)
                address("db_max") = (objAddress.T_DB_MAX)
                address("db_min") = (objAddress.T_DB_MIN)
                address("db_tds") = (objAddress.T_DB_TDS)
                address("db_edu") = (objAddress.T_DB_EDU)
                address("db_sur") = (objAddress.T_DB_SUR)
                address("ch_status") = (objAddress.T_CH_STATUS)
                address("primary_cd") = (objAddress.T_PRIMARY_CD)
                ' GetDataObj does not load T_VIEW_LOG, so saving a loaded object writes whatever
                ' the caller set there.
                address("view_log") = objAddress.T_VIEW_LOG

                If objAddress.T_GRAC_CODE = 0 Then
                    'Get the maximum Acg_Mast_no
                    objAddress.T_GRAC_CODE = Obj_DataAccess_Without_Copath.GetMaxID_ByQuery_Without_CoPath(TABLE_NAME, "GRAC_CODE", "grac_code<>0")
                    Dim MxC As Integer = 0
                    Try
                        ' A head of "XYZ" followed by digits takes those digits as its code, e.g.
                        ' "XYZ15" gives 15. A head shorter than three characters, or Nothing,
                        ' throws here and is caught. A suffix that Val reads as 0 also falls back.
                        If (objAddress.T_GRAC_HEAD.ToString.Substring(0, 3).ToString = "XYZ") Then
                            MxC = Val(objAddress.T_GRAC_HEAD.ToString.Substring(3, objAddress.T_GRAC_HEAD.Length - 3).ToString)
                        End If
                    Catch ex As Exception
                        MxC = 0
                    End Try

                    ' Otherwise the code is the maximum plus one, e.g. 120 gives 121. In both
                    ' branches objAddress.T_GRAC_CODE then takes the saved code.
                    If MxC = 0 Then
                        address("grac_code") = (objAddress.T_GRAC_CODE) + 1
                    Else
                        address("grac_code") = (MxC)
                    End If
                    objAddress.T_GRAC_CODE = address("grac_code")

                    dt.Rows.Add(address)
                End If

                'Update the data to the database
                Obj_DataAccess.DataTableUpdate("Select * from " & TABLE_NAME, dt)
                Return 1
            Catch ex As Exception
                ' Any failure shows the message and returns 0.
                Obj_DataAccess_Without_Copath.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                dt = Nothing
                address = Nothing
                Obj_DataAccess_Without_Copath = Nothing
            End Try
        End Function

    End Class
End Namespace
