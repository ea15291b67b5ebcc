' Holds a reduced account record as public fields, set to empty text or zero by the constructor.
' Apart from T_AC_AC_CODE, every member also appears with the same type in Obj_Mst_Ac_Mast.
Namespace Objects

Public Class Obj_Mst_Ac_Main_Mast
    Public T_CO_PATH As String
    Public T_GRAC_CODE As Integer
    Public T_AC_CODE As Integer
    Public T_AC_NAME As String
    Public T_ADD_1 As String
    Public T_ADD_2 As String
    Public T_ST_CODE As Integer
    Public T_DIST As String
    Public T_STATE As String
    Public T_PHONE_O As String
    Public T_PHONE_R As String
    Public T_MOBILE As String
    ''' <summary>
    ''' T_BR_CODE and T_TRNS_CODE are not assigned in the constructor, but as Integer fields they
    ''' still start at 0.
    ''' </summary>
    Public T_BR_CODE As Integer
    Public T_TRNS_CODE As Integer
    Public T_AC_AC_CODE As Integer
    Public T_GRAC_HEAD As String
    Public T_ST_NAME As String
    Public T_TRNS_NAME As String
    Public T_BROKER_NAME As String
    Sub New()

        T_CO_PATH = String.Empty
        T_GRAC_CODE = 0
        T_AC_CODE = 0
        T_AC_NAME = String.Empty
        T_ADD_1 = String.Empty
        T_ADD_2 = String.Empty
        T_ST_CODE = 0
        T_DIST = String.Empty
        T_STATE = String.Empty
        T_PHONE_O = String.Empty
        T_PHONE_R = String.Empty
        T_MOBILE = String.Empty
        T_AC_AC_CODE = 0
        T_GRAC_HEAD = String.Empty
        T_ST_NAME = String.Empty
        T_TRNS_NAME = String.Empty
        T_BROKER_NAME = String.Empty
    End Sub
End Class
End Namespace
