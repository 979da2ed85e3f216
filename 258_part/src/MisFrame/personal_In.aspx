<%@ Page Language="C#" AutoEventWireup="false" Inherits="personal_In" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>个人桌面</title>
    <script type="text/javascript">
        // The picture of the user's box, opened for a change (GetPic's double click).
        function fGhzw(url, w, h) {
            window.open(url, "_blank", "width=" + w + ",height=" + h + ",resizable=yes");
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <div><asp:Label ID="Patch" runat="server" /></div>
        <table width="100%" cellpadding="4">
            <tr>
                <td width="240" valign="top">
                    <div><%= Pic %></div>
                    <div><b><asp:Label ID="Cat_Name" runat="server" /></b></div>
                    <div>电话: <%= tel %></div>
                    <div>单位: <%= unit %></div>
                    <div>职务: <%= job %></div>
                    <div>地址: <%= addr %></div>
                    <div>目录 <%= CatCount %> 个, 文件 <%= FileCount %> 个</div>
                    <div>已用 <%= strSize %>, 容量 <%= strSizeCount %>, 剩余 <%= strSSize %> (<%= percentSize %>)</div>
                    <input type="button" id="Button1" runat="server" value="签到" />
                </td>
                <td valign="top">
                    <div><b><%= BoardTitle %></b> <%= Mcount %><%= MWcount %> <%= Mmore %>
                        <% if (BoardTitle == "最新公告") { %><a href="javascript:void(showModalDialog('../File/3Hmisaffiche.aspx', window, 'dialogWidth:520px;dialogHeight:480px'))">发布公告</a><% } %></div>
                    <asp:DataList ID="DataList2" runat="server" Width="100%">
                        <ItemTemplate>
                            <span class="subject"><%# Eval("SubjectTitle") %></span>
                            <span class="time"><%# DateShort((DateTime)Eval("SubjectTime")) %></span>
                            <span class="state"><%# Eval("SubjectStatus") %></span>
                        </ItemTemplate>
                    </asp:DataList>
                </td>
            </tr>
        </table>
        <input type="hidden" id="AddFlag" runat="server" />
    </form>
</body>
</html>
