<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_XZTZ" %>
<%-- Loaded by 273's recount.aspx (Type XZTZ): the new investments (新增投资, DwtzTj_TWXztz) of the year in the region Area under the TW root mireMexTWInfoEid. --%>
<asp:DataGrid ID="DataGrid1" runat="server" />
