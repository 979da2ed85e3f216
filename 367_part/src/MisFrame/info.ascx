<%@ Control Language="C#" AutoEventWireup="false" Inherits="MisFrame_info" %>
<asp:DataList ID="DataList1" runat="server">
    <ItemTemplate>
        <%# GetFileImg(Eval("Suffix").ToString()) %> <%# Eval("Subject") %> <%# ItemState((DateTime)Eval("FileDate")) %>
    </ItemTemplate>
</asp:DataList>
