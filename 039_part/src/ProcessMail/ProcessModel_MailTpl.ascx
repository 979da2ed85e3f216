<%@ Control Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailTpl" %>
<script type="text/javascript">
    // The templates' list (GetTableList) in the ListMode given; a subject's click runs the host's JavaScript_ClickSubject with PMID.
    var MailTplMode = <%= (int)ListMode %>;
    function ClickSubject(PMID) { <%= JavaScript_ClickSubject %> }
    function SubjectOnClick(el) {
        var links = document.getElementById("MailTplList").getElementsByTagName("a");
        for (var i = 0; i < links.length; i++) links[i].style.fontWeight = "";
        el.style.fontWeight = "bold";
    }
    function ShowMailTpl(r) { document.getElementById("MailTplList").innerHTML = r.error ? r.error.Message : r.value; }
    function DelTpl(PMID) { if (confirm("确定删除该模板吗?")) ShowMailTpl(ProcessMail_MailTpl.DelMailTpl(PMID, MailTplMode)); }
</script>
<div id="MailTplList" style="height:<%= Style_Height %>;overflow:auto;"></div>
<script type="text/javascript">ShowMailTpl(ProcessMail_MailTpl.GetTableList(MailTplMode));</script>
