Namespace MinoLix.Web.UI
    ' The site's common base for its pages.
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class
End Namespace
