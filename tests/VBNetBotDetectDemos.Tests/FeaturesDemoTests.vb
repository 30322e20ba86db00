Public Class FeaturesDemoTests

    Private Shared Function Apply(ByVal site As DemoSite, ByVal page As String, ByVal codeLength As String, _
                                  ByVal ParamArray checkBoxes As String()) As String
        Dim fields As New List(Of String) From {"CodeTypeDropDown", "Numeric", "CodeLengthTextBox", codeLength, _
                                                "TextStyleDropDown", "Chess", "ImageFormatDropDown", "Png", _
                                                "WidthTextBox", "250", "HeightTextBox", "50", "ApplyButton", "Apply"}
        For Each checkBox As String In checkBoxes
            fields.AddRange({checkBox, "on"})
        Next
        Return site.Post(page, fields.ToArray())
    End Function

    <Fact>
    Public Sub AppliedSettingsDrawTheImageAndTheRightCodeIsCorrect()
        Using site As New DemoSite("005_VBNetBotDetectFeaturesDemo")
            Dim page As String = Apply(site, site.GetPage(""), "4")
            Dim image As Byte() = site.Client.GetByteArrayAsync(DemoSite.ImageUrl(page)).Result
            Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, image.Take(4).ToArray())

            page = site.Post(page, "CodeTextBox", DemoSite.FindNumericCode(page, 4), "ValidateButton", "Validate")
            Assert.Contains("Correct!", page)
            Assert.DoesNotContain("Incorrect!", page)
        End Using
    End Sub

    <Fact>
    Public Sub OutOfRangeCodeLengthIsRefused()
        Using site As New DemoSite("005_VBNetBotDetectFeaturesDemo")
            Dim page As String = Apply(site, site.GetPage(""), "14")
            Assert.Contains("Code Length must be a number between 4 and 13", page)
            Assert.Contains("imageType=Jpeg", page)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsLastAcrossValidate()
        Using site As New DemoSite("005_VBNetBotDetectFeaturesDemo")
            Dim page As String = site.Post(Apply(site, site.GetPage(""), "4"), "CodeTextBox", "wrong", "ValidateButton", "Validate")
            Assert.Contains("imageType=Png", page)
            Assert.NotNull(DemoSite.FindNumericCode(page, 4))
        End Using
    End Sub

    <Fact>
    Public Sub SoundPlaysTheCodeOnce()
        Using site As New DemoSite("005_VBNetBotDetectFeaturesDemo")
            Dim shortSound As String = SoundUrl(Apply(site, site.GetPage(""), "4", "SoundEnabledCheckBox"))
            Dim response As HttpResponseMessage = site.Client.GetAsync(shortSound).Result
            Assert.Equal("audio/wav", response.Content.Headers.ContentType.MediaType)
            Dim shortLength As Integer = response.Content.ReadAsByteArrayAsync().Result.Length
            Assert.Empty(site.Client.GetByteArrayAsync(shortSound).Result)

            Dim page As String = Apply(site, site.GetPage(""), "8", "SoundEnabledCheckBox")
            Assert.True(shortLength < site.Client.GetByteArrayAsync(SoundUrl(page)).Result.Length)
            Assert.DoesNotContain("Play sound", Apply(site, page, "8"))
        End Using
    End Sub

    Private Shared Function SoundUrl(ByVal page As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(page, "TalmerelCaptchaImage\.aspx\?[^""]*imageType=wav").Value)
    End Function

    <Fact>
    Public Sub ReloadBringsANewImageWithTheSameSettings()
        Using site As New DemoSite("005_VBNetBotDetectFeaturesDemo")
            Dim page As String = Apply(site, site.GetPage(""), "4", "ReloadEnabledCheckBox")
            Dim reloaded As String = site.Post(page, "SampleCaptcha", "Reload")
            Assert.NotEqual(DemoSite.ImageUrl(page), DemoSite.ImageUrl(reloaded))
            Assert.Contains("imageType=Png", reloaded)
            Assert.NotNull(DemoSite.FindNumericCode(reloaded, 4))
            Assert.DoesNotContain("Correct!", reloaded)
        End Using
    End Sub

End Class
