<%@ Page Language="C#" AutoEventWireup="false" Inherits="VBNetBotDetectFeaturesDemo._Default" %>
<!DOCTYPE html>
<html>
<head>
  <title>CAPTCHA VB.NET features demo</title>
</head>
<body>
  <form id="DefaultForm" runat="server">
    <p><talmerel:Captcha ID="SampleCaptcha" runat="server" /></p>
    <p>
      <asp:TextBox ID="CodeTextBox" runat="server" />
      <asp:Button ID="ValidateButton" runat="server" CausesValidation="false" />
      <asp:Label ID="MessageCorrectLabel" runat="server" />
      <asp:Label ID="MessageIncorrectLabel" runat="server" />
    </p>
    <p>
      Code type: <asp:DropDownList ID="CodeTypeDropDown" runat="server" />
      Code length: <asp:TextBox ID="CodeLengthTextBox" runat="server" />
      <asp:RequiredFieldValidator ID="CodeLengthRequiredValidator" runat="server" ControlToValidate="CodeLengthTextBox" />
      <asp:RangeValidator ID="CodeLengthRangeValidator" runat="server" ControlToValidate="CodeLengthTextBox" />
    </p>
    <p>
      Text style: <asp:DropDownList ID="TextStyleDropDown" runat="server" />
      Image format: <asp:DropDownList ID="ImageFormatDropDown" runat="server" />
    </p>
    <p>
      Width: <asp:TextBox ID="WidthTextBox" runat="server" />
      <asp:RequiredFieldValidator ID="WidthRequiredValidator" runat="server" ControlToValidate="WidthTextBox" />
      <asp:RangeValidator ID="WidthRangeValidator" runat="server" ControlToValidate="WidthTextBox" />
      Height: <asp:TextBox ID="HeightTextBox" runat="server" />
      <asp:RequiredFieldValidator ID="HeightRequiredValidator" runat="server" ControlToValidate="HeightTextBox" />
      <asp:RangeValidator ID="HeightRangeValidator" runat="server" ControlToValidate="HeightTextBox" />
    </p>
    <p>
      Sound: <asp:CheckBox ID="SoundEnabledCheckBox" runat="server" />
      Reload: <asp:CheckBox ID="ReloadEnabledCheckBox" runat="server" />
      <asp:Button ID="ApplyButton" runat="server" />
      <asp:ValidationSummary ID="PageValidationSummary" runat="server" />
    </p>
  </form>
</body>
</html>
