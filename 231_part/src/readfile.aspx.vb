Imports System.Web.UI.HtmlControls

Partial Class Web_Control_ReadFile
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim cidValue As Long
        ' A CID that does not parse as Long ends the request with status 400, and nothing is
        ' rendered.
        If Not Long.TryParse(Request.QueryString("CID"), cidValue) Then
            Response.StatusCode = 400
            Return
        End If
        Dim FL As New DataReFileControl_Class(Me)
        FL.CID = cidValue
        FL._ContentClass = "data"
        FL._DownloadClass = "soft_down"

        ' {Subject}, {Sequence}, {FileDate}, {Size} and {CID} come from the file list columns, and
        ' {SvName}/{DbName} from the control. The download link passes these values on in its
        ' query string.
        FL._FileListItemTemplate = "<li><img class='FileIco' src='{ImgPath32}' /><div>名称:  <b class='cBlue'>{Subject}</b></div>" & _
            "<div><span class='right'><a href='Download.aspx?CID={CID}&Sequence={Sequence}&sv={SvName}&db={DbName}' class='cBlue'>点击下载</a></span>" & _
            "大小: {Size}  更新时间: {FileDate}</div></li>"
        FL._FileListHeaderTemplate = "<ol>"
        FL._FileListFooterTemplate = "</ol>"
        ' The first previewable file is shown as bare content, because no title template is set.
        FL._BodyTemplate = "{Content}"

        pagediv.Controls.Add(FL.GetHtmlControl())

    End Sub
End Class
