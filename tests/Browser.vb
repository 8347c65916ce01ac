Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Preglednik za testove stranica: čuva kolačiće i šalje natrag skrivena polja forme
''' </summary>
Public Class Browser
    ''' <summary>
    ''' SITE_URL overrides the site address; page names are appended directly, so it needs a
    ''' trailing slash.
    ''' </summary>
    Public Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8089/")
    ''' <summary>
    ''' Climbs four folders from the test output folder to src, where the tests read the files the
    ''' site writes.
    ''' </summary>
    Public Shared ReadOnly SiteRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src"))

    Public ReadOnly Cookies As New CookieContainer()
    ''' <summary>
    ''' The handler shares Cookies, so the login cookie from one response goes with every later
    ''' request from this Browser.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies})
    Public Html As String
    Public Url As Uri

    Public Function Open(ByVal page As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, Site & page))
    End Function

    ''' <summary>
    ''' Šalje formu zadnje stranice: skrivena polja i zadani parovi naziv, vrijednost
    ''' </summary>
    Public Function Post(ByVal ParamArray fields() As String) As String
        Dim form As New List(Of KeyValuePair(Of String, String))
        ' Hidden fields such as view state are picked up only when their attributes appear in
        ' exactly this order; values are HTML-decoded because the page encodes them in markup.
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form.Add(New KeyValuePair(Of String, String)(m.Groups(1).Value, WebUtility.HtmlDecode(m.Groups(2).Value)))
        Next
        ' Arguments alternate name and value; an odd count reads past the end of the array.
        For i As Integer = 0 To fields.Length - 1 Step 2
            form.Add(New KeyValuePair(Of String, String)(fields(i), fields(i + 1)))
        Next
        Dim request As New HttpRequestMessage(HttpMethod.Post, Url)
        request.Content = New FormUrlEncodedContent(form)
        Return Send(request)
    End Function

    Private Function Send(ByVal request As HttpRequestMessage) As String
        Dim response As HttpResponseMessage = client.SendAsync(request).Result
        ' Url is the address of the final request, so after a redirect it names the target page,
        ' and Post sends the next form there.
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Public Shared Function LoggedIn() As Browser
        Dim b As New Browser
        b.Open("Login.aspx")
        ' Opening the page first gives Post the hidden fields it must send back.
        b.Post("txtUsername", "admin", "txtLozinka", "lozinka", "btnPrijava", "Prijava")
        Return b
    End Function

    Public Shared Function UniqueName() As String
        Return "t" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function
End Class
