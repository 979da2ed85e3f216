<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TSAJ" %>
<%-- Loaded by 273's recount.aspx (Type TSAJ): the complaint cases of the region Area under the TW root mireMexTWInfoTid registered between the dates, by area (TW_TsajTjb, the control's Dt). --%>
<table border="1">
    <tr><% foreach (System.Data.DataColumn k in Dt.Columns) { %><th><%= k.ColumnName %></th><% } %></tr>
    <% foreach (System.Data.DataRow r in Dt.Rows) { %><tr><% foreach (object v in r.ItemArray) { %><td><%= HttpUtility.HtmlEncode(Convert.ToString(v)) %></td><% } %></tr><% } %>
</table>
