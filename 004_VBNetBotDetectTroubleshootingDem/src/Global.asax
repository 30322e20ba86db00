<%@ Application Language="C#" Inherits="VBNetBotDetectTroubleshootingDemo.Global" %>
