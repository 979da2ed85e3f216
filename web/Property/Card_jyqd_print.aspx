<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_jyqd_print" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>清单</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h3><asp:Label ID="Title" runat="server" /></h3>
        <div><asp:Label ID="Subject" runat="server" /></div>
        <asp:DataGrid ID="DGrid" runat="server" AutoGenerateColumns="false" CellPadding="3">
            <Columns>
                <asp:BoundColumn DataField="Sequence" HeaderText="顺序" />
                <asp:BoundColumn DataField="Mode" HeaderText="方式" />
                <asp:BoundColumn DataField="Borrower" HeaderText="借领人" />
                <asp:BoundColumn DataField="Bo_Officer" HeaderText="经办人" />
                <asp:BoundColumn DataField="Ratifier" HeaderText="批准人" />
                <asp:BoundColumn DataField="Address" HeaderText="借领人地址" />
                <asp:BoundColumn DataField="Bo_Time" HeaderText="借领时间" DataFormatString="{0:d}" />
                <asp:BoundColumn DataField="Re_Time" HeaderText="归还时间" DataFormatString="{0:d}" />
                <asp:BoundColumn DataField="Re_Officer" HeaderText="归还经办人" />
            </Columns>
        </asp:DataGrid>
        <input type="button" value="打印" onclick="window.print()" />
    </form>
</body>
</html>
