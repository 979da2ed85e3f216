<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_ZW" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>正文</title>
    <script type="text/javascript">
        // The form posts into the frame PostFrame; the page's answer there calls its parent, this page:
        // isClose (the body saved), returnValue and closeWin (a dialog's text saved).
        var isClose = 0;
        function closeWin() { window.close(); }
        function Save() {
            document.getElementById("tType").value = "Save";
            EditSave();
            document.forms[0].submit();
        }
    </script>
</head>
<body style="margin: 0">
    <form id="FormZW" runat="server" target="PostFrame">
        <input type="hidden" id="tType" name="tType" />
        <textarea id="POSTIL" runat="server" style="display: none"></textarea>
        <uc:EditControl ID="EditControl1" runat="server" />
        <table width="100%">
            <tr>
                <td><input type="button" value="保存" onclick="Save()" /> <span id="Saved"></span></td>
                <td id="TDLow" runat="server" align="right"><input type="button" value="关闭" onclick="closeWin()" /></td>
            </tr>
        </table>
    </form>
    <iframe name="PostFrame" style="display: none" onload="if (isClose) document.getElementById('Saved').innerText = '已保存';"></iframe>
</body>
</html>
