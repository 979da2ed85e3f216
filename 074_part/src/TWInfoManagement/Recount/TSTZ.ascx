<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_TSTZ" %>
<%-- Loaded by 273's recount.aspx (Type TSTZ): the investments of the year by amount band (DwtzTj_TWtztjb) of the region Area under the TW root mireMexTWInfoEid. --%>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false">
    <Columns>
        <asp:TemplateColumn HeaderText="投资规模"><ItemTemplate><%# GetSeqName(Convert.ToInt32(Eval("Seq"))) %></ItemTemplate></asp:TemplateColumn>
        <asp:BoundColumn DataField="宗数" HeaderText="宗数" />
        <asp:BoundColumn DataField="协议投资额" HeaderText="协议投资额(万)" />
        <asp:BoundColumn DataField="协议利用台资额" HeaderText="协议利用台资额(万)" />
        <asp:BoundColumn DataField="实际投入台资额" HeaderText="实际投入台资额(万)" />
    </Columns>
</asp:DataGrid>
