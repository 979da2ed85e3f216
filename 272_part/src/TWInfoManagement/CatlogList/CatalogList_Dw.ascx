<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_CatalogList_Dw" %>
<table>
    <asp:Repeater ID="Enterprise" runat="server">
        <ItemTemplate>
            <tr>
                <td><%# HttpUtility.HtmlEncode(Eval("Subject")) %></td>
                <td><%# HttpUtility.HtmlEncode(GetString(Eval("Suffix").ToString(), Eval("台商姓名").ToString())) %></td>
                <td><%# HttpUtility.HtmlEncode(Eval("Author")) %></td>
                <td><%# Eval("FileDate") %></td>
            </tr>
        </ItemTemplate>
    </asp:Repeater>
</table>
