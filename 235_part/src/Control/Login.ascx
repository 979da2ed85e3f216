<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_Login" %>
<div style="<%= Divstyle %>">
    用户名 <input type="text" id="username" runat="server" style="<%= InputStyle %>" />
    密码 <asp:TextBox ID="password" runat="server" TextMode="Password" />
    验证码 <input type="text" id="checkcode" runat="server" style="<%= Codestyle %>" /><img src="validate.aspx" alt="" />
    <asp:ImageButton ID="ImgSubmit" runat="server" AlternateText="登录" />
</div>
