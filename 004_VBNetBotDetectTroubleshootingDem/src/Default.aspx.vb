Imports System.Web
Imports System.Web.UI.WebControls

Imports Talmerel.BotDetect
Imports Talmerel.BotDetect.Exceptions

''' <summary>
''' Default aspx.
''' </summary>
Public Class _Default
  Inherits System.Web.UI.Page

#Region " Web Form Designer generated code "

  ''' <summary>
  ''' Designer initialization.
  ''' </summary>
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
  End Sub

  ''' <summary>
  ''' Designer placeholder.
  ''' </summary>
  Private designerPlaceholderDeclaration As System.Object

  ''' <summary>
  ''' Page init.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    ' required by Web Form Designer
    InitializeComponent()
  End Sub

#End Region


  ''' <summary>
  ''' Message Correct label.
  ''' </summary>
  Protected WithEvents MessageCorrectLabel As Label

  ''' <summary>
  ''' Message Incorrect label.
  ''' </summary>
  Protected WithEvents MessageIncorrectLabel As Label

  ''' <summary>
  ''' CAPTCHA instance.
  ''' </summary>
  Protected WithEvents SampleCaptcha As Captcha

  ''' <summary>
  ''' CAPTCHA textbox.
  ''' </summary>
  Protected WithEvents CodeTextBox As TextBox

  ''' <summary>
  ''' Validate button.
  ''' </summary>
  Protected WithEvents ValidateButton As Button

  ''' <summary>
  ''' Cause error button.
  ''' </summary>
  Protected WithEvents CauseErrorButton As Button

  ''' <summary>
  ''' Error label.
  ''' </summary>
  Protected WithEvents ErrorLabel As Label

  ''' <summary>
  ''' Page PreRender event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender
    ' These texts are assigned only on the first load.
    If Not IsPostBack Then
      ValidateButton.Text = "Validate"
      MessageCorrectLabel.Text = "Correct!"
      MessageIncorrectLabel.Text = "Incorrect!"
      MessageCorrectLabel.Visible = False
      MessageIncorrectLabel.Visible = False

      CauseErrorButton.Text = "Simulate error"
      ErrorLabel.Text = "An error has been generated. Please check the 'error.log' file."
    End If

    ' check for error
    If Session("error") <> Nothing Then
      ErrorLabel.Visible = True
      ' The error notice is shown on its own, without a CAPTCHA result beside it.
      MessageCorrectLabel.Visible = False
      MessageIncorrectLabel.Visible = False

      ' Clearing the flag here means the notice appears on one page load only.
      Session("error") = Nothing ' immediately reset the session variable
    Else
      ErrorLabel.Visible = False
    End If

    ' convert captcha code to lowercase
    Me.CodeTextBox.Attributes.Add("onkeyup", "this.value = this.value.toLowerCase();")

    ' The click that throws never reaches PreRender, so only Validate postbacks get here. The
    ' code is trimmed and upper-cased first, so " ab3x " from the lower-casing box is checked as
    ' "AB3X".
    If IsPostBack Then
      ' convert captcha code to uppercase for validation
      Dim code As String = Me.CodeTextBox.Text.Trim().ToUpper()

      ' validate CAPTCHA
      If Me.SampleCaptcha.Validate(code) Then
        Me.MessageCorrectLabel.Visible = True
        Me.MessageIncorrectLabel.Visible = False
      Else
        Me.MessageCorrectLabel.Visible = False
        Me.MessageIncorrectLabel.Visible = True
      End If

      ' Each attempt starts with an empty box.
      Me.CodeTextBox.Text = ""
    End If
  End Sub

  ''' <summary>
  ''' Cause error button click event handler.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Protected Sub CauseErrorButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CauseErrorButton.Click
    ' The flag is set before the throw because nothing after the throw runs. Application_Error
    ' then redirects to Default.aspx, where PreRender reads this flag to show the error notice.
    Session("error") = True
    ' simulate an error
    Throw New CaptchaWebException("Simulated exception")
  End Sub

End Class
