' Serves an "add file" dialog for the category named by the CID query value. Page_Load gets a
' connection from ClsPub into cnn, fills the suffix list from the filetemplates table with ".txt"
' preselected, and shows the category path. Submitting returns parent, suffix and date to the
' opener through window.returnValue, while the two link handlers redirect elsewhere carrying CID.
' Every handler shares cnn, which Page_Unload closes.
Imports ZaltaTro

Partial Class File_mireMexAddFile
    Inherits System.Web.UI.Page

    Private clPub As New ClsPub        '公共类，存放系统参数，三层数据库操作等
    Dim cnn As SqlClient.SqlConnection

    Private Sub SetPageNoCache() '使页面不缓存

        Response.Buffer = True
        ' A past absolute expiry plus the no-cache headers make the browser refetch the dialog
        ' instead of showing a stale copy.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        SetPageNoCache()
        ' This runs on every request, postbacks included, so the click handlers can use cnn, but
        ' the login redirect is only checked on first load.
        cnn = clPub.cnQuatatix
        If Not Page.IsPostBack Then
            If cnn Is Nothing Then
                Response.Redirect("login1.aspx")
            End If

            FileDate.Value = Now.ToShortDateString

            Suffix.DataSource = ClToMod.ConnectToTable("filetemplates", cnn)
            Suffix.DataTextField = "Suffix"
            Suffix.DataValueField = "Suffix"
            Suffix.DataBind()
            Suffix.SelectedValue = ".txt"


            Dim obj As New ClTo_G.Cls_GetAllPath
            obj.CID = Request.QueryString("CID")
            TdPath.InnerHtml = "路径：&nbsp;&nbsp;" & obj.GetAllPath(cnn)
            HL_HTML.Attributes.Add("Onclick", "javascript:rushwin(800,650);")


            LAddMoreFile.Attributes.Add("onclick", "javascript:rushwin(850,650)")
        End If


    End Sub

    Private Sub butSubmit_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSubmit.ServerClick
        ' The CID query value must convert to Long, or the implicit conversion throws before
        ' anything is written.
        Dim Pid As Long = Request.QueryString("CID")
        Dim str As String
        str = "'" & JsStringContent(0 & "&IsTl=3&PID=" & Pid & "&Suf=" & Suffix.SelectedValue & "&Date=" & FileDate.Value) & "'"
        Response.Write("<Script>window.returnValue=" & str & ";window.close()</Script>")

        ' Ending here keeps the page markup from following the script.
        Response.End()
    End Sub

    Private Shared Function JsStringContent(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            Dim code As Integer = AscW(c)
            If code < 32 OrElse code = &H2028 OrElse code = &H2029 OrElse c = "\"c OrElse c = "'"c OrElse c = """"c OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub

    Private Sub LAddMoreFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LAddMoreFile.Click
        '分类类
        Dim dt As DataTable
        Dim ObjOpenCategory As New ClTo_O.Cls_OpenCategory
        Dim GetCatalog As New ClTo_G.Cls_GetCatalog
        Dim tier_sequence As Integer, RootCID As Integer
        cnn = clPub.cnQuatatix
        ObjOpenCategory.CID = Request.QueryString("CID")
        ObjOpenCategory.XML = -888
        ObjOpenCategory.StrOrder = "Tier_Sequence Desc"
        RootCID = 0
        tier_sequence = 0
        '----找出根节点 ----
        dt = ObjOpenCategory.OpenCategory(cnn)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                RootCID = dt.Rows(0).Item("ID")
            End If
        End If
        If RootCID <> 0 Then
            GetCatalog.CID = RootCID
            dt = GetCatalog.GetCatalog(cnn)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    tier_sequence = dt.Rows(0).Item("Tier_Sequence")
                End If
            End If
        End If


        ' PID gets the same CID, so the entry page adds under the current category.
        Response.Redirect("archiveEnter.aspx?SV=" & ClsPub.SV & "&DB=" & ClsPub.DB & "&CID=" & Request.QueryString("CID") & "&PID=" & Request.QueryString("CID") & "&XType=addfile&maxTier=" & tier_sequence)

    End Sub

    Protected Sub HL_HTML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HL_HTML.Click
        Dim str As String
        ' The URL reuses the server and database of the connection set in Page_Load.
        str = "mireMexHtmlNewFile.aspx?SV=" & cnn.DataSource & "&DB=" & cnn.Database & "&ID=" & Request.QueryString("CID") & ""
        Response.Redirect(str)
    End Sub

End Class
