' A search box user control. Clicking the OK image button asks ASClass.Search whether the user may
' search. If allowed, it redirects to Archiverad.ashx with the typed key in the query string;
' otherwise it writes an alert script. The other image button redirects to Archiverad.ashx with no
' key. On load, non-empty OkImg or HiImg values from the host page replace the two buttons'
' images.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class Web_Control_Search_Table
    Inherits System.Web.UI.UserControl

    Protected WithEvents SearhKey As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents IBOK As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents IBC As Global.System.Web.UI.WebControls.ImageButton

    Public Divstyle As String = String.Empty
    Public OkImg As String = String.Empty
    Public HiImg As String = String.Empty
    Public InputStyle As String = String.Empty

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Private Sub IBOK_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles IBOK.Click
        Dim Search As ASClass.Search = New ASClass.Search
        ' Get_FinMj returns a message string, and permission is refused only when it equals this
        ' exact text, which is then shown unchanged in a browser alert.
        If Search.Get_FinMj() <> "你没有超级检索权" Then
            Dim SearchValue As ASClass.Struct.SearchValue
            SearchValue = New ASClass.Struct.SearchValue
            SearchValue.CateGory = False
            SearchValue.CID = 0
            SearchValue.Entry = True
            SearchValue.FullText = False
            SearchValue.OnlyArchive = False
            SearchValue.OnlyNOArchive = False
            SearchValue.OtherField = False
            SearchValue.SearchType = "SuperSearch"
            SearchValue.SearKey = SearhKey.Value
            SearchValue.T1 = "1900-1-1"
            SearchValue.T2 = Now.ToShortDateString
            ' UrlEncode keeps characters such as & or spaces in the key from breaking the query
            ' string, for example "a&b" becomes "a%26b".
            Response.Redirect("Archiverad.ashx?Type=Search&key=" + Server.UrlEncode(SearhKey.Value))
        Else
            Response.Write("<script>alert('你没有超级检索权');</script>")
        End If
    End Sub

    Private Sub IBC_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles IBC.Click
        ' Redirects to the handler with no query string, so no search key is passed.
        Response.Redirect("Archiverad.ashx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' An empty value leaves the image URL from the markup in place, so these fields must be
        ' set before Load for them to take effect.
        If OkImg <> String.Empty Then
            IBOK.ImageUrl = OkImg
        End If
        If HiImg <> String.Empty Then
            IBC.ImageUrl = HiImg
        End If
    End Sub
End Class
