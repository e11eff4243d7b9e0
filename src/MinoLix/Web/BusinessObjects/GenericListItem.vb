Namespace MinoLix.Web.BusinessObjects
    ' One entry of a list the page binds: Value is the item value, Text what the user sees.
    Public Class GenericListItem
        Public Property Value As Integer
        Public Property Text As String
    End Class
End Namespace
