Option Strict Off
Imports GARRAVEXLibrary


''' <summary>
''' Page for adding or editing one storage-location record. On first load, a non-empty GeogID query
''' value switches it to edit mode: the record is fetched through GARRAVEX_Table, its fields are
''' filled and the ID box is made read-only. Without that value the page is in add mode. On submit,
''' the ID and name must both be filled; the record is saved with Geog_UpD when in edit mode or when
''' the duplicate check returns 0, and the window then closes with returnValue 'OK'.
''' </summary>
Public Class addGeog : Inherits System.Web.UI.Page

    Protected WithEvents Text_H As System.Web.UI.WebControls.Label
    Protected WithEvents Seq_No As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Name As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Des As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents NO As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#Region " Web 表单设计器生成的代码 "

    '该调用是 Web 表单设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '注意: Web 表单设计器所必需的
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Sets the response to an already-past expiry and no-cache headers, so reopening the page
    ''' fetches fresh data instead of a stale copy.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始页的用户代码
        SetPageNoCache()
        ' Fields are filled only on first load, so a postback keeps what the user typed.
        If Not Page.IsPostBack Then '第一次执行此网页(不是按返回钮才执行) 
            getQueryString()
        End If

    End Sub
    Sub getQueryString()
        If Request.QueryString("GeogID") <> "" Then
            Dim garravexT As New GARRAVEX_Table
            Dim dt As DataTable = garravexT.T_Geog_Get(Request.QueryString("GeogID"))
            ' If the ID is not found, the heading still says edit but the fields stay blank.
            If dt.Rows.Count = 0 Then
                Text_H.Text = "存放地点修改"
                Response.Write("<script>alert('资料不存在');</script>")
                Exit Sub
            End If
            Seq_No.Value = dt.Rows(0)("GeogID").ToString
            Seq_No.Attributes.Add("readonly", "true")
            Name.Value = dt.Rows(0)("Zone").ToString
            Des.Value = dt.Rows(0)("Description").ToString
            Text_H.Text = "存放地点修改"
        Else
            Text_H.Text = "增加存放地点"
        End If
    End Sub



    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        If Seq_No.Value <> "" And Name.Value <> "" Then
            Dim cn As SqlClient.SqlConnection
            Dim oGeog As New GARRAVEX.MisTable.Geog
            Dim ChkGeogID As New ZaltaTro.ClTo_I.Cls_IsGeogID
            cn = oGeog.GetSqlDBconn()
            ChkGeogID.GeogID = Seq_No.Value
            ' Or evaluates both sides, so IsGeogID runs in edit mode too, but its result is
            ' ignored there; in add mode an existing ID gives a non-zero result and the duplicate
            ' alert.
            If Request.QueryString("GeogID") <> "" Or (ChkGeogID.IsGeogID(cn) = 0) Then
                cn.Close()
                oGeog.Geog_UpD(Seq_No.Value, Name.Value, Des.Value)
                Response.Write("<script>window.returnValue='OK';</script>")
                Response.Write("<script>window.close()</script>")
                ' Response.End stops any further page output after the close script.
                Response.End()
            Else
                cn.Close()
                Response.Write("<script>alert('编号重复');</script>")
            End If
        Else
            Response.Write("<script>alert('请输入资料');</script>")
        End If
    End Sub

End Class
