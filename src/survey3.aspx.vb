' Shows a survey step page whose checkbox list carries question 12 and saves it together with the
' earlier answers 1 to 11, which are read from a "survey" cookie or from session. The page acts as
' the view for a membership presenter and a Step1 presenter, both created in Init with the page
' passed in; the write-only interface properties are the page's only inputs from them. On the
' first request, Load asks for promotions and, for signed-in users, user details and any saved
' cart data. Cart, user, identifier, opt-in and validation values are kept in ViewState so they
' survive postbacks. Next validates, saves and redirects to the reward status page; Back goes to
' survey2.aspx.
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports MinoLix.Web
Imports MinoLix.Web.UI

Public Partial Class mobile_CydeTec_user_survey3
    Inherits BasePage
    Implements System.Web.SessionState.IRequiresSessionState
    Implements MinoLix.Web.Views.IMembershipView
    Implements MinoLix.Web.Views.IStep1View

#Region "Declarations"
    ''' <summary>
    ''' Starts at -1 and is written only by SaveCartID, which sets CartID along with it.
    ''' </summary>
    Private _saveCartID As Integer = -1
    Private _isExistingUser As Boolean
    Private _userID As String
    ''' <summary>
    ''' For _cartID and _uniqueIdentifierID, zero means "not yet read". Their getters then reload
    ''' them from ViewState, so a real value of 0 is read again on every access.
    ''' </summary>
    Private _cartID As Integer
    Private _uniqueIdentifierID As Integer
    ''' <summary>
    ''' Its getter refreshes this field from ViewState on every read, so the field is only a copy.
    ''' </summary>
    Private _step1ValidationResult As Integer
    ''' <summary>
    ''' Both presenters are built in Step1_Init. Load and the button handlers depend on them already
    ''' existing.
    ''' </summary>
    Private membershipPresenter As MinoLix.Web.Presenters.MembershipPresenter
    Private step1Presenter As MinoLix.Web.Presenters.Step1Presenter
#End Region

    ' These are the page controls
#Region "Controls"
    Protected WithEvents lblFactors As Label
    ''' <summary>
    ''' Holds the answers to survey question 12. Each item's Value must be an integer string,
    ''' because SavePageData and DisplaySavedSelections parse it.
    ''' </summary>
    Protected WithEvents cblFactors As CheckBoxList
    Protected WithEvents btnBack As Button
    Protected WithEvents btnNext As Button
    Protected WithEvents upSurvey As UpdatePanel
    Protected WithEvents uprStep1 As UpdateProgress
    ''' <summary>
    ''' Used only by btnNext_Click to list failed validators.
    ''' </summary>
    Protected WithEvents ModalPopup As GenericPopupMobile

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gives typed access to the profile, whose CartID and PromotionID are used on load and on
    ''' save.
    ''' </summary>
    Protected ReadOnly Property [Profile]() As ProfileCommon
        Get
            Return CType(Context.Profile, ProfileCommon)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property
#End Region

#Region "Page Events"
    Protected Sub Step1_Error(sender As Object, e As EventArgs) Handles Me.Error

    End Sub

    ''' <summary>
    ''' Init runs before Load, so the presenters exist by the time Step1_Load calls into them.
    ''' </summary>
    Protected Sub Step1_Init(sender As Object, e As EventArgs) Handles Me.Init
        membershipPresenter = New MinoLix.Web.Presenters.MembershipPresenter(Me)
        step1Presenter = New MinoLix.Web.Presenters.Step1Presenter(Me)
    End Sub


    Protected Sub Step1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The site name is URL-decoded from app settings and then has "Redemption Step 1" appended
        ' to it.
        Page.Title = Server.UrlDecode(ConfigurationManager.AppSettings("CydeTecWebSiteName")) & _
        "Redemption Step 1"

        ' For signed-in users, CartID is refreshed from the profile on every request, postbacks
        ' included. Any value that is not positive, such as -1, is stored as 0.
        If Request.IsAuthenticated = True Then
            If (Profile.CartID > 0) Then
                CartID = Profile.CartID
            Else
                CartID = 0
            End If
            ' Data is loaded only on the first request; postbacks rely on ViewState. Saved answers
            ' are requested only when a cart already exists.
            If Not Page.IsPostBack Then
                LoadUserData()
                LoadPromotionData()
                If CartID <> 0 Then
                    LoadSavedData()
                End If
            End If
        Else
            ' Anonymous visitors start with no cart and an identifier of -1. Because -1 is not
            ' zero, the identifier getter keeps it and does not reload it from ViewState.
            If Not Page.IsPostBack Then
                CartID = 0
                UniqueIdentifierID = -1
                LoadPromotionData()
            End If
        End If
    End Sub
#End Region

#Region "Common Page Functions"

#Region "Button Clicks"
    Protected Sub btnBack_Click(sender As Object, e As System.EventArgs) Handles btnBack.Click
        Response.Redirect("survey2.aspx")
    End Sub

    Protected Sub btnNext_Click(sender As Object, e As System.EventArgs) Handles btnNext.Click
        ' Calling Validate runs every validator, even if the button skips validation. Page.IsValid
        ' throws an HttpException when no validation has run.
        Page.Validate()
        If Page.IsValid = True Then
            'add survey info to save data
            SavePageData()
            Response.Redirect("/mobile/cydetec/user/rewardstatus.aspx")
            HttpContext.Current.ApplicationInstance.CompleteRequest()
            Return
        Else
            ' Each failed validator adds "<br />" and then its message. For example, two failures
            ' A and B give "<br />A<br />B", which is appended to the popup text.
            Dim sbErrorList As New System.Text.StringBuilder
            For Each v As IValidator In Page.Validators
                If v.IsValid = False Then
                    sbErrorList.Append("<br />").Append(v.ErrorMessage)
                End If
            Next
            ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.OK, _
                                 GenericPopupMobile.PopUpIcon.Message, _
                                 "Save Error", _
                                 "There was an error saving your information. Please check the following and try again." & _
                                 "<br />" & sbErrorList.ToString(), _
                                 String.Empty, _
                                 String.Empty)
        End If
    End Sub
#End Region

#Region "View Properties"
    ''' <summary>
    ''' Only stored; nothing in this page reads _isExistingUser.
    ''' </summary>
    Public WriteOnly Property IsExistingUser() As Boolean Implements Views.IMembershipView.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    Public WriteOnly Property LoginResult() As BusinessObjects.UserLogin Implements Views.IMembershipView.LoginResult
        Set(ByVal value As BusinessObjects.UserLogin)

        End Set
    End Property

    ''' <summary>
    ''' A Nothing value leaves UserID as it was.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As BusinessObjects.UserInformation Implements Views.IMembershipView.LoginUserInformation
        Set(ByVal value As BusinessObjects.UserInformation)
            If Not value Is Nothing Then
                UserID = value.UserID
            End If
        End Set
    End Property

    ''' <summary>
    ''' This becomes the IdentifierID that SavePageData sends with the save.
    ''' </summary>
    Public WriteOnly Property LoginUserUID() As Integer Implements Views.IMembershipView.LoginUserUID
        Set(ByVal value As Integer)
            UniqueIdentifierID = value
        End Set
    End Property

    Public WriteOnly Property Promotions() As System.Collections.Generic.List(Of BusinessObjects.Promotion) Implements Views.IStep1View.Promotions
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.Promotion))
        End Set
    End Property

    ''' <summary>
    ''' Writing CartID here also updates ViewState, so later reads on postback see this cart.
    ''' </summary>
    Public WriteOnly Property SaveCartID() As Integer Implements Views.IStep1View.SaveCartID
        Set(ByVal value As Integer)
            _saveCartID = value
            CartID = value
        End Set
    End Property

    ''' <summary>
    ''' Value must not be Nothing. DisplaySavedSelections ticks only items already in cblFactors, so
    ''' the list must be bound through SurveyConfigurables before this setter runs.
    ''' </summary>
    Public WriteOnly Property SavedData() As BusinessObjects.Step1Values Implements Views.IStep1View.SavedData
        Set(ByVal value As BusinessObjects.Step1Values)
            UserOptIn = value.OptIn

            DisplaySavedSelections(value)
        End Set
    End Property

    ''' <summary>
    ''' Only question 12 from the list is shown, in lblFactors and cblFactors.
    ''' </summary>
    Public WriteOnly Property SurveyConfigurables() As System.Collections.Generic.List(Of BusinessObjects.SurveyQuestion) Implements Views.IStep1View.SurveyConfigurables
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.SurveyQuestion))
            DisplaySurveyConfigurables(value)
        End Set
    End Property

    Public WriteOnly Property ValidateData() As MinoLix.Web.BusinessObjects.Step1ValidationItems Implements Views.IStep1View.ValidateData
        Set(ByVal value As MinoLix.Web.BusinessObjects.Step1ValidationItems)
            LoadValidatedData(value)
        End Set
    End Property

    Public WriteOnly Property VehicleMakes() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements Views.IStep1View.VehicleMakes
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
        End Set
    End Property

    Public WriteOnly Property VehicleModels() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements Views.IStep1View.VehicleModels
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
        End Set
    End Property

    Public WriteOnly Property VehicleYears() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements Views.IStep1View.VehicleYears
        Set(ByVal value As System.Collections.Generic.List(Of MinoLix.Web.BusinessObjects.GenericListItem))
        End Set
    End Property

    ''' <summary>
    ''' In VB, comparing Nothing with "" gives True, so an unset field also reloads from ViewState.
    ''' A missing ViewState entry gives Nothing.
    ''' </summary>
    Property UserID() As String
        Get
            If _userID = "" Then
                _userID = CType(ViewState("UserID"), String)
            End If
            Return _userID
        End Get
        Set(ByVal value As String)
            _userID = value
            ViewState("UserID") = value
        End Set
    End Property

    ''' <summary>
    ''' CInt(Nothing) yields 0, so a missing ViewState entry reads as no cart.
    ''' </summary>
    Property CartID() As Integer
        Get
            If (_cartID = 0) Then
                _cartID = CInt(ViewState("CartID"))
            End If
            Return _cartID
        End Get
        Set(ByVal value As Integer)
            _cartID = value
            ViewState("CartID") = value
        End Set
    End Property

    ''' <summary>
    ''' The stored Boolean turns into "True" or "False" through CStr. A missing entry becomes an
    ''' empty string, which fails TryParse, so the getter returns False.
    ''' </summary>
    Property UserOptIn As Boolean
        Get
            Dim isOptedIn As Boolean
            Dim optInProfile As String = CStr(ViewState("optin"))
            If Boolean.TryParse(optInProfile, isOptedIn) Then
                Return isOptedIn
            Else
                Return False
            End If

        End Get
        Set(ByVal value As Boolean)
            ViewState("optin") = value
        End Set
    End Property

    ''' <summary>
    ''' Works like CartID: zero means unset and is reloaded from ViewState, while -1 from the
    ''' anonymous path stays cached.
    ''' </summary>
    Property UniqueIdentifierID() As Integer
        Get
            If (_uniqueIdentifierID = 0) Then
                _uniqueIdentifierID = CInt(ViewState("UniqueIdentifierID"))
            End If
            Return _uniqueIdentifierID
        End Get
        Set(ByVal value As Integer)
            _uniqueIdentifierID = value
            ViewState("UniqueIdentifierID") = value
        End Set
    End Property

    ''' <summary>
    ''' A missing entry reads as 0.
    ''' </summary>
    Property Step1ValidationResult() As Integer
        Get
            _step1ValidationResult = CInt(ViewState("Step1ValidationResult"))
            Return _step1ValidationResult
        End Get
        Set(ByVal value As Integer)
            _step1ValidationResult = value
            ViewState("Step1ValidationResult") = value
        End Set
    End Property

#End Region

    ' Get the information for the current user.
    Protected Sub LoadUserData()
        ' The login is looked up by the signed-in identity name. UserID is then passed on, but in
        ' this page only the LoginUserInformation setter fills it, so the membership call has to
        ' come first.
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadUserData", String.Empty)
        'Call the user presenter to get the information of the current user.
        Dim userLoginDetails As New MinoLix.Web.BusinessObjects.UserLogin
        userLoginDetails.LoginName = User.Identity.Name
        userLoginDetails.LoginStatus = BusinessObjects.UserLogin.Status.DataLoaded
        membershipPresenter.GetExistingUserInformation(userLoginDetails)

        ' Get the unique identifier so it can be used to track progress in the funnel
        step1Presenter.GetUniqueIdentifierID(UserID)
    End Sub

    ' Gets a list of promotions from the service
    Protected Sub LoadPromotionData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadPromotionData", String.Empty)
        step1Presenter.GetPromotions(2, 2)
    End Sub

    ' Get the list of vehicle makes from the service when a year has been selected.
    Protected Sub LoadVehicleMakeData(ByVal yearID As Integer)
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadVehicleMakeData", "yearID=" & yearID.ToString)
        step1Presenter.GetVehicleMakes(-1, yearID)
    End Sub

    ' Get the list of vehicle models from the service when a vehicle make has been selected
    Protected Sub LoadVehicleModelData(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer)
        ' Builds a trace string such as "promotionID=5;makeID=3;yearID=7".
        Dim stringOutput As String = "promotionID=" & promotionID.ToString
        stringOutput = stringOutput & ";makeID=" & makeID.ToString
        stringOutput = stringOutput & ";yearID=" & yearID.ToString
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadVehicleModelData", stringOutput)
        step1Presenter.GetVehicleModels(promotionID, makeID, yearID)
    End Sub

    ' This loads the Survey Configurables
    Protected Sub LoadSurveyData(ByVal promotionID As Integer)
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadSurveyData", "promotionID=" & promotionID.ToString)
        step1Presenter.GetSurveyConfigurables(promotionID)
    End Sub

    ' Save the survey data
    Protected Sub SavePageData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "SavePageData", String.Empty)
        ' Combines the ViewState-backed cart, identifier, user and opt-in values with the
        ' profile's PromotionID into one save request.
        Dim savingValues As New MinoLix.Web.BusinessObjects.Step1Values
        savingValues.CartID = CartID
        savingValues.IdentifierID = UniqueIdentifierID
        savingValues.UserID = UserID
        savingValues.PromotionID = Profile.PromotionID
        savingValues.OptIn = UserOptIn

        ' CreateUser stays unset for anonymous visitors.
        If Request.IsAuthenticated = True Then
            savingValues.CreateUser = User.Identity.Name
        End If

        ' Collects the answers in order: questions 1 to 11 first, then one or more question 12
        ' entries.
        Dim newSurvey As New List(Of MinoLix.Web.BusinessObjects.SurveyQuestion)

        ' Request.Browser.Cookies reports whether the browser supports cookies, not whether the
        ' "survey" cookie exists. If cookies are supported but the cookie is absent, answers 1 to
        ' 11 are read from the session when it holds them; only with neither is question 12 saved
        ' alone.
        If Request.Browser.Cookies = True AndAlso (Not Request.Cookies("survey") Is Nothing OrElse Session("vyear") Is Nothing) Then
            Dim surveyCookie As HttpCookie = Request.Cookies("survey")
            If Not surveyCookie Is Nothing Then
                ' Each cookie subkey goes through Integer.Parse. A missing subkey throws
                ' ArgumentNullException and a non-numeric one throws FormatException, so nothing
                ' is saved and no redirect happens.
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 1, _
                    .SelectedValue = Integer.Parse(surveyCookie("vyear"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 2, _
                    .SelectedValue = Integer.Parse(surveyCookie("vmake"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 3, _
                    .SelectedValue = Integer.Parse(surveyCookie("vmodel"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 4, _
                    .SelectedValue = Integer.Parse(surveyCookie("hasmich"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 5, _
                    .SelectedValue = Integer.Parse(surveyCookie("expect"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 6, _
                    .SelectedValue = Integer.Parse(surveyCookie("vehicles"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 7, _
                    .SelectedValue = Integer.Parse(surveyCookie("age"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 8, _
                    .SelectedValue = Integer.Parse(surveyCookie("years"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 9, _
                    .SelectedValue = Integer.Parse(surveyCookie("tires"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 10, _
                                .SelectedValue = Integer.Parse(surveyCookie("brand"))})
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 11, _
                                .SelectedValue = Integer.Parse(surveyCookie("hear"))})

            End If

        Else

            ' This branch runs when the browser reports no cookie support, or when the cookie is
            ' missing and Session("vyear") is set. Every session key must then hold a numeric
            ' value, or Integer.Parse throws.
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 1, _
                .SelectedValue = Integer.Parse(Session("vyear"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 2, _
                .SelectedValue = Integer.Parse(Session("vmake"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 3, _
                .SelectedValue = Integer.Parse(Session("vmodel"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 4, _
                .SelectedValue = Integer.Parse(Session("hasmich"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 5, _
                .SelectedValue = Integer.Parse(Session("expect"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 6, _
                .SelectedValue = Integer.Parse(Session("vehicles"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 7, _
                .SelectedValue = Integer.Parse(Session("age"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 8, _
                .SelectedValue = Integer.Parse(Session("years"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 9, _
                .SelectedValue = Integer.Parse(Session("tires"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 10, _
                            .SelectedValue = Integer.Parse(Session("brand"))})
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 11, _
                            .SelectedValue = Integer.Parse(Session("hear"))})

        End If

        '================================================================================
        'Loop through the checkbox list, add all the checked items to the save data
        '================================================================================
        Dim selectedFactors As Integer = 0
        ' Each ticked box adds its own question 12 entry. For example, ticking values 3 and 7 adds
        ' {12, 3} and {12, 7}.
        For Each li As ListItem In cblFactors.Items
            If li.Selected = True Then
                newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 12, _
                        .SelectedValue = Integer.Parse(li.Value)})
                selectedFactors += 1
            End If
        Next

        ' if no factors were selected then we need to save off a 'None Selected' option
        If selectedFactors = 0 Then
            ' -1 records an explicit "none selected". DisplaySavedSelections then ticks nothing
            ' unless some list item has the value -1.
            newSurvey.Add(New MinoLix.Web.BusinessObjects.SurveyQuestion With {.Number = 12, _
                        .SelectedValue = -1})
        End If

        savingValues.Survey = newSurvey
        ' SavePageData is called from btnNext_Click only after validation passes, and the redirect
        ' follows only if this returns without throwing.
        step1Presenter.SaveData(savingValues)

    End Sub

    ' Load the saved survey data into this page for editing
    Protected Sub LoadSavedData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadSavedData", String.Empty)

        ' Get promotions again. If the user did not click browser back but simply went to the
        ' site address,then the survey configurables have not yet been loaded
        ' Therefore it is necessary to reload these from the server
        LoadPromotionData()

        ' Called only when CartID is not zero. The result arrives through SavedData, which
        ' restores the opt-in and ticks the boxes.
        step1Presenter.LoadSavedData(CartID)

    End Sub

    ' Receive the validation result from the service, which can be tied to error handling logic
    Protected Sub LoadValidatedData(ByVal dataReturn As BusinessObjects.Step1ValidationItems)
        ' Stored in ViewState, where Step1ValidationResult can read it on later postbacks.
        Step1ValidationResult = dataReturn.Vaid
    End Sub

    ' Display the surveys previously selected by the user.
    Protected Sub DisplaySavedSelections(ByVal selections As BusinessObjects.Step1Values)
        'The selected items from the saved data result
        Dim savedSelections As List(Of BusinessObjects.SurveyQuestion) = selections.Survey.Where(Function(x) x.Number = 12).ToList
        ' Loop through each item in the check list. Look it up in the savedSelections list and compare the SAP AP_ID to the savedata Answer ID
        For Each li As ListItem In cblFactors.Items
            ' CInt throws if an item's Value is not numeric.
            Dim itemValue As Integer = CInt(li.Value)
            ' SingleOrDefault throws InvalidOperationException if two saved entries share the same
            ' value. No match leaves the item's current selection as it is.
            Dim savedSelection As BusinessObjects.SurveyQuestion = savedSelections.Where(Function(x) x.SelectedValue = itemValue).SingleOrDefault
            ' If not found, that value wasn't selected prevously, so item should not be selected
            If Not savedSelection Is Nothing Then
                ' They were selected previously
                li.Selected = True
            End If
        Next
    End Sub

    ' Show the survey configurables that correspond to the promotion id
    Protected Sub DisplaySurveyConfigurables(ByVal configurables As System.Collections.Generic.List(Of BusinessObjects.SurveyQuestion))
        ' For a List, ToString gives the type name, not its contents.
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "DisplaySurveyConfigurables", "configurables=" & configurables.ToString())
        ' SingleOrDefault throws if more than one question 12 is present. If there is none, the
        ' label and list keep their current content.
        Dim surveyCheckBox As BusinessObjects.SurveyQuestion = configurables.Where(Function(x) x.Number = 12).SingleOrDefault
        If Not surveyCheckBox Is Nothing Then
            DisplaySurveyQuestionCheckBoxes(surveyCheckBox, lblFactors, cblFactors)
        End If
    End Sub

    ' Load the values into a drop down menu
    Protected Sub DisplaySurveyQuestionDropDown(ByVal question As BusinessObjects.SurveyQuestion, ByVal lbl As Label, ByVal ddl As DropDownList)

        ' The question's Text becomes the label, and each answer's Value and Text properties fill
        ' the items.
        lbl.Text = question.Text

        ddl.Items.Clear()
        ddl.Items.Add(New ListItem(String.Empty, "-1"))

        ddl.DataSource = question.Answers
        ddl.DataValueField = "Value"
        ddl.DataTextField = "Text"
        ddl.DataBind()

        ' Index 0 selects the first item in the list as it stands after binding.
        ddl.SelectedIndex = 0

    End Sub

    ' Load the values into a check boxes list
    Protected Sub DisplaySurveyQuestionCheckBoxes(ByVal question As BusinessObjects.SurveyQuestion, ByVal lbl As Label, ByVal cbl As CheckBoxList)

        lbl.Text = question.Text

        ' Clearing first stops a rebind from duplicating items, but it also drops any ticks. Saved
        ' selections therefore have to be applied after this runs.
        cbl.Items.Clear()

        cbl.DataSource = question.Answers
        cbl.DataValueField = "Value"
        cbl.DataTextField = "Text"
        cbl.DataBind()

    End Sub
#End Region

End Class
