<%@ Control Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessForm" %>
<div id="PageControl" runat="server"></div>
