<%@ Page Language="C#" %>
<%-- 044's server page hands a request with no user on to error.aspx (Server.Transfer), which no part holds: the user is
     sent to 025's err.aspx with code 4 (the login has expired; 返回 goes to the login). --%>
<script runat="server">
    void Page_Load(object sender, EventArgs e) { Response.Redirect("~/MisFrame/err.aspx?err=4"); }
</script>
