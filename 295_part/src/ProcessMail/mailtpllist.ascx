<%@ Control Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailTplList" %>
<script type="text/javascript">
    // The templates of type <%= PARA %> through GetULHtml; a subject's click runs the host's funClick1, 删除 DelMailTpl then funClick2.
    function MtplClick(pmid) { <%= funClick1 %> }
    function DelMailTpl(pmid) { if (confirm("确定删除该模板吗?")) { ProcessMail_MailTplList.DelMailTpl(pmid); document.getElementById("mtplli" + pmid).style.display = "none"; <%= funClick2 %> } }
    function ExpMailTpl2(el) { var ul = el.parentNode.getElementsByTagName("ul")[0]; if (ul) ul.style.display = ul.style.display == "none" ? "" : "none"; }
</script>
<div id="MailTplList"></div>
<script type="text/javascript">document.getElementById("MailTplList").innerHTML = ProcessMail_MailTplList.GetULHtml(<%= PARA %>, 0, 0, <%= vEditBtn ? "true" : "false" %>).value;</script>
