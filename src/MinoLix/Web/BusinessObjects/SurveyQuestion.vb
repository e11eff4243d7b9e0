Namespace MinoLix.Web.BusinessObjects
    ' A survey question: as configured (Text and Answers) or as answered (SelectedValue).
    Public Class SurveyQuestion
        Public Property Number As Integer
        Public Property Text As String
        Public Property Answers As List(Of GenericListItem)
        Public Property SelectedValue As Integer
    End Class
End Namespace
