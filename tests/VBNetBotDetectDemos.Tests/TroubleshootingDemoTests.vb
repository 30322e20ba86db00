Public Class TroubleshootingDemoTests

    <Fact>
    Public Sub WrongCodeAndSimulatedError()
        Using site As New DemoSite("004_VBNetBotDetectTroubleshootingDem")
            Dim page As String = site.Post(site.GetPage(""), "CodeTextBox", "wrong", "ValidateButton", "Validate")
            Assert.Contains("Incorrect!", page)

            Dim log As String = Path.Combine(site.Folder, "error.log")
            File.Delete(log)
            page = site.Post(page, "CauseErrorButton", "Simulate error")
            Assert.Contains("CaptchaWebException: Simulated exception", File.ReadAllText(log))
            Assert.Contains("error.log", page)
            Assert.DoesNotContain("error.log", site.GetPage(""))
        End Using
    End Sub

End Class
