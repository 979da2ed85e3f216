Imports GARRAVEX.UserConn
Imports GARRAVEX.DataConn
Imports GARRAVEX.[Function]
Imports GARRAVEX.Archive
Imports GARRAVEX.Catalog

Partial Public Class Archive_cancle
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Clicking Button1 posts the page back, and its Click handler carries out the cancellation.
    ''' </summary>
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Buffering plus an already-past expiry and no-cache headers make the browser fetch this
        ' dialog fresh each time instead of showing a stored copy.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim AC As New ArchiveBase
        Dim CAT As CatalogBase
        Dim PID As Long

        ' The CID query value names both the archive to cancel here and the catalog row whose PID
        ' is read below.
        AC.Archive_Cancel(Request.QueryString("CID"))
        CAT = New CatalogBase
        ' IIf evaluates both branches, so the PID column is read twice; a database null becomes 0.
        PID = IIf(IsDBNull(CAT.Get_Catalog_Columns_Value(Request.QueryString("CID"), "PID")), 0, CAT.Get_Catalog_Columns_Value(Request.QueryString("CID"), "PID"))
        Response.Write("<script>alert('注销成功!');</script>")
        ' The dialogArguments window is the opener; this refreshes its left tree for PID, using
        ' AC's server and database names.
        Response.Write("<script>window.dialogArguments.parent.top.left.frames[0].subHide(" & PID.ToString & ",'" & AC.SerSVName & "','" & AC.SerDBName & "');</script>")
        Response.Write("<script>window.dialogArguments.parent.top.right.document.forms[0].submit();</script>")
        Response.Write("<script>window.close();</script>")
        ' Ending the response here keeps the page's own markup from following the scripts.
        Response.End()
        Response.End()
    End Sub
End Class
