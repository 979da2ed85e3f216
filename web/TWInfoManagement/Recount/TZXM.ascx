<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TZXM" %>
<%-- Loaded by 273's recount.aspx (Type TZXM): the investment projects (投资项目, DwtzTj_TWDqy) of the year in the region Area under the TW root mireMexTWInfoEid. --%>
<asp:DataGrid ID="DataGrid1" runat="server" />
