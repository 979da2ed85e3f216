<%@ Page Language="C#" Inherits="ChatNew_roomadmin" %>
<html><head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /></head><body><form id="form1" runat="server"></form></body></html>
