' Web page that checks the login on every request, and on button click saves a reply for the CID
' in the query string, with the client address, author, optional recipient, hidden-field content
' and uploaded files, then redirects to the session's stored URL.
Partial Public Class Forum_Attend
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '  設計工具所需的呼叫。
        InitializeComponent()
    End Sub

#Region " Web Form 設計工具產生的程式碼 "

    '  此為 Web Form 設計工具所需的方法呼叫
    '  請不要使用程式碼編輯器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此放置使用者程式碼以初始化網頁
        Dim lh As New LoginAnyone
        ' Runs on postbacks too, so the check covers the button click.
        lh.CheckLogin(Request.QueryString.Item("SV"), Request.QueryString.Item("DB"))
    End Sub

    Private Sub Button_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button.ServerClick
        Dim ad As New AddDayBook
        ad.CID = CLng(Request.QueryString.Item("CID"))
        ad.Address = Request.UserHostAddress
        If Checkbox1.Checked Then
            ' Ticking Checkbox1 stores a fixed placeholder instead of the current user's name.
            ad.Author = "身份已隐藏"
        Else
            ad.Author = ClsPub.curCName
        End If
        ' An empty Text1 leaves SendToName unset.
        If Not Text1.Value = String.Empty Then ad.SendToName = Text1.Value
        ad.WriteFile_DB(Hidden1.Value, Request.Files)
        Response.Write("<script>alert('回复成功!')</script>")
        Response.Redirect(CStr(Session.Item("url")))
    End Sub
End Class
