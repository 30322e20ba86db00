<%@ Page Language="C#" AutoEventWireup="false" Inherits="VBNetBotDetectRandomDemo._Default" %>
<!DOCTYPE html>
<html>
<head>
  <title>CAPTCHA VB.NET random demo</title>
</head>
<body>
  <form id="DefaultForm" runat="server">
    <p><talmerel:Captcha ID="SampleCaptcha" runat="server" /></p>
    <p>
      <asp:TextBox ID="CodeTextBox" runat="server" />
      <asp:Button ID="ValidateButton" runat="server" />
      <asp:Label ID="MessageCorrectLabel" runat="server" />
      <asp:Label ID="MessageIncorrectLabel" runat="server" />
    </p>

  </form>
</body>
</html>
