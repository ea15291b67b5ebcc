' Reads and writes tax slab master rows in MST_IT_TAX_SLAB, keyed by slab code. GetDataObj copies
' the first row of a query into an Obj_Mst_It_Tax_Slab and converts the rate columns to numbers
' with Val. SaveDataObj either edits the stored row for a non-zero slab code or builds a new row,
' taking the new code from the slab name or from the current maximum. It then writes the table
' back through DataAccess and stores the final code on the object.
Imports SybeLor.LibAlveZo.Objects
Imports SybeLor.LibAlveZo.Reports
Imports EltaNex.EltaNex

Namespace BusinessLogic

    Public Class BLogic_Mst_It_Tax_Slab

#Region "Class Level Variable Declaration & Property"

        ''' <summary>
        ''' Used only by GetDataObj; SaveDataObj creates its own DataAccess for each call.
        ''' </summary>
        Private Obj_DataAccess As DataAccess

#End Region

#Region " Constant Declaration "

        Private Shared ReadOnly TABLE_NAME As String = "MST_IT_TAX_SLAB"

#End Region

#Region " Function used to retrieve data into table's corresponding Entity "

        ''' <summary> 
        ''' Create Class Instance of DataAccess for initializing 
        ''' DataAccess Object 
        ''' </summary> 
        Public Sub New()
            Me.Obj_DataAccess = New DataAccess()
        End Sub

        ''' <summary> 
        ''' Function used to retrieve data into table's corresponding Entity 
        ''' </summary> 
        Public Function GetDataObj(ByVal P_Table, ByVal P_Query) As Obj_Mst_It_Tax_Slab
            Dim dtMain As DataTable = New DataTable
            ' Returns Nothing when the query yields no rows; otherwise only row 0 is used.
            dtMain = Obj_DataAccess.GetRecordsByQuery(P_Table, P_Query)
            Dim objAddress As New Obj_Mst_It_Tax_Slab()
            If dtMain.Rows.Count > 0 Then
                objAddress.T_CO_PATH = dtMain.Rows(0)("CO_PATH").ToString()
                objAddress.T_SLAB_CODE = Val(dtMain.Rows(0)("SLAB_CODE").ToString())
                objAddress.T_SLAB_NAME = dtMain.Rows(0)("SLAB_NAME").ToString()
                objAddress.T_IT_CAT = dtMain.Rows(0)("IT_CAT").ToString()
                ' Val reads leading digits and stops at any other text, so a blank rate becomes 0
                ' instead of raising an error.
                objAddress.T_SGST = Val(dtMain.Rows(0)("SGST").ToString())
                objAddress.T_CGST = Val(dtMain.Rows(0)("CGST").ToString())
                objAddress.T_IGST = Val(dtMain.Rows(0)("IGST").ToString())
                objAddress.T_CESS = Val(dtMain.Rows(0)("CESS").ToString())
            Else
                objAddress = Nothing
            End If
            Return objAddress
        End Function
#End Region

#Region " Function used to save entity data into table "

        ''' <summary> 
        ''' Function used to save entity data into table. 
        ''' </summary> 
        Public Function SaveDataObj(ByVal objAddress As Obj_Mst_It_Tax_Slab) As Integer
            ' Returns -1 when a non-zero slab code is not stored, 0 on any error after requesting
            ' a rollback and showing a message, and 1 once the table is written.
            Dim dt As DataTable
            Dim dr As DataRow
            Dim objDataAccess As DataAccess = Nothing
            Try
                objDataAccess = New DataAccess()
                If objAddress.T_SLAB_CODE <> 0 Then
                    dt = objDataAccess.GetRecordsByKeyValue(TABLE_NAME, "SLAB_CODE", objAddress.T_SLAB_CODE.ToString())
                    If (dt Is Nothing OrElse dt.Rows.Count = 0) Then
                        Return -1
                    End If
                    dr = dt.Rows(0)
                Else
                    dt = objDataAccess.GetSchema(TABLE_NAME)
                    dr = dt.NewRow()
                End If

                dr("CO_PATH") = ccc_co_path
                dr("co_code") = ccc_co_code
                ' For a new slab this writes 0 for now, and the real code is set below before the
                ' row is added.
                dr("SLAB_CODE") = objAddress.T_SLAB_CODE
                dr("SLAB_NAME") = objAddress.T_SLAB_NAME
                dr("IT_CAT") = objAddress.T_IT_CAT
                dr("SGST") = objAddress.T_SGST
                dr("CGST") = objAddress.T_CGST
                dr("IGST") = objAddress.T_IGST
                dr("CESS") = objAddress.T_CESS
                If objAddress.T_SLAB_CODE = 0 Then
                    ' The object gets the new code once the row has been saved.
                    Dim Max_SlabCode = objDataAccess.GetMaxID(TABLE_NAME, "SLAB_CODE")
                    Dim SLabCode_Integer As Integer = 0
                    Try
                        ' A name starting with "XYZ" supplies its own code, so "XYZ15" gives 15. A
                        ' name shorter than three characters throws in Substring and falls back to
                        ' 0, and "XYZ" alone gives Val("") = 0.
                        If objAddress.T_SLAB_NAME.ToString.Substring(0, 3).ToString = "XYZ" Then
                            SLabCode_Integer = Val(objAddress.T_SLAB_NAME.ToString.Substring(3, objAddress.T_SLAB_NAME.Length - 3).ToString)
                        End If
                    Catch ex As Exception
                        SLabCode_Integer = 0
                    End Try
                    ' A zero result falls back to the highest stored code plus one; for example, a
                    ' maximum of 7 gives 8.
                    If SLabCode_Integer = 0 Then
                        dr("SLAB_CODE") = Max_SlabCode + 1
                    Else
                        dr("SLAB_CODE") = SLabCode_Integer
                    End If
                    ' Only new rows are added here. An edited row is already part of dt and is
                    ' written back as a change.
                    dt.Rows.Add(dr)
                End If
                objDataAccess.DataTableUpdate("Select * from " & TABLE_NAME, dt)
                ' The code is read back from the row so the caller sees the code assigned to a new
                ' slab.
                objAddress.T_SLAB_CODE = dr("SLAB_CODE")
                Return 1
            Catch ex As Exception
                objDataAccess.RollbackTransaction()
                MsgBox(ex.Message)
                Return 0
            Finally
                dt = Nothing
                dr = Nothing
                objDataAccess = Nothing
            End Try
        End Function

#End Region

    End Class

End Namespace
