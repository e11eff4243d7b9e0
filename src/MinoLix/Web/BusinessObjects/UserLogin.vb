Namespace MinoLix.Web.BusinessObjects
    Public Class UserLogin
        Public Enum Status
            DataLoaded
        End Enum

        ''' <summary>
        ''' MembershipPresenter looks the user up by LoginName and passes the whole login back to
        ''' the view as LoginResult.
        ''' </summary>
        Public Property LoginName As String
        Public Property LoginStatus As Status
    End Class
End Namespace
