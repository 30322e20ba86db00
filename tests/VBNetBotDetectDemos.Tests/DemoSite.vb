''' <summary>
''' A demo site served through ./serve on a free loopback port, used as a browser would.
''' </summary>
Public NotInheritable Class DemoSite
    Implements IDisposable

    Private ReadOnly _serve As Process
    Public ReadOnly Client As HttpClient
    Public ReadOnly Folder As String

    Public Sub New(ByVal demo As String)
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "serve"))
            root = Path.GetDirectoryName(root)
        Loop
        Folder = Path.Combine(root, demo, "src")

        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim start As New ProcessStartInfo("bash", "serve " & demo & " " & port)
        start.WorkingDirectory = root
        start.UseShellExecute = False
        _serve = Process.Start(start)

        Dim handler As New HttpClientHandler()
        handler.CookieContainer = New CookieContainer()
        Client = New HttpClient(handler)
        Client.BaseAddress = New Uri("http://127.0.0.1:" & port & "/")
        Client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) Chrome/120.0")
        For attempt As Integer = 1 To 120
            Try
                GetPage("")
                Return
            Catch ex As AggregateException When attempt < 120
                Threading.Thread.Sleep(500)
            Catch
                Dispose()
                Throw
            End Try
        Next
    End Sub

    Public Function GetPage(ByVal path As String) As String
        Return Client.GetStringAsync(path).Result
    End Function

    ''' <summary>
    ''' Submits the page's form with its hidden fields and the given name, value pairs.
    ''' </summary>
    Public Function Post(ByVal page As String, ByVal ParamArray fields As String()) As String
        Dim form As New Dictionary(Of String, String)
        For Each hidden As Match In Regex.Matches(page, "type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            form(hidden.Groups(1).Value) = hidden.Groups(2).Value
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Client.PostAsync("Default.aspx", New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Function

    Public Shared Function ImageUrl(ByVal page As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(page, "TalmerelCaptchaImage\.aspx\?[^""]*").Value)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & _serve.Id).WaitForExit()
        _serve.WaitForExit(20000)
        Client.Dispose()
    End Sub

End Class
