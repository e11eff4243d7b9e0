<%@ Page Language="VB" %>
<%-- Stand-in for the larger site's login: signs in whatever name is typed, with no password, and
     goes back to the survey page. --%>
<script runat="server">
    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        System.Web.Security.FormsAuthentication.SetAuthCookie(txtName.Text, False)
        Response.Redirect("/mobile/CydeTec/user/survey3.aspx")
    End Sub
</script>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="txtName" runat="server" />
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
    </form>
</body>
</html>
