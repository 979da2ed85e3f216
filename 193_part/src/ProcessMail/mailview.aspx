<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailView" EnableEventValidation="false" ValidateRequest="false" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>流程邮件处理单</title>
    <script type="text/javascript">
        // The buttons call AttachSubmit before their postback: the editor's HTML goes into its box and HTML.
        function AttachSubmit() { EditSave(); document.getElementById("HTML").value = EditBox().innerHTML; }
        function ShowMeeBox(el, text) { el.title = text; }
        function HidMessBox() { }
        // 转发: the mail started anew from this one (MailStart.aspx, as TJZF goes after its submit).
        function Forward() {
            var q = new URLSearchParams(location.search);
            location = "MailStart.aspx?CID=" + encodeURIComponent(q.get("CID")) + "&OldMail=" + encodeURIComponent(q.get("MailID")) + "&type=zf";
        }
        // The tag (编号) checked by the page's Ajax method CheckTag: a taken one comes back changed.
        function CheckTag() {
            var t = document.getElementById("txtTag");
            ProcessMail_MailView.CheckTag(document.getElementById("cid").value, t.value, function (r) { if (r.value != null) t.value = r.value; });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3><img id="IMG1" runat="server" alt="" /> <span id="MailTitle" runat="server">流程邮件处理单</span></h3>
        <p><asp:Label ID="Des" runat="server" /></p>
        <iframe id="MailExt" runat="server" name="MailExt" style="width: 100%; height: 220px; border: 1px solid #ccc"></iframe>
        <table id="EditTag" runat="server">
            <tr><td>编号: <input type="text" id="txtTag" runat="server" onblur="CheckTag()" /> 存入: <select id="Select1" runat="server"></select>
                <input type="hidden" id="txtFileDate" runat="server" /><input type="hidden" id="cid" runat="server" /></td></tr>
        </table>
        <div id="BorrowStart" runat="server">
            <input type="radio" id="BorrowFile1" runat="server" name="BorrowFile" /><span id="Borrow1" runat="server">借阅电子文档</span>
            <input type="radio" id="BorrowFile2" runat="server" name="BorrowFile" /><span id="Borrow2" runat="server">借阅原文</span>
        </div>
        <div id="BorrowConSent" runat="server">
            <input type="radio" id="ConSent1" runat="server" name="ConSent" checked /> 同意 <input type="radio" id="ConSent2" runat="server" name="ConSent" /> 不同意
        </div>
        <table id="HTMLWer" runat="server" width="100%">
            <tr><td>办理意见:
                <uc:EditControl ID="EditControl1" runat="server" />
                <input type="hidden" id="HTML" runat="server" />
            </td></tr>
            <tr><td>
                <span id="GD" runat="server"><input type="radio" id="Radio1" runat="server" name="RadioGroup" value="1" />归档
                    <input type="radio" id="Radio2" runat="server" name="RadioGroup" value="2" />归档并编号</span>
                <input type="radio" id="Radio3" runat="server" name="RadioGroup" value="" />不归档
                紧急程度: <select id="MailEmy" runat="server"></select>
            </td></tr>
        </table>
        <asp:Button ID="SubMit" runat="server" Text="提交" />
        <input type="button" id="TJZF" runat="server" value="提交并转发" />
        <input type="button" id="ZF" runat="server" value="转发" onclick="Forward()" />
        <input type="button" value="关闭" onclick="window.close();" />
        <asp:Label ID="Java" runat="server" />
    </form>
</body>
</html>
