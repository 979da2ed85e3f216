<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_MessageList" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>聊天记录</title>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20" OnPageIndexChanging="GridView1_PageIndexChanging">
            <Columns>
                <asp:BoundField HeaderText="时间" DataField="CreateDate" />
                <asp:BoundField HeaderText="发言人" DataField="SenderCName" />
                <asp:BoundField HeaderText="对象" DataField="TargetCName" />
                <asp:TemplateField HeaderText="内容">
                    <ItemTemplate><%# HttpUtility.HtmlEncode(Chat.ChatCls.ChatUtility.GetContent(Eval("Content"))) %></ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
    </form>
</body>
</html>
