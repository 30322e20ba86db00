' Randomizes the code type, length and text style of a CAPTCHA in a handler for its
' PreDrawCaptchaImage event, and checks the visitor's typed code on postback. Page_Load attaches
' that handler, and Page_PreRender sets the label texts on first load and shows one of the two
' result labels after validation. The text box is lowercased in the browser as the visitor types,
' but the server upper-cases it before checking.
Imports System.Drawing
Imports Talmerel.BotDetect

Public Class _Default
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Despite its name, this handles Init, so the pre-draw handler is attached at the start of the
    ''' page's life.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        AddHandler SampleCaptcha.PreDrawCaptchaImage, AddressOf SampleCaptcha_PreDrawCaptchaImage
    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.PreRender

        If (Not IsPostBack) Then
            ValidateButton.Text = "Validate"
            MessageCorrectLabel.Text = "Correct!"
            MessageIncorrectLabel.Text = "Incorrect!"
            MessageCorrectLabel.Visible = False
            MessageIncorrectLabel.Visible = False
        End If

        ' Each key release lowercases the box in the browser; the server-side ToUpper below undoes
        ' this before validation.
        CodeTextBox.Attributes.Add("onkeyup", "this.value = this.value.toLowerCase();")

        If (IsPostBack) Then
            ' validation
            Dim code = CodeTextBox.Text.Trim().ToUpper()
            If (SampleCaptcha.Validate(code)) Then
                MessageCorrectLabel.Visible = True
                MessageIncorrectLabel.Visible = False
            Else
                MessageCorrectLabel.Visible = False
                MessageIncorrectLabel.Visible = True
            End If
            ' clear retyped code
            CodeTextBox.Text = ""
        End If
    End Sub

	Protected Sub SampleCaptcha_PreDrawCaptchaImage(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs)
		' The sender must implement ICaptcha, or CType throws InvalidCastException.
		Dim cpt As ICaptcha = CType(sender, ICaptcha)
		' With no arguments, any value of CodeTypeEnum can be chosen.
		cpt.CodeType = RandomizationHelper.GetRandomCodeType()
		' The bounds are inclusive, so the length is 4, 5 or 6.
		cpt.CodeLength = RandomizationHelper.GetRandomCodeLength(4, 6)

		Dim styleSet() As TextStyleEnum = {TextStyleEnum.RandomSerif, _
                                         TextStyleEnum.RandomSansSerif, _
                                         TextStyleEnum.RandomMonospace, _
                                         TextStyleEnum.RandomDomesticTypography, _
                                         TextStyleEnum.RandomHandwriting, _
                                         TextStyleEnum.ProfessorXing, _
                                         TextStyleEnum.IgnVar, _
                                         TextStyleEnum.LucidaScript, _
                                         TextStyleEnum.Bronx}

		' Each of the nine listed styles is equally likely.
		cpt.TextStyle = RandomizationHelper.GetRandomTextStyle(styleSet)
	End Sub
	
End Class
