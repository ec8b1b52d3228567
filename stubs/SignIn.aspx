<%-- Stand-in for the hospital system's sign-in page, which is not part of this project. It checks
     nothing: it takes a user, a hospital and an outlet, sets the session values that the pages
     read (UserId, HoCode, OutletCode) and goes on to the Theatre Parameter page. The start script
     copies it into the site. --%>
<%@ Page Language="VB" %>
<script runat="server">
    Protected Sub Page_Load(sender As Object, e As EventArgs)
        If Request.HttpMethod = "POST" Then
            Session("UserId") = Request.Form("user")
            Session("HoCode") = Request.Form("hospital")
            Session("OutletCode") = Request.Form("outlet")
            Response.Redirect("TheatreParameter.aspx")
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in (stand-in)</title></head>
<body>
    <form method="post" action="SignIn.aspx">
        User <input name="user" value="admin" />
        Hospital <input name="hospital" value="H01" />
        Outlet <input name="outlet" value="T01" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
