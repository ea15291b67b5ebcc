Namespace Utils
    ''' <summary>
    ''' Values shared by the voucher classes when they post round-off to the ledger.
    ''' </summary>
    Public Module Module_All
        ' Date of the invoice or entry being posted.
        Public TInvDate As Date
        ' Round off amount should not come in party ac from 11/02/2023 (11 February 2023).
        Public TRoundOffDt As Date = New Date(2023, 2, 11)
    End Module
End Namespace
