' Turns database rows and checked list or grid rows into UI contents and SQL-style value lists for
' report filtering. The two DataSet_To_ListView routines fetch rows through the shared
' BLogic_Com_Function instance and fill a ListView. The remaining routines walk a list's or grid's
' items and build a parenthesised, comma-separated list from the items that are checked or
' unchecked. When nothing matches, they substitute a fixed placeholder list so the text stays well
' formed. Callers read the result from the ByRef argument or from the single-element array that is
' returned.
Namespace BusinessLogic
Public Class BLogic_Com_Reports_Function
    ''' <summary>
    ''' Data-access helper shared by both ListView-filling methods; it is created once per instance
    ''' of this class.
    ''' </summary>
    Private Bus_CommLogic As New BLogic_Com_Function




#Region "List"

    ''' <summary>
    ''' Optional column parameters use the literal text "NULL" to mean "not supplied". Only columns
    ''' 3 and 4 are checked against it, so P_Column1 and P_Column2 must always name real columns of
    ''' the result.
    ''' </summary>
    Sub DataSet_To_ListView(ByRef P_ListView As ListView, ByVal P_Table As String, ByVal P_Column_All As String, ByVal P_Column1 As String, ByVal P_Column2 As String, ByVal P_Order As String, Optional ByVal P_Query As String = "NULL", Optional ByVal P_Column3 As String = "NULL", Optional ByVal P_Column4 As String = "NULL")
        Dim MyData As New DataTable
        MyData = Bus_CommLogic.GetData_ByColumn(P_Table, P_Column_All, P_Order, P_Query)
        P_ListView.Items.Clear()
        If MyData.Rows.Count > 0 Then
            ' DataTable.Select with no filter returns every row, sorted by P_Order used as a sort
            ' expression.
            Dim dtrow As DataRow() = MyData.Select(Nothing, P_Order)
            MyData = Nothing
            Dim i As Integer = 0
            Dim LV_Add As ListViewItem
            For i = 0 To dtrow.Length - 1
                ' Each item's text is P_Column1 and its image index is 1. Items(i) on the
                ' following lines only matches this new item because the list was cleared before
                ' the loop.
                LV_Add = P_ListView.Items.Add(CStr(dtrow(i)(P_Column1)), 1)
                P_ListView.Items(i).SubItems.Add(dtrow(i)(P_Column2))
                If P_Column3 <> "NULL" Then
                    P_ListView.Items(i).SubItems.Add(dtrow(i)(P_Column3))
                End If
                If P_Column4 <> "NULL" Then
                    P_ListView.Items(i).SubItems.Add(dtrow(i)(P_Column4))
                End If
            Next i
        Else
            MyData = Nothing
        End If
    End Sub

    Sub DataSet_To_ListView_Without_CoPath(ByRef P_ListView As ListView, ByVal P_Table As String, ByVal P_Column_All As String, ByVal P_Column1 As String, ByVal P_Column2 As String, ByVal P_Order As String, Optional ByVal P_Query As String = "NULL", Optional ByVal P_Column3 As String = "NULL", Optional ByVal P_Column4 As String = "NULL")
        Dim MyData As New DataTable

        MyData = Bus_CommLogic.GetData_ByColumn_Without_CoPath(P_Table, P_Column_All, P_Order, P_Query)
        ' Items are cleared whether or not rows come back, so an empty result empties the list.
        If MyData.Rows.Count > 0 Then
            ' Sorting here makes item order follow P_Order, whatever order the data-access call
            ' returned.
            Dim dtrow As DataRow() = MyData.Select(Nothing, P_Order)
            MyData = Nothing
            P_ListView.Items.Clear()
            Dim LV_Add As ListViewItem
            For i As Integer = 0 To dtrow.Length - 1
                LV_Add = P_ListView.Items.Add(CStr(dtrow(i)(P_Column1)), 1)
                P_ListView.Items(i).SubItems.Add(dtrow(i)(P_Column2))
                If P_Column3 <> "NULL" Then
                    ' ToString turns a DBNull or non-string value into text before it becomes a
                    ' sub-item.
                    P_ListView.Items(i).SubItems.Add(dtrow(i)(P_Column3).ToString)
                End If
                If P_Column4 <> "NULL" Then
                    P_ListView.Items(i).SubItems.Add(dtrow(i)(P_Column4).ToString)
                End If
            Next i
        Else
            P_ListView.Items.Clear()
            MyData = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds "[a,b]" from sub-item 1 of each checked item. P_Sting2 is accepted but never written.
    ''' </summary>
    Sub Set_ListView_To_String(ByRef P_ListView As Object, ByRef P_Sting As Object, Optional ByRef P_Sting2 As Object = "NULL")
        Dim iii As Integer
        Dim AAAAA As Integer = 0
        P_Sting = "["
        For iii = 0 To P_ListView.Items.Count - 1
            If P_ListView.Items(iii).Checked = True Then
                ' AAAAA acts as a first-item flag, so commas go only between values. For example,
                ' checked values 5 and 7 give "[5,7]".
                P_Sting = P_Sting + IIf(AAAAA <> 0, ",", "") + P_ListView.Items(iii).SubItems.Item(1).Text.Trim()
                AAAAA = 1
            End If
        Next
        P_Sting = P_Sting + "]"
        ' With no checked items, the fixed placeholder list is substituted in place of "[]".
        If P_Sting = "[]" Then P_Sting = "[999999]"
    End Sub

    ''' <summary>
    ''' Same walk as Set_ListView_To_String, but it uses parentheses and also sets P_Sting2 to "()".
    ''' </summary>
    Sub Set_ListView_To_String_1(ByRef P_ListView As Object, ByRef P_Sting As Object, Optional ByRef P_Sting2 As Object = "NULL")
        Dim iii As Integer
        Dim AAAAA As Integer = 0
        P_Sting = "("
        P_Sting2 = "("
        For iii = 0 To P_ListView.Items.Count - 1
            If P_ListView.Items(iii).Checked = True Then
                P_Sting = P_Sting + IIf(AAAAA <> 0, ",", "") + P_ListView.Items(iii).SubItems.Item(1).Text.Trim()
                AAAAA = 1
            End If
        Next
        P_Sting = P_Sting + ")"
        P_Sting2 = P_Sting2 + ")"
        If P_Sting = "()" Then P_Sting = "(999999)"
    End Sub

    ''' <summary>
    ''' Expects a grid whose column 0 holds a true/false check value and whose column 1 holds the
    ''' value to collect.
    ''' </summary>
    Sub Set_GridView_To_String_Without_CoPath(ByRef P_GridView As Object, ByRef P_Sting As Object, Optional ByRef P_Sting2 As Object = "NULL", Optional ByRef P_Column_Index As Object = 0)
        Dim iii As Integer
        Dim AAAAA As Integer = 0
        P_Sting = "("
        For iii = 0 To P_GridView.RowCount - 1
            If P_GridView.Rows(iii).Cells(0).Value = True Then
                ' Each value is wrapped in single quotes with embedded quotes doubled. For
                ' example, O'Neil becomes 'O''Neil', which keeps the text a valid SQL string
                ' literal.
                P_Sting = P_Sting + IIf(AAAAA <> 0, ",", "") + "'" + P_GridView.Rows(iii).Cells(1).Value.ToString.Replace("'", "''") + "'"
                AAAAA = 1
            End If
        Next
        P_Sting = P_Sting + ")"
        ' With no checked rows the result is ('') rather than (), so an IN clause built from it
        ' still has one element.
        If P_Sting = "()" Then P_Sting = "('')"
    End Sub

    ''' <summary>
    ''' Like the grid version, but it reads the sub-item at P_Column_Index. The trimmed text is
    ''' quoted with quotes doubled.
    ''' </summary>
    Sub Set_ListView_To_String_Without_CoPath(ByRef P_ListView As Object, ByRef P_Sting As Object, Optional ByRef P_Sting2 As Object = "NULL", Optional ByRef P_Column_Index As Object = 0)
        Dim iii As Integer
        Dim AAAAA As Integer = 0
        P_Sting = "("
        For iii = 0 To P_ListView.Items.Count - 1
            If P_ListView.Items(iii).Checked = True Then
                P_Sting = P_Sting + IIf(AAAAA <> 0, ",", "") + "'" + P_ListView.Items(iii).SubItems.Item(P_Column_Index).Text.Trim().Replace("'", "''") + "'"
                AAAAA = 1
            End If
        Next
        P_Sting = P_Sting + ")"
        If P_Sting = "()" Then P_Sting = "('')"
    End Sub

    ''' <summary>
    ''' Mirror of the previous method: it collects unchecked items instead of checked ones.
    ''' </summary>
    Sub Set_ListView_To_String_Without_CoPath_False(ByRef P_ListView As Object, ByRef P_Sting As Object, Optional ByRef P_Sting2 As Object = "NULL", Optional ByRef P_Column_Index As Object = 0)
        Dim iii As Integer
        Dim AAAAA As Integer = 0
        P_Sting = "("
        For iii = 0 To P_ListView.Items.Count - 1
            If P_ListView.Items(iii).Checked = False Then
                P_Sting = P_Sting + IIf(AAAAA <> 0, ",", "") + "'" + P_ListView.Items(iii).SubItems.Item(P_Column_Index).Text.Trim().Replace("'", "''") + "'"
                AAAAA = 1
            End If
        Next
        P_Sting = P_Sting + ")"
        If P_Sting = "()" Then P_Sting = "('')"
    End Sub

#End Region


#Region "PRN"

    Sub Prn_Viewer_9_Report(ByRef P_Report_Souce As Object, ByVal P_Zoom_No As Object)
    End Sub


    Sub Prn_Viewer_9_PrintDirect(ByRef P_Report_Souce As Object)
        ' PrintOut is resolved at run time on the passed report object, so that object must expose
        ' a parameterless PrintOut method.
        P_Report_Souce.PrintOut()
    End Sub

#End Region


#Region "Get"

#Region "Get_String"


    ''' <summary>
    ''' Same result as Set_ListView_To_String_Without_CoPath with column 0. It also returns the list
    ''' as a one-element array.
    ''' </summary>
    Function GetListView_To_String_Without_CoPath(ByRef P_ListView As Object, ByRef P_Sting As Object, Optional ByRef P_Sting2 As Object = "NULL") As String()
        Dim iii As Integer
        Dim AAAAA As Integer = 0

        P_Sting = "("
        For iii = 0 To P_ListView.Items.Count - 1
            If P_ListView.Items(iii).Checked = True Then
                P_Sting = P_Sting + IIf(AAAAA <> 0, ",", "") + "'" + P_ListView.Items(iii).SubItems.Item(0).Text.Trim().Replace("'", "''") + "'"
                AAAAA = 1
            End If
        Next
        P_Sting = P_Sting + ")"
        If P_Sting = "()" Then P_Sting = "('')"
        Return New String() {CStr(P_Sting)}
    End Function

    ''' <summary>
    ''' Returns whichever of "In (checked)" or "Not In (unchecked)" is shorter, using the item text
    ''' at sub-item 0.
    ''' </summary>
    Function GetListView_To_String_TrueFalse(ByRef P_ListView As Object) As String()
        Dim Tx_Return As String = ""
        Dim Tx_Return_In As String = ""
        Dim Tx_Return_NotIn As String = ""
        For iii As Integer = 0 To P_ListView.Items.Count - 1
            If P_ListView.Items(iii).Checked = True Then
                Tx_Return_In += IIf(Tx_Return_In = "", "(", ",") + "'" + P_ListView.Items(iii).SubItems.Item(0).Text.Trim().Replace("'", "''") + "'"
            Else
                Tx_Return_NotIn += IIf(Tx_Return_NotIn = "", "(", ",") + "'" + P_ListView.Items(iii).SubItems.Item(0).Text.Trim().Replace("'", "''") + "'"
            End If
        Next

        If Tx_Return_In <> "" Then
            Tx_Return_In &= ")"
        End If
        If Tx_Return_NotIn <> "" Then
            Tx_Return_NotIn &= ")"
        End If
        ' If every item falls on one side (all checked, all unchecked or no items), one list is
        ' empty and the fixed fallback clause is returned.
        If Tx_Return_In = "" Or Tx_Return_NotIn = "" Then
            Tx_Return = "Not In ('*9x')"
        Else
            ' Worked example: A is checked and B, C are not. In is "('A')" (length 5) and NotIn is
            ' "('B','C')" (length 9), so the result is "In ('A')". Equal lengths also choose In.
            If Tx_Return_In.Length > Tx_Return_NotIn.Length Then
                Tx_Return = "Not In " & Tx_Return_NotIn
            Else
                Tx_Return = "In " & Tx_Return_In
            End If
        End If
        Return New String() {Tx_Return}
    End Function

    ''' <summary>
    ''' Returns an In clause for checked items only, or the fallback clause when none are checked.
    ''' </summary>
    Function GetListView_To_String_TrueOnly(ByRef P_ListView As Object) As String()
        Dim Tx_Return As String = ""
        Dim Tx_Return_In As String = ""
        Dim Tx_Return_NotIn As String = ""
        For iii As Integer = 0 To P_ListView.Items.Count - 1
            If P_ListView.Items(iii).Checked = True Then
                Tx_Return_In += IIf(Tx_Return_In = "", "(", ",") + "'" + P_ListView.Items(iii).SubItems.Item(0).Text.Trim().Replace("'", "''") + "'"
            Else
                Tx_Return_NotIn += IIf(Tx_Return_NotIn = "", "(", ",") + "'" + P_ListView.Items(iii).SubItems.Item(0).Text.Trim().Replace("'", "''") + "'"
            End If
            ' Lists are closed on the last pass of the loop. With zero items the loop never runs,
            ' both lists stay empty, and the fallback is returned.
            If iii = P_ListView.Items.Count - 1 Then
                If Tx_Return_In <> "" Then
                    Tx_Return_In &= ")"
                End If
                If Tx_Return_NotIn <> "" Then
                    Tx_Return_NotIn &= ")"
                End If
            End If
        Next

        If Tx_Return_In = "" Then
            Tx_Return = "Not In ('*9x')"
        Else
            Tx_Return = "In " & Tx_Return_In
        End If
        Return New String() {Tx_Return}
    End Function

#End Region


#End Region

End Class

End Namespace
