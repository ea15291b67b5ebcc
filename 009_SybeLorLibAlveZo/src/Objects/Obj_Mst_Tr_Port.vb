' Holds one record as public fields, each set by the constructor to empty text or zero.
' T_TRNS_CODE, T_VIEW_LOG and T_AC_CODE are the only numeric members; contact, address and mode
' values are all text.
Namespace Objects

Public Class Obj_Mst_Tr_Port

    Public T_CO_PATH As String
    Public T_TRNS_CODE As Integer
    Public T_TRNS_NAME As String
    Public T_ADD_1 As String
    Public T_ADD_2 As String
    Public T_CITY As String
    Public T_PHONE_1 As String
    Public T_TRNS_GSTIN As String
    Public T_TRNS_Email As String
    ''' <summary>
    ''' T_TRNS_PINCODE is text, so leading zeros survive as written, and nothing checks its length
    ''' or format.
    ''' </summary>
    Public T_TRNS_PINCODE As String
    Public T_TRNS_STATE As String
    Public T_TRNS_MODE As String
    Public T_VIEW_LOG As Integer
    Public T_AC_CODE As Integer
    Sub New()

        T_CO_PATH = String.Empty
        T_TRNS_CODE = 0
        T_TRNS_NAME = String.Empty
        T_ADD_1 = String.Empty
        T_ADD_2 = String.Empty
        T_CITY = String.Empty
        T_PHONE_1 = String.Empty
        T_TRNS_GSTIN = String.Empty
        T_TRNS_Email = String.Empty
        T_TRNS_PINCODE = String.Empty
        T_TRNS_STATE = String.Empty
        T_TRNS_MODE = String.Empty
        T_VIEW_LOG = 0
        T_AC_CODE = 0
    End Sub
End Class
End Namespace
