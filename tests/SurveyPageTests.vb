' The jobs of the survey page, through the site that ./site.sh test serves.
Public Class SurveyPageTests
    ''' <summary>
    ''' Gives the values of the check boxes the page rendered as ticked, in page order; the regex
    ''' relies on checked coming right before value in the markup.
    ''' </summary>
    Private Shared Function Ticked(ByVal page As String) As IEnumerable(Of String)
        Return Regex.Matches(page, "checked=""checked"" value=""(\d+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value)
    End Function

    <Fact>
    Public Sub AnonymousVisitorSeesTheFactorsOfTheServicesPromotion()
        ' A visitor who has not signed in is anonymous, yet the page still lists the factors
        ' question's answers 121 to 125 with none ticked.
        Dim page As String = New Visitor().Open(Survey)
        Assert.Matches("<title>\s*CydeTec Redemption Step 1\s*</title>", page)
        Assert.Contains(">Which factors matter most to you when buying tires?</span>", page)
        Assert.Equal({"121", "122", "123", "124", "125"}, Regex.Matches(page, "name=""cblFactors\$\d"" value=""(\d+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
        Assert.Empty(Ticked(page))
    End Sub

    <Fact>
    Public Sub NextSavesTheCookiesAnswersAndTheTickedFactorsInANewCart()
        Dim visitor As New Visitor
        visitor.Open(Survey)
        ' Counted before posting, because every test shares the state file and it already holds
        ' earlier carts.
        Dim before As Integer = State().Carts.Count
        Dim response As HttpResponseMessage = visitor.Post(False, "cblFactors$0=121", "cblFactors$2=123", "btnNext=Next")
        Assert.Equal("/mobile/cydetec/user/rewardstatus.aspx", response.Headers.Location.OriginalString)
        Assert.Equal(before + 1, State().Carts.Count)
        ' The cookie's answers come first as questions 1 to 11, then one 12:value entry for each
        ' ticked factor.
        Assert.Equal(Visitor.CookieAnswers.Concat({"12:121", "12:123"}), Answers(State().Carts.Last()))
    End Sub

    <Fact>
    Public Sub NextWithoutTheSurveyCookieSavesTheAnswersKeptInTheSession()
        Dim visitor As New Visitor(False)
        ' Opening step 2 with the cookie's fields in the query string keeps the answers in the
        ' session instead of a cookie.
        visitor.Open("/mobile/CydeTec/user/survey2.aspx?" & Visitor.Cookie)
        visitor.Open(Survey)
        visitor.Post(False, "cblFactors$0=121", "btnNext=Next")
        Assert.Equal(Visitor.CookieAnswers.Concat({"12:121"}), Answers(State().Carts.Last()))
    End Sub

    <Fact>
    Public Sub NextFromTheUpdatePanelWithNothingTickedSavesMinusOneAndRedirects()
        Dim visitor As New Visitor
        visitor.Open(Survey)
        ' The ScriptManager field names the UpdatePanel and the button, making this a partial
        ' postback, so the redirect arrives in the delta body rather than a Location header.
        Dim response As HttpResponseMessage = visitor.Post(True, "ScriptManager1=upSurvey|btnNext", "__ASYNCPOST=true", "btnNext=Next")
        Assert.EndsWith("|pageRedirect||/mobile/cydetec/user/rewardstatus.aspx|", response.Content.ReadAsStringAsync().Result)
        ' A post with no factor ticked is stored as a single 12:-1 answer.
        Assert.Equal(Visitor.CookieAnswers.Concat({"12:-1"}), Answers(State().Carts.Last()))
    End Sub

    <Fact>
    Public Sub BackGoesToTheSurveysSecondStep()
        Dim visitor As New Visitor
        visitor.Open(Survey)
        Assert.Equal("/mobile/CydeTec/user/survey2.aspx", visitor.Post(False, "btnBack=Back").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub NextSavesASignedInUsersIdentity()
        Dim visitor As New Visitor
        ' The service data knows bob with user ID U-1002.
        visitor.SignIn("bob")
        visitor.Open(Survey)
        visitor.Post(False, "cblFactors$1=122", "btnNext=Next")
        Dim cart As Step1Values = State().Carts.Last()
        Assert.Equal("U-1002", cart.UserID)
        ' The identifier is U-1002's place in IdentifiedUsers, counting from 1, whatever earlier
        ' tests added.
        Assert.Equal(State().IdentifiedUsers.IndexOf("U-1002") + 1, cart.IdentifierID)
        Assert.Equal("bob", cart.CreateUser)
    End Sub

    <Fact>
    Public Sub ASignedInUsersSavedCartIsShownAndReplacedByNext()
        ' Cart 0 first, so the first Next saves a new cart instead of loading one left by an
        ' earlier test.
        GiveCart("alice", 0)
        Dim visitor As New Visitor
        visitor.SignIn("alice")
        visitor.Open(Survey)
        visitor.Post(False, "cblFactors$1=122", "cblFactors$3=124", "btnNext=Next")
        Dim saved As MinoLix.Web.Services.SurveyService.State = State()
        Dim cartID As Integer = saved.Carts.Last().CartID
        ' OptIn is set only in the stored state, so the final assertion shows that the second save
        ' carried it over from the loaded cart.
        saved.Carts.Last().OptIn = True
        Keep(saved)
        ' Points alice's profile at the saved cart, as an earlier step would, so the next open
        ' loads and ticks its factors.
        GiveCart("alice", cartID)

        Assert.Equal({"122", "124"}, Ticked(visitor.Open(Survey)))
        visitor.Post(False, "cblFactors$0=121", "cblFactors$1=122", "cblFactors$3=124", "btnNext=Next")
        Dim cart As Step1Values = State().Carts.Last()
        ' The same count and the same ID show that the save replaced the cart instead of adding
        ' one.
        Assert.Equal(saved.Carts.Count, State().Carts.Count)
        Assert.Equal(cartID, cart.CartID)
        ' Skip(11) drops the cookie's answers and leaves the factors ticked on the second post.
        Assert.Equal({"12:121", "12:122", "12:124"}, Answers(cart).Skip(11))
        Assert.True(cart.OptIn)
        ' PromotionID 1 is the value GiveCart writes into the profile.
        Assert.Equal(1, cart.PromotionID)
    End Sub

    <Fact>
    Public Sub ANameTheServiceDoesNotKnowOpensThePage()
        Dim visitor As New Visitor
        ' The service data does not know nobody, so the visitor stays unidentified and the page
        ' still renders the factors.
        visitor.SignIn("nobody")
        Assert.Contains("name=""cblFactors$0""", visitor.Open(Survey))
    End Sub
End Class
