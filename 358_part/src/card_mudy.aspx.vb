' Builds a page for one catalog entry, chosen by the CID in the query string. On the first request
' it turns off caching and loads the entry's row through ClsPub. It shows the entry's full path
' and checks the radio button that matches the entry's suffix. It then adds an iframe to
' Card_MuFr.aspx, passing the CID, the kind and the checked button.
Imports System.Data

Partial Class Property_Card_MuDy
    Inherits System.Web.UI.Page

    '设置不缓存
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SetPageNoCache()

        ' Setup runs only on the first request, not on postbacks.
        If Page.IsPostBack = False Then

            Dim SDC As New ClsPub
            Dim cn As System.Data.SqlClient.SqlConnection
            Dim Dt As System.Data.DataTable
            cn = SDC.cnQuatatix
            Try
            Dim CID As Long
            '得到CID
            CID = Request.QueryString("CID")
            ' The CID read above is converted to Long; a non-numeric value throws, but the Finally
            ' still closes the connection.
            SDC.Gca.CID = CID
            '根据CID得到目录信息
            Dt = SDC.Gca.GetCatalog(cn)

            If Not Dt Is Nothing Then

                Dim KD As Long, SX As String
                Dim obj As ZaltaTro.ClTo_G.Cls_GetAllPath

                ' Only the first row is read: Kind goes into the iframe URL and Suffix picks the
                ' radio button.
                KD = Dt.Rows(0).Item("Kind")
                SX = Dt.Rows(0).Item("Suffix")
                obj = New ZaltaTro.ClTo_G.Cls_GetAllPath
                obj.CID = CID

                Me.tdPath.InnerText = obj.GetAllPath(cn)

                Dim Rb As System.Web.UI.WebControls.RadioButton
                Select Case SX
                    Case "#Archive"
                        Rb = Rb_Archive
                    Case "#Folder"
                        Rb = Rb_folder
                    Case Else
                        ' Examples: "#Report" checks Rb_catelog, and ".doc" checks Rb_file.
                        If SX.IndexOf("#"c) = 0 Then
                            Rb = Rb_catelog
                        Else
                            Rb = Rb_file
                        End If
                End Select

                Rb.Checked = True
                Labwhich.Text = Rb.Text

                Dim Dv As System.Web.UI.HtmlControls.HtmlGenericControl

                Dv = New System.Web.UI.HtmlControls.HtmlGenericControl("IFRAME")
                With Dv
                    .Attributes.Add("id", "iframeDy")
                    .Attributes.Add("frameborder", "no")
                    ' CID=5, Kind=2 and Rb_file give Card_MuFr.aspx?CID=5&Kind=2&tType=Rb_file.
                    .Attributes.Add("Src", "Card_MuFr.aspx?CID=" & CID & "&Kind=" & KD & "&tType=" & Rb.ID)
                    .Attributes.Add("scrolling", "no")
                    .Style.Value = "WIDTH: 100%; HEIGHT: 364px"

                End With

                TD1.Controls.Add(Dv)

            End If

            Finally
            '关闭对象
            cn.Close()
            End Try
            '增加事件
            Rb_file.Attributes.Add("onclick", "javascript:rbclick(this)")
            ' These handlers, like Rb_file's, sit outside the Try, so all four buttons get them
            ' even when no table comes back.
            Rb_Archive.Attributes.Add("onclick", "javascript:rbclick(this)")
            Rb_folder.Attributes.Add("onclick", "javascript:rbclick(this)")
            Rb_catelog.Attributes.Add("onclick", "javascript:rbclick(this)")


        End If


    End Sub

End Class
