Namespace MinoLix.Web.BusinessObjects
    ' The answers of one cart as the page saves them and the service returns them.
    Public Class Step1Values
        Public Property CartID As Integer
        Public Property IdentifierID As Integer
        Public Property UserID As String
        Public Property PromotionID As Integer
        Public Property OptIn As Boolean
        Public Property CreateUser As String
        Public Property Survey As List(Of SurveyQuestion)
    End Class
End Namespace
