<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_UserConfigSet" EnableEventValidation="false" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>系统设置</title>
    <style type="text/css">
        .show { display: block; } .hide { display: none; }
        .selected { font-weight: bold; border: 1px solid #888; border-bottom: none; padding: 2px 8px; }
        .mousehand { cursor: pointer; border: 1px solid #ccc; padding: 2px 8px; }
    </style>
    <script type="text/javascript">
        // A tab: its number posted back (pageindex), the page shows it.
        function tab(i) { document.getElementById("pageindex").value = i; document.forms[0].submit(); }
        // The modules' check boxes (CheckBoxList1): each is posted as ticked; nothing hangs on another.
        function linkclick(id) { }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="hidden" id="pageindex" runat="server" value="-1" />
        <table id="TabPage" runat="server" cellspacing="0">
            <tr>
                <td id="td0" runat="server" class="mousehand" onclick="tab(0)">个人设置</td><td>&nbsp;</td>
                <td id="td1" runat="server" class="mousehand" onclick="tab(1)">系统设置</td><td>&nbsp;</td>
            </tr>
        </table>
        <div id="div0" runat="server" class="hide">
            <table cellpadding="3">
                <tr><td>类别管理栏</td><td><input type="radio" id="CategoryManagerON" name="Manager" value="True" runat="server" checked />显示
                    <input type="radio" id="CategoryManagerOFF" name="Manager" value="False" runat="server" />隐藏
                    宽度 <input type="text" id="CategoryManagerWidth" runat="server" size="5" /></td></tr>
                <tr><td>类别图片</td><td><input type="radio" id="CategoryPicON" name="Pic" value="True" runat="server" checked />显示
                    <input type="radio" id="CategoryPicOFF" name="Pic" value="False" runat="server" />隐藏</td></tr>
                <tr><td>列表线条</td><td><input type="radio" id="oldline" name="Line" value="False" runat="server" />旧式
                    <input type="radio" id="newline" name="Line" value="True" runat="server" />新式</td></tr>
                <tr><td>工具栏</td><td><input type="radio" id="ShowBar" name="MisBar" value="True" runat="server" />显示
                    <input type="radio" id="NoShowBar" name="MisBar" value="False" runat="server" />隐藏</td></tr>
                <tr><td>每页文件数</td><td>最多 <input type="text" id="FileMax" runat="server" size="5" /> 最少 <input type="text" id="FileMix" runat="server" size="5" /></td></tr>
                <tr><td>单击文件</td><td><input type="radio" id="ClickOpenFile" name="Open" value="True" runat="server" />打开文件
                    <input type="radio" id="Openproperty" name="Open" value="False" runat="server" />打开属性</td></tr>
                <tr><td>归档排序</td><td><asp:RadioButtonList ID="RadioButtonList3" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="No">按档号</asp:ListItem><asp:ListItem Value="Sub">按题名</asp:ListItem></asp:RadioButtonList></td></tr>
                <tr><td>模糊查询</td><td><asp:RadioButtonList ID="RadioButtonList4" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="True">是</asp:ListItem><asp:ListItem Value="False">否</asp:ListItem></asp:RadioButtonList></td></tr>
                <tr><td>搜索时间范围</td><td><select id="SearchIntervalType" runat="server">
                    <option value="0">天</option><option value="1">月</option><option value="2">年</option></select>
                    <input type="text" id="SearchIntervalValue" runat="server" size="5" /></td></tr>
                <tr><td colspan="2" align="center"><input type="button" id="Button1" runat="server" value="确定" />
                    <input type="button" id="Button2" runat="server" value="取消" onclick="window.close();" /></td></tr>
            </table>
        </div>
        <div id="div1" runat="server" class="hide">
            <table cellpadding="3">
                <tr><td>系统模块</td><td><asp:CheckBoxList ID="CheckBoxList1" runat="server" RepeatColumns="3">
                    <asp:ListItem>任务工作表</asp:ListItem><asp:ListItem>信息盒子</asp:ListItem><asp:ListItem>流程邮局</asp:ListItem>
                    <asp:ListItem>论坛中心</asp:ListItem><asp:ListItem>考勤管理</asp:ListItem><asp:ListItem>客户资料</asp:ListItem>
                    <asp:ListItem>信息检索</asp:ListItem><asp:ListItem>归档编辑</asp:ListItem><asp:ListItem>同事录</asp:ListItem>
                </asp:CheckBoxList> <asp:LinkButton ID="LinkButton5" runat="server" Text="保存" /></td></tr>
                <tr><td>自动保存文件版本</td><td><asp:RadioButtonList ID="RadioButtonList2" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="Yes">是</asp:ListItem><asp:ListItem Value="No">否</asp:ListItem></asp:RadioButtonList>
                    <asp:LinkButton ID="LinkButton4" runat="server" Text="保存" /></td></tr>
                <tr><td>列表显示总页数</td><td><asp:RadioButtonList ID="RadioButtonList5" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="ON">是</asp:ListItem><asp:ListItem Value="OFF">否</asp:ListItem></asp:RadioButtonList>
                    <asp:LinkButton ID="LinkButton6" runat="server" Text="保存" /></td></tr>
                <tr><td>短信平台 <asp:Label ID="Label1" runat="server" /></td><td><asp:RadioButtonList ID="RadioButtonList1" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="ON">开启</asp:ListItem><asp:ListItem Value="OFF">关闭</asp:ListItem></asp:RadioButtonList>
                    <asp:LinkButton ID="LinkButton2" runat="server" Text="保存" />
                    <asp:LinkButton ID="LinkButton3" runat="server" Text="测试" /><asp:Label ID="Label2" runat="server" /></td></tr>
                <tr><td>文件服务器</td><td><asp:CheckBox ID="CkFileInfo" runat="server" Text="启用" />
                    <asp:TextBox ID="sysFilePath" runat="server" /> <asp:LinkButton ID="LbFileInfo" runat="server" Text="保存" /></td></tr>
                <tr><td>自动刷新</td><td><asp:LinkButton ID="LinkButton1" runat="server" Text="更新启动" /></td></tr>
            </table>
        </div>
    </form>
</body>
</html>
