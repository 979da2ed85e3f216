<%@ Page Language="C#" Inherits="ChatNew_roommail" EnableEventValidation="false" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>会议通知</title>
    <style type="text/css">body, td { font-size: 12px; }</style>
    <script type="text/javascript">
        // A filed room's notice (242's 邮件: the members ticked, kept in the session as mailuids): an entry beside the room's
        // filed one, with the editor's body, sent to each as a process mail to read (Button1's postback, Submit).
        function AttachSubmit() { EditSave(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr><td>会议</td><td><b id="b_mname" runat="server"></b></td></tr>
            <tr><td>开始</td><td id="td_starttime" runat="server"></td></tr>
            <tr><td>结束</td><td id="td_endtime" runat="server"></td></tr>
            <tr><td>位置</td><td><asp:Label ID="path" runat="server" /></td></tr>
            <tr><td>标题</td><td><input type="text" id="Subject" runat="server" size="40" /></td></tr>
            <tr><td>作者</td><td><input type="text" id="Author" runat="server" /> 日期 <input type="text" id="FileDate" runat="server" size="10" /></td></tr>
            <tr><td>主题词</td><td><input type="text" id="Tag" runat="server" /></td></tr>
            <tr><td>密级</td><td><select id="MjID" runat="server"></select> 紧急程度 <select id="Emy" runat="server"></select></td></tr>
            <tr><td>摘要</td><td><textarea id="Description" runat="server" cols="40" rows="2"></textarea></td></tr>
        </table>
        <uc:EditControl ID="EditControl1" runat="server" />
        <input type="button" id="Button1" runat="server" value="发送" onserverclick="Submit" />
        <input type="hidden" id="hid_mailuids" runat="server" /><input type="hidden" id="hid_rcid" runat="server" />
    </form>
</body>
</html>
