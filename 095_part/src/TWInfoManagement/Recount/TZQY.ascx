<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TZQY" %>
<%-- Loaded by 273's recount.aspx (Type TZQY): the Taiwan-funded enterprises by type, of the year and up to it (DwtzTj_GDtzqytjb), under the TW root mireMexTWInfoEid; the code draws the two header rows over the top pager. --%>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" AllowPaging="true">
    <PagerStyle Position="Top" />
    <Columns>
        <asp:TemplateColumn><ItemTemplate><%# TimeType(Convert.ToString(Eval("xm"))) %></ItemTemplate></asp:TemplateColumn>
        <asp:BoundColumn DataField="独资宗数" />
        <asp:BoundColumn DataField="独资投资额" />
        <asp:BoundColumn DataField="合资宗数" />
        <asp:BoundColumn DataField="合资协议投资额" />
        <asp:BoundColumn DataField="合资协议利用台资额" />
        <asp:BoundColumn DataField="合作宗数" />
        <asp:BoundColumn DataField="合作协议投资额" />
        <asp:BoundColumn DataField="合作协议利用台资额" />
        <asp:BoundColumn DataField="增资宗数" />
        <asp:BoundColumn DataField="增资协议投资额" />
        <asp:BoundColumn DataField="增资协议利用台资额" />
        <asp:BoundColumn DataField="企业总数" />
        <asp:BoundColumn DataField="协议投资总额" />
        <asp:BoundColumn DataField="协议利用台资总额" />
        <asp:BoundColumn DataField="实际投入总额" />
    </Columns>
</asp:DataGrid>
