' Holds one station record as public fields, set by the constructor to empty text or zero.
Namespace Objects

Public Class Obj_Mst_Station
    Public T_CO_PATH As String
    Public T_ST_CODE As Integer
    Public T_ST_NAME As String
    Public T_DIST As String
    Public T_STATE As String
    Public T_ADD_1 As String
    Public T_ADD_2 As String
    Public T_CITY As String
    Public T_FRM_TYPE As String
    ''' <summary>
    ''' T_PIN_CODE and T_DISTANCE are text, so leading zeros stay as written, and any arithmetic on
    ''' T_DISTANCE needs parsing first; T_STATE_CODE and T_CO_CODE are Integer.
    ''' </summary>
    Public T_PIN_CODE As String
    Public T_DISTANCE As String
    Public T_STATE_CODE As Integer
    Public T_VIEW_LOG As Integer
    Public T_CO_CODE As Integer
    Sub New()
        T_CO_PATH = String.Empty
        T_ST_CODE = 0
        T_ST_NAME = String.Empty
        T_DIST = String.Empty
        T_STATE = String.Empty
        T_ADD_1 = String.Empty
        T_ADD_2 = String.Empty
        T_CITY = String.Empty
        T_FRM_TYPE = String.Empty
        T_PIN_CODE = String.Empty
        T_DISTANCE = String.Empty
        T_STATE_CODE = 0
        T_VIEW_LOG = 0
        T_CO_CODE = 0
    End Sub

End Class
End Namespace
