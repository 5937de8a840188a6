''' <summary>
''' Talks HTTP to the site that test.sh started (SITE_URL), as a browser would.
''' </summary>
Public Module Site
    Public Const Browser As String = "Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/120.0 Safari/537.36"
    Public Const MailFolder As String = "/tmp/survey1-mail"
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .UseCookies = False}) With {
        .BaseAddress = New Uri(If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/"))}

    Public Function Send(ByVal path As String, ByVal cookie As String, Optional ByVal form As Dictionary(Of String, String) = Nothing, Optional ByVal userAgent As String = Browser) As HttpResponseMessage
        Dim request As New HttpRequestMessage(If(form Is Nothing, HttpMethod.Get, HttpMethod.Post), path)
        If form IsNot Nothing Then request.Content = New FormUrlEncodedContent(form)
        If cookie <> "" Then request.Headers.Add("Cookie", cookie)
        request.Headers.TryAddWithoutValidation("User-Agent", userAgent)
        Return client.SendAsync(request).Result
    End Function

    Public Function Html(ByVal response As HttpResponseMessage) As String
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>
    ''' Signs the user in through the sign-in stand-in and gives back its forms cookie.
    ''' </summary>
    Public Function SignIn(ByVal user As String) As String
        Return Send("signin/signin.ashx?user=" + user, "").Headers.GetValues("Set-Cookie").First().Split(";"c)(0)
    End Function

    ''' <summary>
    ''' The page's hidden fields with the given fields on top, as the browser posts them.
    ''' </summary>
    Public Function PostBack(ByVal html As String, ByVal ParamArray fields() As String) As Dictionary(Of String, String)
        Dim form = Regex.Matches(html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""").Cast(Of Match)().ToDictionary(Function(m) m.Groups(1).Value, Function(m) Net.WebUtility.HtmlDecode(m.Groups(2).Value))
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return form
    End Function

    ''' <summary>
    ''' The postback of pressing Next with the six answers chosen.
    ''' </summary>
    Public Function PressNext(ByVal html As String, ByVal ParamArray answers() As String) As Dictionary(Of String, String)
        Dim names = {"ddlHowManyVehicles", "ddlAge", "ddlHowManyYears", "ddlHowManyTires", "ddlWhatTireBrand", "ddlHowDidYouHear"}
        Return PostBack(html, names.Zip(answers, Function(name, value) {name, value}).SelectMany(Function(pair) pair).Concat({"btnNext", "Next"}).ToArray())
    End Function

    Public Function Matches(ByVal html As String, ByVal pattern As String) As String()
        Return Regex.Matches(html, pattern).Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Public Function ViewState(ByVal html As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(Matches(html, "__VIEWSTATE"" value=""([^""]*)")(0)))
    End Function
End Module
