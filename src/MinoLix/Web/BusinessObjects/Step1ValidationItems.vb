Namespace MinoLix.Web.BusinessObjects
    ''' <summary>
    ''' The type of the write-only ValidateData property that IStep1View declares.
    ''' </summary>
    Public Class Step1ValidationItems
        Public Property Vaid As Integer
    End Class
End Namespace
