' Sets the text of the CatName label from the public fields, or from the query string when those
' fields are empty. It chooses the first source that is present and may look up a catalog row's
' Subject by id through ASClass.GetCatalog. When Url is set, it wraps the chosen text in a link.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Web_Control_CatalogName
    Inherits System.Web.UI.UserControl

    
    Public CatId As String = String.Empty
    Public Name As String = String.Empty
    Public Img As String = String.Empty
    Public Url As String = String.Empty
    Public target As String = "_self"
    

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The label is only set on the first request; postbacks leave it alone.
        If Page.IsPostBack Then Return

        ' Precedence is Name, then Img, then CatId, then the request itself.
        If Name <> String.Empty Then
            CatName.Text = Name
        ElseIf Img <> String.Empty Then
            CatName.Text = "<img src='" + Img + "' border='0'>"
        ElseIf CatId <> String.Empty Then
            Dim gc As New ASClass.GetCatalog
            ' Convert.ToInt64 throws if CatId is not numeric, unlike the TryParse used for CID
            ' below.
            Dim dt As DataTable = gc.GetCatalogOne(Convert.ToInt64(CatId))
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                CatName.Text = dt.Rows(0).Item("Subject").ToString()
            End If

        Else
            If Request.QueryString("Type") = "" = False Then
                ' The value is lowercased, so "NewMeg" matches any casing; unmatched types leave
                ' the label unset.
                Select Case Request.QueryString("Type").ToLower
                    Case "search"
                        CatName.Text = "档案检索"

                    Case "NewMeg".ToLower
                        CatName.Text = "最新资讯"
                    Case "about"
                        CatName.Text = "简&nbsp;&nbsp;介"
                End Select
            ElseIf Request.RawUrl.IndexOf("Search.ashx") <> -1 Then
                CatName.Text = "检&nbsp;&nbsp;索"
            ElseIf Request.QueryString("CID") = "" = False Then
                Dim cid As Long
                ' A non-numeric CID leaves the label empty.
                If Long.TryParse(Request.QueryString("CID"), cid) Then
                    Dim gc As New ASClass.GetCatalog, dt As DataTable = gc.GetCatalogOne(cid)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        CatName.Text = dt.Rows(0).Item("Subject").ToString
                    End If
                End If
            Else
                CatName.Text = "首&nbsp;&nbsp;页"
            End If
        End If
        ' This also wraps an empty caption, giving a link with no text.
        If Url <> String.Empty Then
            CatName.Text = "<a href='" + Url + "' target='" + target + "'>" + CatName.Text + "</a>"
        End If
    End Sub

    Protected WithEvents CatName As System.Web.UI.WebControls.Label

End Class
