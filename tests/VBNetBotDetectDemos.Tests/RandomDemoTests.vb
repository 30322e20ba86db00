Public Class RandomDemoTests

    <Fact>
    Public Sub ImageAndWrongCode()
        Using site As New DemoSite("003_VBNetBotDetectRandomDemo")
            Dim page As String = site.GetPage("")
            Dim image As Byte() = site.Client.GetByteArrayAsync(DemoSite.ImageUrl(page)).Result
            Assert.Equal(New Byte() {&HFF, &HD8}, New Byte() {image(0), image(1)})

            page = site.Post(page, "CodeTextBox", "wrong", "ValidateButton", "Validate")
            Assert.Contains("Incorrect!", page)
        End Using
    End Sub

End Class
