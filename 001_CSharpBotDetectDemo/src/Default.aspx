<%@ Page Language="C#" AutoEventWireup="false" Inherits="CSharpBotDetectDemo._Default" %>
<!DOCTYPE html>
<html>
<head>
  <title>CAPTCHA C# demo</title>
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
    <p>
      <asp:Button ID="CauseErrorButton" runat="server" OnClick="CauseErrorButton_Click" />
      <asp:Label ID="ErrorLabel" runat="server" />
    </p>
  </form>
</body>
</html>
