<%@ Page Language="C#" AutoEventWireup="false" Inherits="Migrated_GDBH" EnableEventValidation="false" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>重新编制归档编号</title>
</head>
<body>
    <form id="form1" runat="server">
        <p>目录: <asp:Label ID="Path" runat="server" /></p>
        <p><input type="checkbox" id="check0" runat="server" />以目录的档号为前缀</p>
        <p>前缀: <input type="text" id="text1" runat="server" /> 件号位数: <input type="text" id="Text2" runat="server" value="4" size="3" /></p>
        <p>连接符:
            <input type="radio" id="Radio1" name="LJFS" runat="server" checked />-
            <input type="radio" id="Radio2" name="LJFS" runat="server" />/
            <input type="radio" id="Radio3" name="LJFS" runat="server" />.
            <input type="radio" id="Radio4" name="LJFS" runat="server" />无</p>
        <p>编号顺序: <input type="checkbox" id="check1" runat="server" />按文件日期 <input type="checkbox" id="check2" runat="server" />按题名</p>
        <asp:Button ID="Button1" runat="server" Text="编制" UseSubmitBehavior="false" />
    </form>
</body>
</html>
