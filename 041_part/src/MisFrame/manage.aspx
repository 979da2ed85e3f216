<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_Manage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= ClsPub.gIniInfo("login", "SysTitle") %></title>
    <script type="text/javascript" src="../ajax/common.ashx"></script>
    <script type="text/javascript" src="../ajax/MisFrame_Manage,WebCs.ashx"></script>
    <script type="text/javascript">
        // The login log: the purpose of this use (PETotal.aspx asks it when gLPETotal is on) at the start,
        // its effect at the end.
        function LoginIn() {
            if (MisFrame_Manage.LoginIn_gLPETotal().value) {
                var r = window.showModalDialog("PETotal.aspx?type=purpose", window, "dialogWidth:400px;dialogHeight:300px;status:no");
                if (r) {
                    var i = r.indexOf(",");
                    MisFrame_Manage.Login_In(parseInt(r.substring(0, i), 10));
                    if (r.substring(i + 1) != "") MisFrame_Manage.PurposeOther(r.substring(i + 1));
                }
            }
        }
        function LoginOut() {
            if (MisFrame_Manage.LoginOut_gLPETotal().value) {
                var r = window.showModalDialog("PETotal.aspx?type=effect", window, "dialogWidth:400px;dialogHeight:300px;status:no");
                if (r != null) MisFrame_Manage.Login_Out(r);
            }
        }
        window.onload = LoginIn;
        window.onunload = LoginOut;
    </script>
</head>
<frameset id="parent" runat="server" rows="60,*" frameborder="no" border="0" framespacing="0">
    <frame id="htop" runat="server" name="htop" src="Top.aspx" scrolling="no" noresize="noresize" marginwidth="0" marginheight="0" frameborder="no" />
    <frameset id="main" runat="server" cols="220,*" frameborder="yes" border="2" framespacing="2">
        <frame id="left" name="left" src="left.aspx" marginwidth="0" marginheight="0" frameborder="no" />
        <frame id="right" name="right" src="RightPage.aspx?SV=<%= Server.UrlEncode(ClsPub.curSV) %>&amp;DB=<%= Server.UrlEncode(ClsPub.curDB) %>&amp;Id=-1" marginwidth="0" marginheight="0" frameborder="no" />
    </frameset>
</frameset>
</html>
