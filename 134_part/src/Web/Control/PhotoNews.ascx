<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_PhotoNews" %>
<div id="PhotoNews" style="width:<%= Width %>px">
    <a id="PhotoLink" target="_blank"><img id="PhotoImg" width="<%= Width %>" height="<%= Height %>" border="0" /></a>
    <div id="PhotoText"></div>
</div>
<script type="text/javascript">
    // The pictures of the catalog's newest entries, one after another every four seconds.
    var imgUrl = [], imgText = [], imgLink = [], imgAlt = [];
    <%= PhotoTest %>
    (function () {
        var i = 0;
        function show() {
            if (imgUrl.length == 0) return;
            document.getElementById("PhotoImg").src = imgUrl[i];
            document.getElementById("PhotoImg").alt = imgAlt[i];
            document.getElementById("PhotoLink").href = imgLink[i];
            document.getElementById("PhotoText").innerHTML = imgText[i];
            i = (i + 1) % imgUrl.length;
        }
        show();
        setInterval(show, 4000);
    })();
</script>
