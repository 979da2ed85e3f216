<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_RptLink" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>报表连接</title>
    <script type="text/javascript">
        // A template clicked in the left list (its ID in RtpID) is linked (连接); a link's double click deletes it (删除).
        function add() { document.getElementById("Button4").click(); }
        function del() { document.getElementById("Button2").click(); }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <div>路径: <%= path %></div>
        <table width="100%"><tr valign="top">
            <td width="40%">
                <asp:LinkButton ID="LinkButton1" runat="server" Text="报表模板" />
                <asp:DataGrid ID="DataGrid2" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" ShowHeader="false">
                    <Columns>
                        <asp:TemplateColumn><ItemTemplate><%# mklink(Convert.ToInt32(Eval("ID")), Eval("Subject").ToString(), Eval("Suffix").ToString(), Eval("Mode"), Eval("Children"), Eval("FileDate").ToString(), Eval("State")) %></ItemTemplate></asp:TemplateColumn>
                    </Columns>
                </asp:DataGrid>
            </td>
            <td>
                <asp:DataGrid ID="DataGrid3" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
                    <Columns>
                        <asp:TemplateColumn HeaderText="报表"><ItemTemplate><%# Rpt(Eval("RptName").ToString()) %></ItemTemplate></asp:TemplateColumn>
                        <asp:BoundColumn DataField="IDx" HeaderText="编号" />
                        <asp:BoundColumn DataField="Tag" HeaderText="标记" />
                        <asp:BoundColumn DataField="Sx" HeaderText="顺序" />
                        <asp:BoundColumn DataField="Description" HeaderText="说明" />
                        <asp:ButtonColumn CommandName="Delete" Text="删除" />
                    </Columns>
                </asp:DataGrid>
                <div>名称 <input type="text" id="Text1" runat="server" /> 标记 <input type="text" id="Text2" runat="server" /></div>
                <div>说明 <input type="text" id="Text3" runat="server" /> 顺序 <input type="text" id="Text4" runat="server" size="4" /></div>
                <asp:Button ID="Button1" runat="server" Text="修改" />
                <span style="display:none"><asp:Button ID="Button2" runat="server" /><asp:Button ID="Button3" runat="server" /><asp:Button ID="Button4" runat="server" /></span>
            </td>
        </tr></table>
        <input type="hidden" id="CID" runat="server" />
        <span style="display:none"><input type="text" id="RtpID" runat="server" /><input type="text" id="RtpID2" runat="server" /></span>
    </form>
</body>
</html>
