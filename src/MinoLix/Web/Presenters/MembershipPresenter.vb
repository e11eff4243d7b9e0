Namespace MinoLix.Web.Presenters
    Public Class MembershipPresenter
        Private ReadOnly view As Views.IMembershipView
        Private ReadOnly service As New Services.SurveyService

        Public Sub New(ByVal view As Views.IMembershipView)
            Me.view = view
        End Sub

        ' A login name the service does not know answers no user information and identifier -1,
        ' as anonymous visitors have.
        Public Sub GetExistingUserInformation(ByVal login As BusinessObjects.UserLogin)
            Dim user As BusinessObjects.UserInformation = service.GetUserInformation(login.LoginName)
            view.IsExistingUser = user IsNot Nothing
            view.LoginUserInformation = user
            view.LoginUserUID = If(user Is Nothing, -1, service.GetUniqueIdentifierID(user.UserID))
            view.LoginResult = login
        End Sub
    End Class
End Namespace
