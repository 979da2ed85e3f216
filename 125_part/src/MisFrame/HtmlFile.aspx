<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="_HtmlFile" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= GetTitle() %></title>
    <script type="text/javascript">
        // Opened as a dialog with its opener's window as argument (window.open gives it as opener), whose form
        // is submitted again after the save. AttachSubmit puts the editor's HTML into its text box.
        if (!window.dialogArguments) window.dialogArguments = window.opener;
        function AttachSubmit() { EditSave(); }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <div style="font-size: 12px"><%= path %> <%= subject %></div>
        <uc:EditControl ID="EditControl1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="保存" />
    </form>
</body>
</html>
