' The presenter's answers from the service's data (stubs/service-data.xml).
Public Class Step1PresenterTests
    ' Keeps what the presenter hands to the view.
    Private Class RecordingView
        Implements MinoLix.Web.Views.IStep1View
        ''' <summary>
        ''' These are read-write, unlike the interface, so tests can read back and reset what the
        ''' presenter wrote.
        ''' </summary>
        Public Property IsExistingUser As Boolean Implements MinoLix.Web.Views.IMembershipView.IsExistingUser
        Public Property LoginResult As UserLogin Implements MinoLix.Web.Views.IMembershipView.LoginResult
        Public Property LoginUserInformation As UserInformation Implements MinoLix.Web.Views.IMembershipView.LoginUserInformation
        Public Property LoginUserUID As Integer Implements MinoLix.Web.Views.IMembershipView.LoginUserUID
        Public Property Promotions As List(Of Promotion) Implements MinoLix.Web.Views.IStep1View.Promotions
        Public Property SaveCartID As Integer Implements MinoLix.Web.Views.IStep1View.SaveCartID
        Public Property SavedData As Step1Values Implements MinoLix.Web.Views.IStep1View.SavedData
        Public Property SurveyConfigurables As List(Of SurveyQuestion) Implements MinoLix.Web.Views.IStep1View.SurveyConfigurables
        Public Property ValidateData As Step1ValidationItems Implements MinoLix.Web.Views.IStep1View.ValidateData
        Public Property VehicleMakes As List(Of GenericListItem) Implements MinoLix.Web.Views.IStep1View.VehicleMakes
        Public Property VehicleModels As List(Of GenericListItem) Implements MinoLix.Web.Views.IStep1View.VehicleModels
        Public Property VehicleYears As List(Of GenericListItem) Implements MinoLix.Web.Views.IStep1View.VehicleYears
    End Class

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test starts with a fresh
    ''' view and presenter.
    ''' </summary>
    Private ReadOnly view As New RecordingView
    Private ReadOnly presenter As New MinoLix.Web.Presenters.Step1Presenter(view)

    Public Sub New()
        ' Points the service's data and state files at src/, because AppDomainAppPath has no site
        ' folder outside ASP.NET; the presenter's service reads SiteFolder only when it is called,
        ' so setting it here is early enough.
        MinoLix.Web.Services.SurveyService.SiteFolder = Site.Folder
    End Sub

    <Fact>
    Public Sub GetPromotionsPassesOnlyPromotionsMatchingBothValuesAndTheFirstOnesQuestions()
        ' Brand 2 and channel 1 match only promotion 2, and question 12 of that promotion's survey
        ' has the answers 221 and 222.
        presenter.GetPromotions(2, 1)
        Assert.Equal({2}, view.Promotions.Select(Function(p) p.PromotionID))
        Assert.Equal({221, 222}, view.SurveyConfigurables.Single(Function(q) q.Number = 12).Answers.Select(Function(a) a.Value))

        ' Cleared first, so the null check below shows that GetPromotions set no questions when it
        ' found no promotion.
        view.SurveyConfigurables = Nothing
        presenter.GetPromotions(1, 2)
        Assert.Empty(view.Promotions)
        Assert.Null(view.SurveyConfigurables)
    End Sub

    <Fact>
    Public Sub GetVehicleMakesGivesTheMakesOfThatYearOnceEach()
        ' Makes are grouped by value, so a make with several 2023 models shows once; the texts
        ' keep the order of the data.
        presenter.GetVehicleMakes(1, 2023)
        Assert.Equal({"Ford", "Honda"}, view.VehicleMakes.Select(Function(m) m.Text))
        presenter.GetVehicleMakes(1, 2024)
        Assert.Equal({1}, view.VehicleMakes.Select(Function(m) m.Value))
        ' A promotionID of -1 takes every promotion, which adds make 2 for 2024 beside promotion
        ' 1's make 1.
        presenter.GetVehicleMakes(-1, 2024)
        Assert.Equal({1, 2}, view.VehicleMakes.Select(Function(m) m.Value))
    End Sub

    <Fact>
    Public Sub GetVehicleModelsGivesTheModelsOfThatMakeAndYear()
        presenter.GetVehicleModels(1, 1, 2023)
        Assert.Equal({"Focus", "F-150"}, view.VehicleModels.Select(Function(m) m.Text))
        presenter.GetVehicleModels(1, 1, 2024)
        Assert.Equal({12}, view.VehicleModels.Select(Function(m) m.Value))
        ' Promotion 2 has no 2024 model of make 1, so the view gets an empty list rather than
        ' Nothing.
        presenter.GetVehicleModels(2, 1, 2024)
        Assert.Empty(view.VehicleModels)
    End Sub
End Class
