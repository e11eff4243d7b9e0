Namespace MinoLix.Web.BusinessObjects
    ''' <summary>
    ''' Step1Presenter passes the first promotion's PromotionID on to fetch the survey questions.
    ''' </summary>
    Public Class Promotion
        Public Property PromotionID As Integer
        Public Property BrandID As Integer
        Public Property ChannelID As Integer
    End Class
End Namespace
