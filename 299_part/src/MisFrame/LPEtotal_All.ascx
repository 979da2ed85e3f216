<%@ Control Language="C#" AutoEventWireup="false" Inherits="MisFrame_LPEtotal_All" %>
<table width="100%" cellpadding="2">
    <tr><th colspan="4" align="left">利用目的</th></tr>
    <tbody id="DmTbody" runat="server"></tbody>
    <tr><th colspan="4" align="left">利用效果</th></tr>
    <tbody id="XgTbody" runat="server"></tbody>
</table>
