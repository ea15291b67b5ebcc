' Holds one record as plain public fields with no behaviour of its own. The only logic is the
' constructor, which gives every field a known starting value, so a caller can fill some fields
' and read the rest without meeting Nothing.
Namespace Objects

Public Class Obj_Acg_Mast
    Public T_GRCHR_CODE As String
    Public T_GRAC_CODE As Integer
    Public T_GRAC_HEAD As String
    Public T_GRAC_TYPE As String
    Public T_PRIMARY_CD As Integer
    Public T_PRIMARY_YN As String
    Public T_CH_STATUS As Boolean
    Public T_VIEW_LOG As Integer

    ''' <summary>
    ''' T_DB_DR_CR is text, while every other T_DB_ member is a Boolean flag; a new object has all
    ''' of those flags False.
    ''' </summary>
    Public T_DB_DR_CR As String
    Public T_DB_BRK As Boolean
    Public T_DB_TRNS As Boolean
    Public T_DB_CST As Boolean
    Public T_DB_GST As Boolean
    Public T_DB_PAN As Boolean
    Public T_DB_MG As Boolean
    Public T_DB_DUE As Boolean
    Public T_DB_ADT As Boolean
    Public T_DB_INT As Boolean
    Public T_DB_MAX As Boolean
    Public T_DB_MIN As Boolean
    Public T_DB_TDS As Boolean
    Public T_DB_EDU As Boolean
    Public T_DB_SUR As Boolean
    Public T_PRIMARY_NM As String
    Sub New()

        ' The String assignments matter most, because without them these fields would start as
        ' Nothing rather than empty text.
        T_GRCHR_CODE = String.Empty
        T_GRAC_CODE = 0
        T_GRAC_HEAD = String.Empty
        T_GRAC_TYPE = String.Empty
        T_PRIMARY_CD = 0
        T_PRIMARY_YN = String.Empty
        T_CH_STATUS = False
        T_VIEW_LOG = 0
        T_DB_DR_CR = String.Empty
        T_DB_BRK = False
        T_DB_TRNS = False
        T_DB_CST = False
        T_DB_GST = False
        T_DB_PAN = False
        T_DB_MG = False
        T_DB_DUE = False
        T_DB_ADT = False
        T_DB_INT = False
        T_DB_MAX = False
        T_DB_MIN = False
        T_DB_TDS = False
        T_DB_EDU = False
        T_DB_SUR = False
        T_PRIMARY_NM = String.Empty


    End Sub
End Class
End Namespace
