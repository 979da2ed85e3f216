<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TSTZ" %>
<%-- Loaded by 273's recount.aspx (Type TSTZ): the investments by amount band (DwtzTj_TWtztjb) of the region Area under the TW root mireMexTWInfoEid. --%>
<asp:DataGrid ID="DataGrid1" runat="server" />
