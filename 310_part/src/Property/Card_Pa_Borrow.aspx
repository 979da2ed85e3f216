<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_Pa_Borrow" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>借阅</title>
    <script type="text/javascript">
        // The dialog frame's functions where the page is its own parent.
        function GetdialogArguments() { return window.dialogArguments || window.opener; }
        function closeWin() { window.close(); }
        function TestIsDate(box) { if (box.value != "" && isNaN(Date.parse(box.value.replace(/-/g, "/")))) { alert("日期格式不对!"); box.focus(); } }
    </script>
</head>
<body>
    <form id="Form_PaBo" runat="server">
        <h4><asp:Label ID="Title" runat="server" Text="借阅" /></h4>
        <table id="setTable" runat="server">
            <tr><td>份号</td><td><input id="Input_BorrowId" runat="server" type="text" /> (如 1,3,5-7)</td></tr>
            <tr><td>方式</td><td><asp:DropDownList ID="Mode" runat="server"><asp:ListItem>外借</asp:ListItem><asp:ListItem>阅览</asp:ListItem><asp:ListItem>复印</asp:ListItem></asp:DropDownList></td></tr>
            <tr><td>借阅人</td><td><asp:TextBox ID="Borrower" runat="server" /></td></tr>
            <tr><td>单位</td><td><asp:TextBox ID="Address" runat="server" /></td></tr>
            <tr><td>借出日期</td><td><asp:TextBox ID="Bo_Time" runat="server" />
                <asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="Bo_Time" Type="Date" MinimumValue="1900-1-1" MaximumValue="2100-12-31" EnableClientScript="false" Text="*" /></td></tr>
            <tr><td>批准人</td><td><asp:TextBox ID="Ratifier" runat="server" /></td></tr>
            <tr><td>归还日期</td><td><asp:TextBox ID="Re_Time" runat="server" />
                <asp:RangeValidator ID="RangeValidator2" runat="server" ControlToValidate="Re_Time" Type="Date" MinimumValue="1900-1-1" MaximumValue="2100-12-31" EnableClientScript="false" Text="*" /></td></tr>
            <tr><td>到期提醒</td><td><asp:CheckBox ID="cekJB1" runat="server" Text="经办人" /> <asp:CheckBox ID="cekJB2" runat="server" Text="短信" /></td></tr>
            <tr><td></td><td><asp:CheckBox ID="cekBO1" runat="server" Text="借阅人" /> <asp:CheckBox ID="cekBO2" runat="server" Text="短信" /></td></tr>
        </table>
        <div id="ChList" runat="server"><asp:CheckBoxList ID="CheckBoxList1" runat="server" /></div>
        <div id="Print" runat="server"><asp:LinkButton ID="LinkButton1" runat="server" Text="打印借阅单" /></div>
        <asp:Button ID="butSubmit" runat="server" Text="确定" CausesValidation="false" />
        <asp:Label ID="JavascriptLabel" runat="server" />
    </form>
    <iframe name="Answer" style="display:none"></iframe>
    <script type="text/javascript">
        // Once the copies are confirmed (their list shown), 确定 lends them into the hidden frame, whose answer calls
        // this page as its parent (GetdialogArguments, closeWin).
        if (document.getElementById("ChList").style.display != "none") document.getElementById("Form_PaBo").target = "Answer";
    </script>
</body>
</html>
