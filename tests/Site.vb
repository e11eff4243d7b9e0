' The site that ./site.sh test serves, and the files its stand-ins keep there.
Public Module Site
    Public ReadOnly Folder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src"))
    Public ReadOnly Url As String = Environment.GetEnvironmentVariable("SITE_URL")
    Public Const Survey As String = "/mobile/CydeTec/user/survey3.aspx"

    ' The service stand-in's files, read and kept here as the site does.
    Sub New()
        MinoLix.Web.Services.SurveyService.SiteFolder = Folder
    End Sub

    ' What the service stand-in keeps.
    Public Function State() As MinoLix.Web.Services.SurveyService.State
        Return MinoLix.Web.Services.SurveyService.Stored()
    End Function

    Public Sub Keep(ByVal state As MinoLix.Web.Services.SurveyService.State)
        MinoLix.Web.Services.SurveyService.Keep(state)
    End Sub

    ' Sets the user's profile, as an earlier survey step would.
    Public Sub GiveCart(ByVal user As String, ByVal cartID As Integer)
        Directory.CreateDirectory(Path.Combine(Folder, "App_Data"))
        Call <profiles><profile user=<%= user %> CartID=<%= cartID %> PromotionID="1"/></profiles>.Save(Path.Combine(Folder, "App_Data", "profiles.xml"))
    End Sub

    ' A cart's answers as "question:value".
    Public Function Answers(ByVal cart As Step1Values) As IEnumerable(Of String)
        Return cart.Survey.Select(Function(q) q.Number & ":" & q.SelectedValue)
    End Function
End Module

' A browser with cookies (the survey cookie among them unless told otherwise) that shows each
' redirect instead of following it.
Public Class Visitor
    Public Const Cookie As String = "vyear=2023&vmake=1&vmodel=12&hasmich=1&expect=2&vehicles=3&age=4&years=5&tires=6&brand=7&hear=8"
    Public Shared ReadOnly CookieAnswers As String() = {"1:2023", "2:1", "3:12", "4:1", "5:2", "6:3", "7:4", "8:5", "9:6", "10:7", "11:8"}
    Private ReadOnly client As HttpClient
    Private path As String
    Private fields As List(Of KeyValuePair(Of String, String))

    Public Sub New(Optional ByVal surveyCookie As Boolean = True)
        Dim cookies As New Net.CookieContainer
        If surveyCookie Then cookies.Add(New Uri(Url), New Net.Cookie("survey", Cookie))
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = cookies, .AllowAutoRedirect = False})
        client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/156.0.0.0 Safari/537.36")
    End Sub

    ' Opens a page and keeps its form's hidden fields for the next post.
    Public Function Open(ByVal pagePath As String) As String
        Dim page As HttpResponseMessage = client.GetAsync(Url & pagePath).Result
        Assert.Equal(Net.HttpStatusCode.OK, page.StatusCode)
        path = pagePath
        Dim html As String = page.Content.ReadAsStringAsync().Result
        fields = Regex.Matches(html, "type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""").Cast(Of Match)().
            Select(Function(m) New KeyValuePair(Of String, String)(m.Groups(1).Value, Net.WebUtility.HtmlDecode(m.Groups(2).Value))).ToList()
        Return html
    End Function

    ' Posts the opened page's form with the given "name=value" fields, as the UpdatePanel's
    ' asynchronous postback or as a plain one.
    Public Function Post(ByVal async As Boolean, ByVal ParamArray more() As String) As HttpResponseMessage
        Dim form As New Net.Http.FormUrlEncodedContent(fields.Concat(more.Select(Function(f) New KeyValuePair(Of String, String)(f.Split("="c)(0), f.Split("="c)(1)))))
        If async Then form.Headers.Add("X-MicrosoftAjax", "Delta=true")
        Return client.PostAsync(Url & path, form).Result
    End Function

    Public Sub SignIn(ByVal name As String)
        Open("/stubs/login.aspx")
        Post(False, "txtName=" & name, "btnSignIn=Sign in")
    End Sub
End Class
