<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_ProImage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <script type="text/javascript">
        // A person's photo: the file chosen goes up at once; DEL takes the photo away.
        function InPhoto(td) { document.Form_Img.submit(); }
        function DelPhoto() { document.getElementById("XType").value = "DEL"; document.Form_Img.submit(); }
    </script>
</head>
<body style="margin: 0">
    <form id="Form_Img" runat="server" enctype="multipart/form-data">
        <input type="hidden" id="XType" runat="server" />
        <table cellpadding="2">
            <tr>
                <td id="TD_Img" runat="server" align="center">
                    <a id="Aclick" runat="server"><asp:Image ID="Image1" runat="server" BorderWidth="0" /></a><br />
                    <input type="file" id="tfile" runat="server" size="1" /><a id="ADel" href="javascript:DelPhoto()">删除</a>
                </td>
            </tr>
            <tr><td align="center"><asp:Label ID="LabSuffix" runat="server" /></td></tr>
            <tr><td align="center"><asp:Label ID="LabSize" runat="server" /></td></tr>
        </table>
    </form>
    <script type="text/javascript">if (!document.getElementById("tfile")) document.getElementById("ADel").style.display = "none";</script>
</body>
</html>
