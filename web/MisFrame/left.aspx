<%@ Page Language="C#" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
    <script type="text/javascript">
        // 233 redesc.aspx: the new description of the selected node (the network, a server, a database)
        // becomes its caption in the tree.
        function rWDesc(desc) {
            var el = frames[0].MisTree_Sel();
            if (el) el.innerText = desc;
        }
    </script>
</head>
<frameset rows="*" frameborder="no" border="0" framespacing="0">
    <frame name="tree" src="tree.aspx" marginwidth="0" marginheight="0" frameborder="no" />
</frameset>
</html>
