Namespace MinoLix.Web.Views
    ''' <summary>
    ''' Every property is write-only, so presenters push results into the view and never read them
    ''' back.
    ''' </summary>
    Public Interface IMembershipView
        WriteOnly Property IsExistingUser As Boolean
        WriteOnly Property LoginResult As BusinessObjects.UserLogin
        WriteOnly Property LoginUserInformation As BusinessObjects.UserInformation
        WriteOnly Property LoginUserUID As Integer
    End Interface
End Namespace
