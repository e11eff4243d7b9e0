Namespace MinoLix.Web.UI
    ' A popup the page shows over its content, with a title, an HTML message and an OK button
    ' that closes it.
    Public Class GenericPopupMobile
        Inherits System.Web.UI.UserControl

        Public Enum PopUpButton
            OK
        End Enum

        Public Enum PopUpIcon
            Message
        End Enum

        Protected WithEvents pnlPopup As Panel
        Protected WithEvents litTitle As Literal
        Protected WithEvents litMessage As Literal
        Protected WithEvents btnOK As Button

        ' The icon names the panel's CSS class. OK is the only button, and it closes the popup, so
        ' the two command strings are not used.
        Public Sub ShowPopup(ByVal button As PopUpButton, ByVal icon As PopUpIcon, ByVal title As String, ByVal message As String, ByVal okCommand As String, ByVal cancelCommand As String)
            pnlPopup.CssClass = "popup " & icon.ToString().ToLower()
            litTitle.Text = title
            litMessage.Text = message
            pnlPopup.Visible = True
        End Sub

        Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            pnlPopup.Visible = False
        End Sub
    End Class
End Namespace
