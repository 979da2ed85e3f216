<%@ Page Language="C#" AutoEventWireup="false" Inherits="BankCard_CardAddCate" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加目录</title>
</head>
<body>
    <form id="Form1" runat="server">
        上级 <asp:Label ID="Subject" runat="server" /><br />
        <span id="Category" runat="server"><input type="radio" id="Radio3" name="type" value="#Category" runat="server" />分类</span>
        <span id="Folder" runat="server"><input type="radio" id="Radio1" name="type" value="#Folder" runat="server" />文件夹</span>
        <span id="Archive" runat="server"><input type="radio" id="Radio2" name="type" value="#Archive" runat="server" />案卷</span>
        <table>
            <tr><td>名称</td><td><input type="text" id="Text1" runat="server" /></td></tr>
            <tr id="DH" runat="server"><td>档号</td><td><input type="text" id="Text2" runat="server" /></td></tr>
            <tr id="Ctag" runat="server"><td>审核</td><td><input type="radio" id="Radio4" name="SH" runat="server" />是 <input type="radio" id="Radio5" name="SH" runat="server" />否</td></tr>
        </table>
        <input type="button" id="Button1" value="确定" runat="server" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
