<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TZQY" %>
<%-- Loaded by 273's recount.aspx (Type TZQY): the Taiwan-funded enterprises by type and period (DwtzTj_GDtzqytjb) under the TW root mireMexTWInfoEid. --%>
<asp:DataGrid ID="DataGrid1" runat="server" />
