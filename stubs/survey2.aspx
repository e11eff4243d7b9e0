<%@ Page Language="VB" %>
<%-- Stand-in for the larger site's earlier survey steps, served as survey2.aspx beside the survey
     page: keeps the answers given in its query string in the session, as those steps do. --%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        For Each key As String In Request.QueryString
            Session(key) = Request.QueryString(key)
        Next
    End Sub
</script>
<!DOCTYPE html>
<html>
<body>
    <a href="survey3.aspx">Next</a>
</body>
</html>
