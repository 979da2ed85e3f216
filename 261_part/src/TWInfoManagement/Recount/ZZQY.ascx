<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_ZZQY" %>
<%-- Loaded by 273's recount.aspx (Type ZZQY): the enterprises of the region Area under the TW root mireMexTWInfoEid that added capital in the year (DwtzTj_TWZztz); * a member, the total in bold. --%>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false">
    <Columns>
        <asp:BoundColumn DataField="所属地区" HeaderText="地区" />
        <asp:TemplateColumn HeaderText="企业名称"><ItemTemplate><%# IsHuiYuan(Eval("HuiYuan")) %><%# Eval("Subject") %></ItemTemplate></asp:TemplateColumn>
        <asp:BoundColumn DataField="增资宗数" HeaderText="增资宗数" />
        <asp:BoundColumn DataField="协议投资额" HeaderText="协议投资额(万)" />
        <asp:BoundColumn DataField="协议利用台资额" HeaderText="协议利用台资额(万)" />
        <asp:BoundColumn DataField="实际投入台资额" HeaderText="实际投入台资额(万)" />
    </Columns>
</asp:DataGrid>
