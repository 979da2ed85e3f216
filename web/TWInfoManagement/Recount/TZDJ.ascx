<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TZDJ" %>
<%-- Loaded by 273's recount.aspx (Type TZDJ): the case register (TW_Tsajdjb) of the dates in the region Area under the TW root mireMexTWInfoTid. --%>
<asp:DataGrid ID="DataGrid1" runat="server" />
