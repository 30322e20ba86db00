' Builds a configurable captcha demo: on first load the form is filled from the SampleCaptcha
' control's current settings, the Validate button checks a typed code against it, and the Apply
' button writes the edited settings back. Setup runs in PreRender, after the click handlers, and
' is guarded by IsPostBack so later postbacks keep the user's entries from view state. Apply
' depends on the validators configured there to keep bad text away from Integer.Parse.
Option Strict On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System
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
  ''' Only the first request sets up labels, lists and validators. On postbacks these values return
  ''' from view state, so running the block again would overwrite the user's choices.
  ''' </summary>
  Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
    If Not IsPostBack Then
      ValidateButton.Text = "Validate"
      MessageCorrectLabel.Text = "Correct!"
      MessageIncorrectLabel.Text = "Incorrect!"
      ApplyButton.Text = "Apply"
      MessageCorrectLabel.Visible = False
      MessageIncorrectLabel.Visible = False

      ' The list holds the enum names, so the SelectedValue taken from the property's ToString is
      ' one of its items. Enum.Parse in ApplyButton_Click can turn any selection back into the
      ' enum.
      CodeTypeDropDown.DataSource = System.Enum.GetNames(GetType(CodeTypeEnum))
      CodeTypeDropDown.DataBind()
      CodeTypeDropDown.SelectedValue = SampleCaptcha.CodeType.ToString()

      TextStyleDropDown.DataSource = System.Enum.GetNames(GetType(TextStyleEnum))
      TextStyleDropDown.DataBind()
      TextStyleDropDown.SelectedValue = SampleCaptcha.TextStyle.ToString()

      ImageFormatDropDown.DataSource = System.Enum.GetNames(GetType(ImageFormatEnum))
      ImageFormatDropDown.DataBind()
      ImageFormatDropDown.SelectedValue = SampleCaptcha.ImageFormat.ToString()

      CodeLengthTextBox.Text = SampleCaptcha.CodeLength.ToString()
      CodeLengthRequiredValidator.ErrorMessage = "Code Length is a required value"
      CodeLengthRequiredValidator.Display = ValidatorDisplay.None
      ' Bounds are inclusive and compared as integers, so "13" passes while "14" or "abc" fails.
      ' Display None keeps the message off the page.
      CodeLengthRangeValidator.ErrorMessage = "Code Length must be a number between 4 and 13"
      CodeLengthRangeValidator.Type = ValidationDataType.Integer
      CodeLengthRangeValidator.MinimumValue = 4.ToString()
      CodeLengthRangeValidator.MaximumValue = 13.ToString()
      CodeLengthRangeValidator.Display = ValidatorDisplay.None

      WidthTextBox.Text = SampleCaptcha.ImageSize.Width.ToString()
      WidthRequiredValidator.ErrorMessage = "Width is a required value"
      WidthRequiredValidator.Display = ValidatorDisplay.None
      WidthRangeValidator.ErrorMessage = "Width must be a number between 100 and 500"
      WidthRangeValidator.Type = ValidationDataType.Integer
      WidthRangeValidator.MinimumValue = 100.ToString()
      WidthRangeValidator.MaximumValue = 500.ToString()
      WidthRangeValidator.Display = ValidatorDisplay.None

      HeightTextBox.Text = SampleCaptcha.ImageSize.Height.ToString()
      HeightRequiredValidator.ErrorMessage = "Height is a required value"
      HeightRequiredValidator.Display = ValidatorDisplay.None
      HeightRangeValidator.ErrorMessage = "Height must be a number between 40 and 200"
      HeightRangeValidator.Type = ValidationDataType.Integer
      HeightRangeValidator.MinimumValue = 40.ToString()
      HeightRangeValidator.MaximumValue = 200.ToString()
      HeightRangeValidator.Display = ValidatorDisplay.None

      PageValidationSummary.HeaderText = "Please correct the following errors:" 
      PageValidationSummary.DisplayMode = ValidationSummaryDisplayMode.BulletList
      ' With ShowSummary off, validation errors appear only in a browser message box.
      PageValidationSummary.ShowMessageBox = True
      PageValidationSummary.ShowSummary = False

      SoundEnabledCheckBox.Checked = SampleCaptcha.SoundEnabled
      ReloadEnabledCheckBox.Checked = SampleCaptcha.ReloadEnabled
    End If

    ' Input is lowercased as it is typed. ValidateButton_Click uppercases it again, so the case
    ' shown in the box does not change what is checked.
    CodeTextBox.Attributes.Add("onkeyup", "this.value = this.value.toLowerCase();")
  End Sub

  Protected Sub ValidateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidateButton.Click
    ' For example, " ab3k " becomes "AB3K" before it is passed to Validate.
    Dim sampleText As String = CodeTextBox.Text.Trim().ToUpper()
    If SampleCaptcha.Validate(sampleText) Then
      MessageCorrectLabel.Visible = True
      MessageIncorrectLabel.Visible = False
    Else
      MessageCorrectLabel.Visible = False
      MessageIncorrectLabel.Visible = True
    End If

    ' The next attempt starts with an empty box, whether this one passed or failed.
    CodeTextBox.Text = ""
  End Sub

  Protected Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
    ' ASP.NET validation
    Page.Validate()
    ' Returning here leaves the captcha unchanged and keeps empty or non-numeric text from
    ' reaching Integer.Parse below.
    If Page.IsValid = False Then
      Exit Sub
    End If

    ' New settings make the earlier answer and result message stale, so both are reset.
    CodeTextBox.Text = ""
    MessageCorrectLabel.Visible = False
    MessageIncorrectLabel.Visible = False

    SampleCaptcha.CodeLength = Integer.Parse(CodeLengthTextBox.Text)
    SampleCaptcha.CodeType = CType(System.Enum.Parse(GetType(CodeTypeEnum), CodeTypeDropDown.SelectedValue), CodeTypeEnum)
    SampleCaptcha.TextStyle = CType(System.Enum.Parse(GetType(TextStyleEnum), TextStyleDropDown.SelectedValue), TextStyleEnum)
    SampleCaptcha.ImageFormat = CType(System.Enum.Parse(GetType(ImageFormatEnum), ImageFormatDropDown.SelectedValue), ImageFormatEnum)
    ' The range validators have already limited width to 100–500 and height to 40–200.
    SampleCaptcha.ImageSize = New System.Drawing.Size( _
        Integer.Parse(WidthTextBox.Text), Integer.Parse(HeightTextBox.Text))

    SampleCaptcha.SoundEnabled = SoundEnabledCheckBox.Checked
    SampleCaptcha.ReloadEnabled = ReloadEnabledCheckBox.Checked
  End Sub
End Class
