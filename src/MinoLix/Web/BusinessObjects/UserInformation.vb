Namespace MinoLix.Web.BusinessObjects
    Public Class UserInformation
        ''' <summary>
        ''' MembershipPresenter hands this UserID to the service to get the user's funnel
        ''' identifier.
        ''' </summary>
        Public Property UserID As String
    End Class
End Namespace
