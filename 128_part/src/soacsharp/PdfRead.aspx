<%@ Page Language="C#" AutoEventWireup="false" Inherits="soacsharp_PdfRead" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>在线阅读</title>
</head>
<body>
    <form id="form1" runat="server">
        <%-- The SOAPDF viewer (a browser plug-in) reads its settings from the field __VIEWSTATEPCTRL; it can't be had here. --%>
        <div id="SOAPDFCtrl">SOAPDF 阅读控件未能加载!</div>
    </form>
</body>
</html>
