''' <summary>
''' A browser session against the running site (BASE_URL, else http://127.0.0.1:8090/).
''' </summary>
Public Class Site
    ''' <summary>
    ''' The BASE_URL environment variable, when set, replaces the local default address.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("BASE_URL"), "http://127.0.0.1:8090/")
    Public ReadOnly Client As HttpClient

    ''' <summary>
    ''' The default handler keeps cookies, so the session set by the stub sign-in page carries over
    ''' to later requests. A followRedirects of False lets a test see a redirect response itself.
    ''' </summary>
    Public Sub New(Optional ByVal outlet As String = Nothing, Optional ByVal followRedirects As Boolean = True)
        Client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = followRedirects}) With {.BaseAddress = New Uri(BaseUrl)}
        If outlet IsNot Nothing Then
            Post("stubs/Login.aspx", New Dictionary(Of String, String) From {{"UserCode", "tst"}, {"HoCode", "HO01"}, {"IndentOutletCode", outlet}})
        End If
    End Sub

    Public Function GetPage(ByVal url As String) As String
        Return Client.GetStringAsync(url).Result
    End Function

    Public Function Post(ByVal url As String, ByVal fields As Dictionary(Of String, String)) As String
        Dim response = Client.PostAsync(url, New FormUrlEncodedContent(fields)).Result
        response.EnsureSuccessStatusCode()
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>Posts the page's form back as a browser would, raised by the control named target.</summary>
    Public Function PostBack(ByVal url As String, ByVal html As String, ByVal target As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing) As String
        Dim form As New Dictionary(Of String, String)
        ' Only opening input and select tags are read. A select tag carries no value attribute, so
        ' it posts an empty value unless fields sets it.
        For Each input As Match In Regex.Matches(html, "<(input|select)[^>]*>")
            Dim attrs As New Dictionary(Of String, String)
            ' Only one of the two quote groups matches, so joining them gives the value, decoded
            ' so that &amp; becomes &.
            For Each a As Match In Regex.Matches(input.Value, "(\w+)=(?:""([^""]*)""|'([^']*)')")
                attrs(a.Groups(1).Value.ToLower()) = WebUtility.HtmlDecode(a.Groups(2).Value & a.Groups(3).Value)
            Next
            ' Buttons, image buttons and radios are left out, as a browser sends only the one
            ' clicked or checked. Tests pass those through fields.
            If attrs.ContainsKey("name") AndAlso Not {"button", "submit", "image", "radio"}.Contains(If(attrs.GetValueOrDefault("type"), "")) Then
                form(attrs("name")) = attrs.GetValueOrDefault("value", "")
            End If
        Next
        form("__EVENTTARGET") = target
        ' The given fields are applied last, so each one overrides the value read from the page.
        If fields IsNot Nothing Then
            For Each f In fields
                form(f.Key) = f.Value
            Next
        End If
        Return Post(url, form)
    End Function

    ''' <summary>The text of the element with that id.</summary>
    Public Shared Function Text(ByVal html As String, ByVal id As String) As String
        Return Regex.Match(html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value.Trim()
    End Function
End Class
