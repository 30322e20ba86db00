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
            Dim page As String = Apply(site, site.GetPage(""), "4", "SoundEnabledCheckBox")
            Dim image As Byte() = site.Client.GetByteArrayAsync(DemoSite.ImageUrl(page)).Result
            Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, image.Take(4).ToArray())

            Dim code As String = SoundCode(site, page)
            Dim viewState As String = Encoding.ASCII.GetString(Convert.FromBase64String( _
                Regex.Match(page, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value))
            Using sha As New Security.Cryptography.SHA256Managed()
                Assert.DoesNotContain(Convert.ToBase64String(sha.ComputeHash(Encoding.ASCII.GetBytes(code))), viewState)
            End Using

            Dim answered As String = site.Post(page, "CodeTextBox", code, "ValidateButton", "Validate")
            Assert.Contains("Correct!", answered)
            Assert.DoesNotContain("Incorrect!", answered)
            Assert.Contains("Incorrect!", site.Post(page, "CodeTextBox", code, "ValidateButton", "Validate"))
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
            Dim page As String = site.Post(Apply(site, site.GetPage(""), "4", "SoundEnabledCheckBox"), _
                                           "CodeTextBox", "wrong", "ValidateButton", "Validate")
            Assert.Contains("imageType=Png", page)
            Assert.Matches("^[1-9]{4}$", SoundCode(site, page))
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

    ''' <summary>
    ''' The code that the page's sound plays, read from each tone's pitch: after the 44 byte header
    ''' a character is 2000 samples of tone at 8000 Hz, which cross the middle twice the frequency
    ''' over four times, then 1000 of silence; '0' is 200 Hz and each step 15 Hz more.
    ''' </summary>
    Private Shared Function SoundCode(ByVal site As DemoSite, ByVal page As String) As String
        Dim sound As Byte() = site.Client.GetByteArrayAsync(SoundUrl(page)).Result
        Dim code As String = ""
        For start As Integer = 44 To sound.Length - 3000 Step 3000
            Dim crossings As Integer = 0
            For i As Integer = start + 1 To start + 1999
                If (sound(i) >= 128) <> (sound(i - 1) >= 128) Then crossings += 1
            Next
            code &= ChrW(AscW("0"c) + CInt((crossings * 2 - 200) / 15))
        Next
        Return code
    End Function

    <Fact>
    Public Sub ReloadBringsANewImageWithTheSameSettings()
        Using site As New DemoSite("005_VBNetBotDetectFeaturesDemo")
            Dim page As String = Apply(site, site.GetPage(""), "4", "ReloadEnabledCheckBox", "SoundEnabledCheckBox")
            Dim reloaded As String = site.Post(page, "SampleCaptcha", "Reload")
            Assert.NotEqual(DemoSite.ImageUrl(page), DemoSite.ImageUrl(reloaded))
            Assert.Contains("imageType=Png", reloaded)
            Assert.Matches("^[1-9]{4}$", SoundCode(site, reloaded))
            Assert.DoesNotContain("Correct!", reloaded)
        End Using
    End Sub

End Class
