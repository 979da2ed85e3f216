<%@ Page Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_SMSSend" %>
<%@ Register Src="~/TWInfoManagement/UserTree.ascx" TagPrefix="uc" TagName="UserTree" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>发送短信</title>
    <script type="text/javascript">
        // Send (Ajax SendSMS) to the numbers in MailTo; a tree's entry adds its mobile number (getAddress); the list of sent SMS (GetPageHTML).
        function AddTo(obj) { var t = document.getElementById("MailTo"); t.value += TWInfoManagement_SMSSend.getAddress(String(obj.Uid)).value; }
        function Send() {
            var r = TWInfoManagement_SMSSend.SendSMS(document.getElementById("MailTo").value, document.getElementById("MailText").value).value;
            alert(r == "True" ? "短信已提交发送!" : r); DataBind(0, 10, 0);
        }
        function DataBind(status, size, index) { document.getElementById("SendList").innerHTML = TWInfoManagement_SMSSend.GetPageHTML(status, size, index).value; }
    </script>
</head>
<body>
    <form id="AjaxFileList" runat="server">
        <table>
            <tr><td valign="top"><uc:UserTree ID="UserTree1" runat="server" /></td>
                <td valign="top">接收号码<br /><textarea id="MailTo" runat="server" cols="50" rows="3"></textarea><br />
                    内容<br /><textarea id="MailText" cols="50" rows="5"></textarea><br />
                    <input type="button" value="发送" onclick="Send()" />
                    <input type="button" value="等待发送" onclick="DataBind(0, 10, 0)" />
                    <input type="button" value="发送成功" onclick="DataBind(9, 10, 0)" />
                    <input type="button" value="发送失败" onclick="DataBind(7, 10, 0)" /></td></tr>
        </table>
        <div id="SendList"></div>
    </form>
</body>
</html>
