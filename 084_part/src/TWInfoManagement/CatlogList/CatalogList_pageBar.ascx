<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_CatalogList_pageBar" %>
<div id="BarGru" runat="server"></div>
