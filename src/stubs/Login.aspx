<%@ Page Language="VB" %>
<%-- Stand-in for the hospital's sign-in, which is not rebuilt: it signs in whoever posts the form,
     sets the session values that the indent pages read and returns to the page that sent the user. --%>
<script runat="server">
    Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Request.HttpMethod = "POST" Then
            Session("UserCode") = Request.Form("UserCode")
            Session("HoCode") = Request.Form("HoCode")
            Session("IndentOutletCode") = Request.Form("IndentOutletCode")
            Response.Redirect(If(String.IsNullOrEmpty(Request.QueryString("ReturnUrl")), "~/Indent/StoreRequisition.aspx?Type=ST", Request.QueryString("ReturnUrl")))
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<body>
    <form method="post">
        User code <input name="UserCode" value="admin" />
        HO code <input name="HoCode" value="HO01" />
        Outlet code <input name="IndentOutletCode" value="OU01" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
