Imports System.Data.SqlClient
Imports SybeLor.LibAlveZo.DataAccess

Namespace BusinessLogic
Public Class BLogic_Com_NewCompany
    Dim Obj_DataAccess_NewCompany As New DataAccess_NewCompany()

    Public Function GetData_ByColumn_NewCompany(ByVal P_Table, ByVal P_Column, ByVal P_Order, ByVal P_Query) As DataTable
        Dim Tabla As New DataTable
        ' Returns whatever table the data-access call produces, replacing the empty table created
        ' just above.
        Tabla = Obj_DataAccess_NewCompany.GetRecordsByColumn_NewCompany(P_Table, P_Column, P_Order, P_Query)
        Return Tabla
    End Function

    Public Function GetData_DataSet_ByColumn_NewCompany(ByVal P_Table, ByVal P_Query) As DataSet
        Dim Ds As New DataSet
        ' P_Query is appended verbatim after "where", so it must be a complete SQL condition; for
        ' example, table Company with query "Id = 5" builds "select * from  Company where Id = 5".
        Obj_DataAccess_NewCompany.FillDataSet_NewCompany(Ds, P_Table, "select * from  " & P_Table & " where " & P_Query & "", Nothing)
        Return Ds
    End Function

End Class
End Namespace
