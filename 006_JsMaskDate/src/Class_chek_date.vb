''' <summary>
''' Holds one shared date range and checks entered dates against it; a_xy_msk must set the range
''' first, since until then both bounds hold the default Date value.
''' </summary>
Public Class Class_chek_date
    Public Shared msk_year1 As Date
    Public Shared msk_year2 As Date
    Public Shared Sub a_xy_msk(ByRef xy_year1, ByRef xy_year2)
        msk_year1 = CDate(xy_year1)
        msk_year2 = CDate(xy_year2)
    End Sub
    Public Shared Function chk_btwn_date(ByRef xdate) As Boolean
        Dim d1 As Date, d As Date
        d = CDate(xdate)
        ' In range returns False, so validation goes ahead, even after the future-date warning;
        ' outside the range returns True.
        If d.Date >= msk_year1.Date And d.Date <= msk_year2.Date Then
            d1 = Now.Date
            If d.Date > d1.Date Then
                MsgBox("Check System Date..........Today Date ( " & d1.Date.ToShortDateString & " )")
            End If
            Return False
        Else
            MsgBox("Date x Between :   " & msk_year1.Date.ToShortDateString & "   To   " & msk_year2.Date.ToShortDateString)
            Return True
        End If

    End Function
End Class
