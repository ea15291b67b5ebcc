Namespace Utils
    ''' <summary>
    ''' Table names, ledger book codes (cbj) and message texts shared by the BusinessLogic classes.
    ''' </summary>
    Public Module JS_Validation
        Public Const TABLE_TRANDATA As String = "T_TRANDATA"
        Public Const TABLE_SL As String = "SL"
        Public Const TABLE_PU As String = "PU"

        Public Const MSG_NULLVALUE As String = "Empty value not allowed"
        Public Const MSG_DUPLICATEVALUE As String = "Duplicate value not allowed"
        Public Const MSG_DELETE_DONE As String = "Record deleted"
        Public Const MSG_DELETE_NOTDONE As String = "Record not deleted"
    End Module
End Namespace
