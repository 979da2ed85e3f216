<%@ Page Language="C#" AutoEventWireup="false" Inherits="personal_Out" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>个人主页</title>
</head>
<body>
    <form id="Form1" runat="server">
        <div><asp:Label ID="Patch" runat="server" /></div>
        <h3><asp:Label ID="Cat_Name" runat="server" /></h3>
        <table width="100%" cellpadding="4">
            <tr>
                <td width="240" valign="top">
                    <div><%= GetPic() %></div>
                    <div><b><%= Uname %></b> <%= XB %></div>
                    <div>电话: <%= YDDH %></div>
                    <div>单位: <%= GZDW %> <%= SZBM %></div>
                    <div>职务: <%= DRZW %></div>
                    <div>地址: <%= DWDZ %></div>
                    <div><%= description %></div>
                </td>
                <td valign="top">
                    <div><b><%= categoryN1 %></b> <%= Gmore1 %></div>
                    <asp:DataList ID="DataList1" runat="server" Width="100%">
                        <ItemTemplate>
                            <span class="subject"><%# StrSub((string)Eval("Subject"), Eval("ID").ToString()) %></span>
                            <span class="time"><%# DateShort((DateTime)Eval("FileDate")) %></span><%# Isnew((DateTime)Eval("FileDate")) %>
                        </ItemTemplate>
                    </asp:DataList>
                    <div><b><%= categoryN2 %></b> <%= Gmore2 %></div>
                    <asp:DataList ID="DataList2" runat="server" Width="100%">
                        <ItemTemplate>
                            <span class="subject"><%# StrSub((string)Eval("Subject"), Eval("ID").ToString()) %></span>
                            <span class="time"><%# DateShort((DateTime)Eval("FileDate")) %></span><%# Isnew((DateTime)Eval("FileDate")) %>
                        </ItemTemplate>
                    </asp:DataList>
                </td>
            </tr>
        </table>
        <input type="hidden" id="AddFlag" runat="server" />
    </form>
</body>
</html>
