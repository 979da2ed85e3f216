''' <summary>
''' Writes the stored form content for the process model named by the PMID query string. Page_Load
''' fetches the row through Cls_ProcessModelFormInfo, decodes its Content bytes as GB2312 and writes
''' them into the uncached response. With tType "SH" it also emits a script that shows the parent
''' MailBiaoDan frame when there is content and hides it otherwise. Page_Load opens the shared
''' connection field, and Page_Unload closes it.
''' </summary>
Public Class ProcessMail_ProcessFileShow
    Inherits System.Web.UI.Page
    Private cnn As System.Data.SqlClient.SqlConnection

    Private Sub SetPageNoCache()
        Response.Buffer = True
        ' A past expiry plus the no-cache headers stop browsers and proxies from reusing a stale
        ' copy.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        SetPageNoCache()

        Dim cp As New ClsPub
        cnn = cp.cnQuatatix
        Dim dtInfo As Data.DataTable

        Dim objPro As New ZaltaTro.ClTo_P.Cls_ProcessModelFormInfo

        objPro.Operation = "Get"
        objPro.Description = ""
        objPro.PMID = Request.QueryString("PMID")
        dtInfo = objPro.ProcessModelFormInfo(cnn)

        ' Starts as an empty array, so a missing row or a null Content goes to the hide branch.
        Dim by(-1) As Byte
        If dtInfo.Rows.Count > 0 Then
            If Not IsDBNull(dtInfo.Rows(0).Item("Content")) Then
                by = CType(dtInfo.Rows(0).Item("Content"), Byte())
            End If
        End If
        ' Needs more than one byte, so a single-byte Content counts as empty.
        If by.Length > 1 Then
            If Request.QueryString("tType") = "SH" Then
                Response.Write("<script>window.parent.MailBiaoDan.frameElement.style.display=''</script>")
            End If

            Response.Write(Cstring(by))

        Else

            If Request.QueryString("tType") = "SH" Then
                Response.Write("<script>window.parent.MailBiaoDan.frameElement.style.display='none'</script>")
            End If

        End If

    End Sub

    Public Function Cstring(ByRef by() As Byte) As String
        If by.Length > 0 Then
            Dim es As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
            Dim cs() As Char = es.GetChars(by, 0, by.Length)
            Cstring = New String(cs)
        Else
            Cstring = ""
        End If
    End Function

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub
End Class
