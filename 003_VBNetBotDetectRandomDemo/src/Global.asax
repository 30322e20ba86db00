<%@ Application Language="C#" Inherits="VBNetBotDetectRandomDemo.Global" %>
