' Page load passes the SV and DB query values to a login check. The button click builds an AddFile
' from the CID query value, fills it from the form and request, writes it with the uploaded files,
' then redirects to Forum_main.aspx.
Partial Public Class Forum_Newfile
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "
    '该调用是 ASP.NET Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: ASP.NET Web 窗体设计器要求此调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim login As New LoginAnyone()
        login.CheckLogin(Request.QueryString("SV"), Request.QueryString("DB"))
    End Sub

    Private Sub Button_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button.ServerClick
        Dim file As New AddFile(CLng(Request.QueryString("CID")))
        file.Subject = subject.Value
        file.Author = ClsPub.curCName
        ' Description holds the client's IP address, not text typed by the user.
        file.Description = Request.UserHostAddress
        ' The redirect below runs only after this write returns.
        file.WriteFile(Hidden1.Value, ".htm", Request.Files)
        Response.Redirect("Forum_main.aspx")
    End Sub
End Class
