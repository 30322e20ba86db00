Option Strict On
Option Explicit On


Partial Public Class _Default

    '''<summary>
    '''SampleCaptcha control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SampleCaptcha As Global.Talmerel.BotDetect.Captcha

    '''<summary>
    '''ValidateButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidateButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CodeTextBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodeTextBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MessageCorrectLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MessageCorrectLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MessageIncorrectLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MessageIncorrectLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CodeLengthTextBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodeLengthTextBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CodeLengthRequiredValidator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodeLengthRequiredValidator As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CodeLengthRangeValidator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodeLengthRangeValidator As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''ApplyButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ApplyButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CodeTypeDropDown control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodeTypeDropDown As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TextStyleDropDown control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TextStyleDropDown As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''WidthTextBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents WidthTextBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''WidthRequiredValidator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents WidthRequiredValidator As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''WidthRangeValidator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents WidthRangeValidator As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''HeightTextBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HeightTextBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HeightRequiredValidator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HeightRequiredValidator As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''HeightRangeValidator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HeightRangeValidator As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''ImageFormatDropDown control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImageFormatDropDown As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PageValidationSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PageValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''SoundEnabledCheckBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SoundEnabledCheckBox As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''ReloadEnabledCheckBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ReloadEnabledCheckBox As Global.System.Web.UI.WebControls.CheckBox
End Class
