Public Class FeaturesDemoTests

    Private Shared Function Apply(ByVal site As DemoSite, ByVal codeLength As String) As String
        Return site.Post(site.GetPage(""), "CodeTypeDropDown", "Numeric", "CodeLengthTextBox", codeLength, _
                         "TextStyleDropDown", "Chess", "ImageFormatDropDown", "Png", _
                         "WidthTextBox", "250", "HeightTextBox", "50", "ApplyButton", "Apply")
    End Function

    <Fact>
    Public Sub AppliedSettingsDrawTheImageAndTheRightCodeIsCorrect()
        Using site As New DemoSite("005_VBNetBotDetectFeaturesDemo")
            Dim page As String = Apply(site, "4")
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
            Dim page As String = Apply(site, "14")
            Assert.Contains("Code Length must be a number between 4 and 13", page)
            Assert.Contains("imageType=Jpeg", page)
        End Using
    End Sub

End Class
