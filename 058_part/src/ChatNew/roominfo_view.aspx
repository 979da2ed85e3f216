<%@ Page Language="C#" Inherits="ChatNew_roominfo_view" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body, td { font-size: 12px; }</style>
    <script type="text/javascript">
        // A room's details (r), 修改 turning them into a form; r=-1 the form of a new room. 保存 sends the page's Ajax Add or
        // Update, then the room list (221, the top window of the frames) is read again.
        var r = <%= Convert.ToInt32(Request.QueryString["r"]) %>;
        function v(id) { return document.getElementById(id).value; }
        function yes(id) { return document.getElementById(id).checked ? 1 : 0; }
        function edit() {
            document.getElementById("TR_input_update").style.display = "";
            document.getElementById("Text_MName").value = document.getElementById("span_MName").innerText;
            document.getElementById("Text_desc").value = document.getElementById("span_desc").innerText.replace("(未添加)", "");
            var s = document.getElementById("span_StartTime").innerText.split(" "), e = document.getElementById("span_EndTime").innerText.split(" ");
            document.getElementById("Text_StartDate").value = s[0]; document.getElementById("Text_StartTime").value = s[1] || "";
            document.getElementById("Text_EndDate").value = e[0]; document.getElementById("Text_EndTime").value = e[1] || "";
            ["IsEnable", "IsSecrets", "AllowAnyOne"].forEach(function (n) { document.getElementById("cb_" + n).checked = document.getElementById("span_" + n).innerText == "是"; });
        }
        function save() {
            if (v("Text_MName") == "" || v("Text_StartDate") == "" || v("Text_EndDate") == "") { alert("请填写会议名称和起止日期！"); return; }
            var start = v("Text_StartDate") + " " + v("Text_StartTime"), end = v("Text_EndDate") + " " + v("Text_EndTime");
            var res = r == -1
                ? ChatNew_roominfo_view.Add(parseInt(v("Text_CID") || "0", 10), v("Text_MName"), start, end, yes("cb_IsEnable"), yes("cb_IsSecrets"), yes("cb_AllowAnyOne"), v("Text_desc"))
                : ChatNew_roominfo_view.Update(r, parseInt(v("Text_CID") || "0", 10), v("Text_MName"), start, end, yes("cb_IsEnable"), yes("cb_IsSecrets"), yes("cb_AllowAnyOne"), v("Text_desc"));
            if (res.error) { alert(res.error.Message); return; }
            top.location.reload();
        }
        function openTip() { }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table id="TAB_Rinfo_main" runat="server" width="100%">
            <tr><td width="90">会议名称</td><td><span id="span_MName" runat="server"></span></td></tr>
            <tr><td>开始时间</td><td><span id="span_StartTime" runat="server"></span></td></tr>
            <tr><td>结束时间</td><td><span id="span_EndTime" runat="server"></span></td></tr>
            <tr><td>开启</td><td><span id="span_IsEnable" runat="server"></span></td></tr>
            <tr><td>保密</td><td><span id="span_IsSecrets" runat="server"></span></td></tr>
            <tr><td>限定成员</td><td><span id="span_AllowAnyOne" runat="server"></span></td></tr>
            <tr id="tr_filepath_desc" runat="server"><td>归档文件</td><td><span id="span_filepath" runat="server"></span>
                <input type="hidden" id="Text_CID" runat="server" /><input type="hidden" id="Text_CID_last" runat="server" /><input type="hidden" id="Text_PID" runat="server" />
                <input type="button" id="but_openMisTree" runat="server" value="移除" /> <input type="button" id="but_property" runat="server" value="属性" />
                <span style="display: none"><span id="Mfilepath" runat="server"></span><span id="b_subject" runat="server"></span><span id="dt_Tag" runat="server"></span></span></td></tr>
            <tr><td>描述</td><td><span id="span_desc" runat="server"></span></td></tr>
            <tr><td></td><td><input type="button" value="修改" onclick="edit()" /></td></tr>
        </table>
        <table width="100%">
            <tr id="TR_input_update" runat="server" style="display: none"><td>
                会议名称 <input type="text" id="Text_MName" runat="server" /><br />
                开始 <input type="text" id="Text_StartDate" runat="server" size="10" /> <input type="text" id="Text_StartTime" runat="server" size="5" /><br />
                结束 <input type="text" id="Text_EndDate" runat="server" size="10" /> <input type="text" id="Text_EndTime" runat="server" size="5" /><br />
                <input type="checkbox" id="cb_IsEnable" checked="checked" />开启 <input type="checkbox" id="cb_IsSecrets" />保密 <input type="checkbox" id="cb_AllowAnyOne" />限定成员<br />
                描述 <input type="text" id="Text_desc" runat="server" /> <input type="text" id="Text_filepath" runat="server" style="display: none" />
                
                <input type="button" value="保存" onclick="save()" />
                <input type="button" id="but_next" runat="server" value="下一步" style="display: none" />
                <asp:Button ID="EditorInfo" runat="server" Text="修改" Visible="false" /><asp:Button ID="AddInfo" runat="server" Text="添加" Visible="false" />
            </td></tr>
        </table>
        <script type="text/javascript">if (r == -1) { document.getElementById("TAB_Rinfo_main").style.display = "none"; document.getElementById("TR_input_update").style.display = ""; }</script>
    </form>
</body>
</html>
