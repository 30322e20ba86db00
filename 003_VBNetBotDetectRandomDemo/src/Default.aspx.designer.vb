Option Strict On
Option Explicit On

Partial Public Class _Default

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
    '''SampleCaptcha control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SampleCaptcha As Global.Talmerel.BotDetect.Captcha

    '''<summary>
    '''CodeTextBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CodeTextBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ValidateButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ValidateButton As Global.System.Web.UI.WebControls.Button
End Class
