<%@ Application Language="C#" Inherits="VBNetBotDetectFeaturesDemo.Global" %>
