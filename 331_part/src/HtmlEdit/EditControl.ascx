<%@ Control Language="C#" AutoEventWireup="false" Inherits="HtmlEdit_EditControl" %>
<script type="text/javascript">
    // The editor: the text box content keeps the page's HTML (URL-coded on its way back, as content_innerHTML
    // reads it); the editable box shows it, the buttons run the browser's editing commands on it.
    function EditBox() { return document.getElementById("<%= content.ClientID %>_box"); }
    function EditCmd(cmd, arg) { EditBox().focus(); document.execCommand(cmd, false, arg || null); }
    function insertText(a) { EditCmd("insertText", a.innerText); }
    // The picture dialog (UpLoadImg.aspx) inserts the picture it put into FileTemp through format.
    function format(cmd, arg) { EditCmd(cmd, arg); }
    function EditSave() { document.getElementById("<%= content.ClientID %>").value = encodeURIComponent(EditBox().innerHTML); }
    window.addEventListener("load", function () {
        EditBox().innerHTML = document.getElementById("<%= content.ClientID %>").value;
        var f = document.forms[0];
        f.addEventListener("submit", EditSave);
    });
</script>
<table cellpadding="2" style="font-size: 12px; border: 1px solid #aaa; width: 100%">
    <tr>
        <td id="CutButton" runat="server"><a href="javascript:EditCmd('cut')">剪切</a></td>
        <td id="CopyButton" runat="server"><a href="javascript:EditCmd('copy')">复制</a></td>
        <td id="PasteButton" runat="server"><a href="javascript:EditCmd('paste')">粘贴</a></td>
        <td id="BlodButton" runat="server"><a href="javascript:EditCmd('bold')"><b>B</b></a></td>
        <td id="ItalicButton" runat="server"><a href="javascript:EditCmd('italic')"><i>I</i></a></td>
        <td id="UnderlineButton" runat="server"><a href="javascript:EditCmd('underline')"><u>U</u></a></td>
        <td id="FontsizeButton" runat="server"><a href="javascript:EditCmd('fontSize', prompt('字号 (1-7)', '3'))">字号</a></td>
        <td id="ForeColorButton" runat="server"><a href="javascript:EditCmd('foreColor', prompt('颜色', '#ff0000'))">颜色</a></td>
        <td id="FontfaceButton" runat="server"><a href="javascript:EditCmd('fontName', prompt('字体', '宋体'))">字体</a></td>
        <td id="JustifyleftButton" runat="server"><a href="javascript:EditCmd('justifyLeft')">左</a></td>
        <td id="JustifycenterButton" runat="server"><a href="javascript:EditCmd('justifyCenter')">中</a></td>
        <td id="JustifyrightButton" runat="server"><a href="javascript:EditCmd('justifyRight')">右</a></td>
        <td id="InsertorderedlistButton" runat="server"><a href="javascript:EditCmd('insertOrderedList')">编号</a></td>
        <td id="InsertunorderedlistButton" runat="server"><a href="javascript:EditCmd('insertUnorderedList')">项目</a></td>
        <td id="OutdentButton" runat="server"><a href="javascript:EditCmd('outdent')">减少缩进</a></td>
        <td id="IndentButton" runat="server"><a href="javascript:EditCmd('indent')">增加缩进</a></td>
        <td id="createImgButton" runat="server"><a href="javascript:void(0)" onclick="window.open('<%= ResolveUrl("~/HtmlEdit/UpLoadImg.aspx") %>?Id=<%= content.ClientID %>', '', 'width=420,height=160')">图片</a></td>
        <td id="PortraitButton" runat="server" visible="false"></td>
        <td id="UsualphraseButton" runat="server"><a href="javascript:void(0)" onclick="var g=this.nextSibling;g.style.display=g.style.display?'':'none'">常用语</a><div id="UsualphraseGrid" runat="server" style="display:none; position:absolute; background:#fff; border:1px solid #888"></div></td>
        <td id="setModeButton" runat="server"></td>
        <td id="DrawButton" runat="server"></td>
    </tr>
</table>
<div id="<%= content.ClientID %>_box" contenteditable="true" style="border: 1px solid #aaa; overflow: auto; height: <%= _ControlHeight %>px"></div>
<textarea id="content" runat="server" style="display: none"></textarea>
