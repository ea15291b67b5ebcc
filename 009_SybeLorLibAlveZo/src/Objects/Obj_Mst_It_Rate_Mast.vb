' Holds one rate row as public fields, all starting at zero or empty text. T_IT_PCS is a whole
' number while T_RATE and T_IT_QTY are Decimal, so a value such as 2.75 stays exact.
Namespace Objects

Public Class Obj_Mst_It_Rate_Mast
    Public T_CO_PATH As String
    Public T_AC_CODE As Integer
    Public T_ST_CODE As Integer
    Public T_SR_NO As Integer
    Public T_ITEM_CODE As Integer
    Public T_RATE As Decimal
    Public T_MN_ITEM_CODE As Integer
    Public T_IT_PCS As Integer
    Public T_IT_QTY As Decimal
    Sub New()
        T_CO_PATH = String.Empty
        T_AC_CODE = 0
        T_ST_CODE = 0
        T_SR_NO = 0
        T_ITEM_CODE = 0
        T_RATE = 0
        T_MN_ITEM_CODE = 0
        T_IT_PCS = 0
        T_IT_QTY = 0.00
    End Sub
End Class
End Namespace
