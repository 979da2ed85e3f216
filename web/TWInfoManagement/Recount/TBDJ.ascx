<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TBDJ" %>
<%-- Loaded by 273's recount.aspx (Type TBDJ): the register (TB_djb) of the region Area under the TW root mireMexTWInfoTid. --%>
<asp:DataGrid ID="DataGrid1" runat="server" />
