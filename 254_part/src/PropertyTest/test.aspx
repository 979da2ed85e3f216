<%@ Page Language="C#" AutoEventWireup="false" Inherits="PropertyTest_Test" %>
<%@ Register Src="~/PropertyTest/PagesControl.ascx" TagPrefix="uc" TagName="PagesControl" %>
<html><body><form id="form1" runat="server"><uc:PagesControl ID="PagesControl1" runat="server" /></form></body></html>
