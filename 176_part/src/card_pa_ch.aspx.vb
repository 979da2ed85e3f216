#Region "引用命名空間"
Imports System.Data.SqlClient       ' SqlConnection
#End Region

Public Class Property_Card_Pa_Ch
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents txtState As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents butSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents Form_Pach As System.Web.UI.HtmlControls.HtmlForm

    Private clPub As New ClsPub
    Dim cnn As SqlConnection
    Dim CID As Long
    Dim StateID As Short
#Region "網頁控制"
    '取得屬性
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    '控制瀏覽不可記憶網頁，不可使用上一頁
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' Load runs on every request, postbacks included, and before butSubmit_Click, so CID and cnn
    ''' are always set by the time the click handler uses them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '呼叫控制瀏覽不可記憶網頁的副程式
        SetPageNoCache()
        '接值
        CID = Request.QueryString("CID")
        ' Page_Unload closes this connection at the end of every request.
        cnn = clPub.cnQuatatix
        ' The form is filled only on the first request, so values the user typed survive the
        ' postback from butSubmit.
        If Not Page.IsPostBack Then
            Dim objPa As New ZaltaTro.ClTo_G.Cls_GetPapers
            objPa.CID = CID
            objPa.Sequence = Request.QueryString("Seq")
            With objPa.GetPapers(cnn)
                ' Rows(0) requires GetPapers to return at least one row for this CID and Seq, or
                ' the indexing throws; DBNull becomes an empty string.
                txtState.Text = IIf(IsDBNull(.Rows(0).Item("State")), "", .Rows(0).Item("State"))
                txtDescription.Text = IIf(IsDBNull(.Rows(0).Item("Description")), "", .Rows(0).Item("Description"))
            End With
            butSubmit.Attributes.Add("class", "forbutton")
        End If
    End Sub
#End Region
#Region "執行動作"
    ''' <summary>
    ''' Saves the edited State and Description for the record found by CID and the Seq query value.
    ''' </summary>
    Private Sub butSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        With New ZaltaTro.ClTo_U.Cls_UpdatePaperState
            .CID = CID
            .Sequence = Request.QueryString("Seq")
            .State = txtState.Text
            .Description = txtDescription.Text
            .UpdatePaperState(cnn)
        End With
        ' Hands CID back to the opener through window.returnValue and closes the window;
        ' Response.End stops the rest of the page from rendering.
        Response.Write("<Script>window.returnValue=" & CID & ";window.close()</Script>")
        Response.End()
    End Sub
#End Region
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        ' The Nothing check covers requests where cnn was never assigned.
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub

End Class
