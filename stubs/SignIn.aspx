<%@ Page Language="VB" %>
<%-- Stand-in for the hospital system's sign-in: puts the hospital, the user's code and name into the session and
     returns to the page that sent the user here. It checks no password. The start command copies it to src/. --%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Request.HttpMethod = "POST" AndAlso Request.Form("UserCode") <> "" Then
            Session("HoCode") = Request.Form("HoCode")
            Session("UserCode") = Request.Form("UserCode")
            Session("UserName") = Request.Form("UserName")
            Response.Redirect(If(Request.QueryString("ReturnUrl"), "/Collection/PendingAdvanceRefunds.aspx"))
        End If
    End Sub
</script>
<html>
<head><title>Sign in</title></head>
<body>
    <form method="post">
        Hospital <input name="HoCode" value="MH" />
        User <input name="UserCode" />
        Name <input name="UserName" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
