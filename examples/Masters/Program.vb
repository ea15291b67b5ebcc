Imports System.Data.SqlClient
Imports EltaNex
Imports SybeLor.LibAlveZo.BusinessLogic
Imports SybeLor.LibAlveZo.Objects

' Does the part of the application's start and screens: points EltaNex at the SQL Server stand-in
' (port given as the first argument, 14330 if none), makes and chooses a company, saves two areas
' through BLogic_Mst_Area and reads them back.
Module Program
    Sub Main(args As String())
        Dim server = "127.0.0.1," & If(args.Length > 0, args(0), "14330")
        EltaNex.EltaNex.All_Server_Nm = server
        EltaNex.EltaNex.All_sSQL_Strg = "Data Source=" & server & ";Initial Catalog=evraro;User ID=sa;Password=x"
        EltaNex.EltaNex.All1_sSQL_strg = "Data Source=" & server & ";Initial Catalog=evraro_set;User ID=sa;Password=x"
        EltaNex.EltaNex.Evraro_cn = New SqlConnection(EltaNex.EltaNex.All_sSQL_Strg)
        EltaNex.EltaNex.JS_Set_cn = New SqlConnection(EltaNex.EltaNex.All1_sSQL_strg)

        Dim company As New Obj_J_Company With {.T_CO_CODE = "0", .T_CO_PATH = "EXAMPLE", .T_CO_NAME = "SHAH TEXTILES",
            .T_FROM_DATE = "01/04/2024", .T_TO_DATE = "31/03/2025"}
        Console.WriteLine("Company saved: " & New BLogic_J_Company().SaveDataObj(company))
        EltaNex.EltaNex.ccc_co_path = "EXAMPLE"
        EltaNex.EltaNex.Co_Set_Field()
        Console.WriteLine("Company chosen: " & EltaNex.EltaNex.ccc_co_code & " " & EltaNex.EltaNex.ccc_co_name &
                          ", year " & EltaNex.EltaNex.ccc_co_year1.ToShortDateString() & " to " & EltaNex.EltaNex.ccc_co_year2.ToShortDateString())

        Dim areas As New BLogic_Mst_Area()
        For Each name In {"RING ROAD", "VARACHHA"}
            Console.WriteLine("Area " & name & " saved: " & areas.SaveDataObj(New Obj_Mst_Area With {.T_AREA_NAME = name}))
        Next
        For code = 1 To 2
            Dim area = areas.GetDataObj("MST_AREA", "area_code = " & code)
            Console.WriteLine("Area " & area.T_AREA_CODE & ": " & area.T_AREA_NAME)
        Next
    End Sub
End Module
