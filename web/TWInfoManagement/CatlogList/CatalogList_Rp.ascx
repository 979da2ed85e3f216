<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_CatlogList_CatalogList_Rp" %>
<table>
    <asp:Repeater ID="Enterprise" runat="server">
        <ItemTemplate>
            <tr><td><%# HttpUtility.HtmlEncode(Eval("Subject")) %></td><td><%# HttpUtility.HtmlEncode(Eval("Author")) %></td><td><%# Eval("FileDate") %></td></tr>
        </ItemTemplate>
    </asp:Repeater>
</table>
