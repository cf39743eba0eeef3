Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The receipt page as a browser meets it, on the site that tests/run starts at 127.0.0.1:PORT with tests/data.sql.
''' </summary>
Public Class ReceiptPageTests

    ''' <summary>
    ''' Tests drive the receipt page over HTTP against a running site and check its rendered HTML,
    ''' redirects and request trace. Every helper builds a new client with automatic redirects off,
    ''' so a 302 shows up as the response itself rather than as the page it points to. SignIn first
    ''' asks the login page to sign the user in, and Receipt then fetches the receipt page with that
    ''' same signed-in client. TraceOf brackets one request between clearing the site's trace and
    ''' reading back its first entry. Each test signs in afresh, so tests share only the server and
    ''' its data.
    ''' </summary>
    Private Shared Function Client() As HttpClient
        Dim handler As New HttpClientHandler With {.AllowAutoRedirect = False}
        Return New HttpClient(handler) With {.BaseAddress = New Uri("http://127.0.0.1:" & Environment.GetEnvironmentVariable("PORT"))}
    End Function

    ''' <summary>A client that the sign-in stand-in has signed in as the user.</summary>
    Private Shared Function SignIn(ByVal user As String) As HttpClient
        Dim signedIn = Client()
        ' The login page answers with a redirect that is not followed, but its auth cookie still
        ' lands in this client's handler and is sent on every later request.
        signedIn.GetAsync("/Obsalia/Login.aspx?user=" & user).Wait()
        Return signedIn
    End Function

    Private Shared Function Receipt(ByVal user As String, Optional ByVal query As String = "") As String
        ' The query is appended directly to the path, so it must be empty or begin with "?".
        Return SignIn(user).GetStringAsync("/mailfaxreceipt.aspx" & query).Result
    End Function

    ''' <summary>The site's trace of the one request that the action makes.</summary>
    Private Shared Function TraceOf(ByVal request As Action) As String
        ' Clearing first makes the action's request the first one recorded, so id=1 reads it; the
        ' trace is shared across the site, so two TraceOf calls running at once would mix their
        ' entries.
        Client().GetAsync("/trace.axd?clear=1").Wait()
        request()
        Return Client().GetStringAsync("/trace.axd?id=1").Result
    End Function

    <Fact>
    Public Sub SignedInUserSeesTheReceiptOfTheirMailSubmissionEncoded()
        Dim page As String = Nothing
        ' The lambda captures the page HTML so that one request serves both the trace check and
        ' the content checks below.
        Assert.Contains("mailfaxreceipt_aspx.LoadPageData", TraceOf(Sub() page = Receipt("alice")))
        Assert.Contains("Tire Rebate Center - Mail/Fax Submission Receipt", page)
        Assert.Contains("<span id=""lnkPrintPage"" onclick=""window.print(); return false;"">", page)
        Assert.Contains("<span id=""lblFaxNumber"">1-800-555-0199</span>", page)
        Assert.Contains("<span id=""lblBarCode"">Submission ID: 3</span>", page)
        For Each label In {"FName", "LName", "Address", "City", "State", "Zipcode", "Phone", "PoBox", "VehicleYear",
                           "VehicleMake", "VehicleModel", "TireModel", "TireSize", "SubmissionType"}
            ' Each expected value is the label name followed by "<", which must come back as
            ' "&lt;", so every field has to reach the HTML encoded.
            Assert.Contains("<span id=""lbl" & label & """>" & label & "&lt;</span>", page)
        Next
        Assert.Contains("<span id=""lblObsaliaPromoNumber"">55</span>", page)
    End Sub

    <Theory>
    <InlineData("alice", "Soccer League Name: Tigers &amp; Co<br />Rebate Code: R&lt;1")>
    <InlineData("bob", "Soccer League Name: <br />Rebate Code: ")>
    <InlineData("carol", Nothing)>
    Public Sub SoccerRowsShowForPromotion55Only(ByVal user As String, ByVal soccerInfo As String)
        Dim page = Receipt(user)
        If soccerInfo Is Nothing Then
            ' No soccer markup may appear at all, not even a hidden row.
            Assert.DoesNotContain("trSoccer", page)
        Else
            ' An empty display value, "display:;", is how a shown row renders.
            Assert.Contains("<tr id=""trSoccer1"" style=""display:;"">", page)
            Assert.Contains("<tr id=""trSoccer2"" style=""display:;"">", page)
            Assert.Contains("<span id=""lblSoccerInfo"">" & soccerInfo & "</span>", page)
        End If
    End Sub

    <Theory>
    <InlineData("?token=1", True)>
    <InlineData("", False)>
    <InlineData("?token=yes", False)>
    <InlineData("?token=2", False)>
    Public Sub OnlyToken1HidesTheSurveyRows(ByVal query As String, ByVal hidden As Boolean)
        Dim page = Receipt("alice", query)
        ' Only the exact value 1 hides the rows; no token, a non-numeric token or any other number
        ' leaves them shown.
        Assert.Equal(hidden, page.Contains("<tr id=""trSurvey1"" style=""display:none;"">"))
        Assert.Equal(hidden, page.Contains("<tr id=""trSurvey2"" style=""display:none;"">"))
    End Sub

    <Fact>
    Public Sub PostbackLoadsNoDataAndTheSurveyButtonRedirects()
        Dim browser = SignIn("alice")
        ' The hidden "__" fields are scraped and HTML-decoded so they post back exactly as
        ' rendered; without them ASP.NET would not treat the POST as a postback.
        Dim form = Regex.Matches(browser.GetStringAsync("/mailfaxreceipt.aspx").Result, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""").
            ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
        Assert.DoesNotContain("LoadPageData", TraceOf(Sub() browser.PostAsync("/mailfaxreceipt.aspx", New FormUrlEncodedContent(form)).Wait()))
        ' Adding the button's name and value makes ASP.NET raise its click on this postback.
        form("btnSurvey") = "Take the survey"
        Dim response = browser.PostAsync("/mailfaxreceipt.aspx", New FormUrlEncodedContent(form)).Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/survey1.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub AnonymousVisitorIsSentToSignInWithTheFaxNumberStillSet()
        Dim response = Client().GetAsync("/mailfaxreceipt.aspx").Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/Obsalia/Login.aspx", response.Headers.Location.OriginalString)
        ' The redirect's body still holds the rendered page, so the fax label is filled in even
        ' though the visitor is sent away.
        Assert.Contains("<span id=""lblFaxNumber"">1-800-555-0199</span>", response.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub ProfileIDsOfZeroOrBelowCountAsZero()
        Assert.Contains("<span id=""lblBarCode"">Submission ID: 0</span>", Receipt("bob"))
    End Sub

End Class
