<%@ Control Language="C#" AutoEventWireup="false" Inherits="QKSystem_WorkTimeInfoImg" %>
<iframe src="WorkTimeInfoImg.aspx?XUID=<%= HttpUtility.UrlEncode(Request.QueryString["XUID"]) %>" width="100%" height="220" frameborder="0"></iframe>
