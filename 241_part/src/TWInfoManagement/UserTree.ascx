<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_UserTree" %>
<%@ Register Src="~/Control/UserTree/CatUserTree.ascx" TagPrefix="uc" TagName="CatUserTree" %>
<table><tr>
    <td valign="top"><b>单位</b><uc:CatUserTree ID="CatUserTree1" runat="server" /></td>
    <td valign="top"><b>人员</b><uc:CatUserTree ID="CatUserTree2" runat="server" /></td>
</tr></table>
