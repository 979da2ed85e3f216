<%@ Control Language="C#" AutoEventWireup="false" Inherits="Search_LoginBar" %>
<div>
    <asp:Label ID="SvName" runat="server" /> <asp:Label ID="DbName" runat="server" />
    <asp:Label ID="Welcome" runat="server">欢迎您,</asp:Label><asp:Label ID="CName" runat="server" />
    <a id="LoginLink" runat="server">[登录]</a>
    <asp:HyperLink ID="MailBox" runat="server" NavigateUrl="../ProcessMail/MailBox.aspx?CkId=1" Target="_blank">流程邮局</asp:HyperLink>
</div>
