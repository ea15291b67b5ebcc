' A Windows Forms text box that checks its text against a regular expression and a required flag.
' On failure it recolors itself, raises ValidateError and cancels the Validating event. Key
' handling uppercases typed characters, drops apostrophes, and turns Enter key-down messages into
' Tab before normal preprocessing. Gaining focus sets the background to BlanchedAlmond, and losing
' it sets it back to white. The constructor captures the starting colors that ValidateData
' restores when the text passes.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Drawing.Font
Imports System.Drawing

Imports Microsoft.VisualBasic.DateAndTime
Imports System.Web.UI.Design.WebControls
Imports System.Drawing.Design
Imports System.Collections.ArrayList

<System.ComponentModel.Designer(GetType(textbox_ctr_design), _
    GetType(System.ComponentModel.Design.IDesigner))> _
Public Class Js1_textbox
    Inherits System.Windows.Forms.TextBox

    Const WM_KEYDOWN = &H100
    Const WM_KEYUP = &H101
    Const WM_CHAR = &H102

    Private mForegroundColor As Color
    Private mBackgroundColor As Color
    Private mErrorForeColor As Color
    Private mErrorBackColor As Color
    Private mRequired As Boolean
    Private components As System.ComponentModel.IContainer

    Private mPattern As String


    Public Overrides Function PreProcessMessage(ByRef msg _
           As System.Windows.Forms.Message) As Boolean

        ' The low 16 bits of WParam carry the virtual key code, so Enter reads as 13.
        Dim keyCode As Keys = msg.WParam.ToInt32() And &HFFFF
        Dim processed As Boolean

        ' Suppress "Beep" sound
        processed = (msg.Msg = WM_KEYDOWN) And _
            (keyCode = Keys.Enter)
        ' Rewriting Enter to Tab means the base preprocessing sees a Tab key-down instead of
        ' Enter.
        If processed Then msg.WParam = Keys.Tab

        Return MyBase.PreProcessMessage(msg)

    End Function

    Public Event ValidateError( _
        ByVal eventMessage As String)

    <ComponentModel.Editor(GetType(RegexTypeEditor), _
     GetType(UITypeEditor))> _
    <Category("Customized Validation")> _
    <Description("Use this pattern for validating the text box.")> _
    Public Property Validation() As String
        Get
            Return mPattern
        End Get

        Set(ByVal Value As String)
            mPattern = Value
            ' In Visual Basic a string compared with Nothing is treated as empty, so revalidation
            ' runs only when there is text.
            If Text <> Nothing Then
                Focus()
                ValidateData()
            End If
        End Set
    End Property

    <Category("Customized Validation")> _
    <Description("Set to True if field is required.")> _
    Public Property Required() As Boolean
        Get
            Return mRequired
        End Get
        Set(ByVal Value As Boolean)
            mRequired = Value
        End Set
    End Property


    <Category("Customized Validation") _
    , Description("Change the background color of text box when error occures.")> _
     Public Property ErrorBackColor() As Color
        Get
            Return mErrorBackColor
        End Get
        Set(ByVal Value As Color)
            mErrorBackColor = Value
        End Set
    End Property


    <Category("Customized Validation") _
    , Description("Change the foreground color of text box when error occures.")> _
    Public Property ErrorForeColor() As Color
        Get
            Return mErrorForeColor
        End Get
        Set(ByVal Value As Color)
            mErrorForeColor = Value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property ForegroundColor() As Color
        Get
            Return mForegroundColor
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property BackgroundColor() As Color
        Get
            Return mBackgroundColor
        End Get
    End Property

    ''' <summary>
    ''' Overloads hides the base property for code typed as this class, and both accessors throw;
    ''' the designer also removes it from the property list.
    ''' </summary>
    Public Overloads Property CausesValidation() As Boolean
        Get
            Throw New Exception("CausesValidation not impemented")
        End Get
        Set(ByVal Value As Boolean)
            Throw New Exception("CausesValidation not impemented")
        End Set
    End Property

    ''' <summary>
    ''' Returns True on failure because the result is assigned directly to e.Cancel. Empty text
    ''' fails only when Required is set. Otherwise the colors reset, with a white background rather
    ''' than the stored one.
    ''' </summary>
    Private Function ValidateData() As Boolean

        Dim mVal As String = [Text]

        Dim exp As Regex
        Dim m As Match

        If mVal.Length = 0 Then
            If Required = True Then
                ForeColor = ErrorForeColor
                BackColor = ErrorBackColor
                RaiseEvent ValidateError( _
                    "Required Field Missing")
                Return True
            Else
                ForeColor = ForegroundColor
                BackColor = Color.White
                Return False
            End If
        Else

            ' A new Regex is built on each call, and a malformed pattern throws ArgumentException
            ' here. Match searches anywhere in the text unless the pattern is anchored, so "\d"
            ' accepts "AB1", and an empty pattern accepts any text.
            exp = New Regex(Validation)
            m = exp.Match(mVal)

            If m.Success = False Then
                ForeColor = ErrorForeColor
                BackColor = ErrorBackColor
                RaiseEvent ValidateError( _
                    "Invalid Field Entry")
                Return True
            Else
                ForeColor = ForegroundColor
                BackColor = BackgroundColor
                Return False
            End If
        End If
    End Function

    Private Sub TextBoxValidator_Validating _
        (ByVal sender As Object, ByVal e As CancelEventArgs) _
        Handles Me.Validating
        ' A True result cancels validation, so WinForms keeps focus in this box.
        e.Cancel = ValidateData()
    End Sub

    ' Note: the following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ResumeLayout(False)

    End Sub

    Private Sub evraro_TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        BackColor = Color.BlanchedAlmond

    End Sub

    Private Sub TextBoxValidator_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then

        End If
    End Sub

    Private Sub evraro_TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Every typed character is uppercased before the apostrophe check, so the check compares
        ' against the converted character.
        e.KeyChar = UCase(e.KeyChar)

        If e.KeyChar = "'" Then
            ' An apostrophe is replaced with the null character instead of being inserted as
            ' typed.
            e.KeyChar = Chr(0)
        End If
    End Sub

    Private Sub evraro_TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        BackColor = Color.White
    End Sub

    Sub New()
        MyBase.New()
        ' These colors are read before the assignments below, so ForegroundColor and
        ' BackgroundColor hold the base control's defaults, not black and white.
        mForegroundColor = ForeColor
        mBackgroundColor = BackColor
        mErrorForeColor = Color.White
        mErrorBackColor = Color.Red
        mRequired = False
        mPattern = ""
        BackColor = Color.White
        ForeColor = Color.Black

    End Sub
End Class
