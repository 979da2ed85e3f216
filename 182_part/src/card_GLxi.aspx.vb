Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTroWeb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Property_Card_GLXi
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Filled from the CID query-string value by implicit conversion, so a value that is not
    ''' numeric throws at that assignment.
    ''' </summary>
    Private CID As Long
    Dim clPub As New ClsPub
    '公共SQL连接
    Dim cnn As SqlConnection
    Dim iGARRAVEX As New GARRAVEX.ICO.GetCreat


    ''' <summary>
    ''' Sets an expiry one second in the past and adds both no-cache headers so that browsers and
    ''' proxies fetch the page again instead of reusing a cached copy.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' An absent CID converts to 0, and the page then renders an empty table.
        CID = Request.QueryString("CID")
        If CID = 0 Then
            Exit Sub
        End If
        ' The connection is kept in a field so that Page_Unload can close it once the page has
        ' rendered.
        cnn = clPub.cnQuatatix
        Dim GLLinker As New ZaltaTro.ClTo_G.Cls_GetRelaInfo

        GLLinker.CID = CID
        ' Each row of the returned table becomes one two-cell row in TabGL.
        Dim FileDT As DataTable = GLLinker.GetRelaInfo(cnn)
        Dim i As Int16
        For i = 0 To FileDT.Rows.Count - 1
            With FileDT.Rows(i)
                Dim tr As New TableRow
                Dim td As New TableCell
                ' The file cell and the date cell split the row 70% to 30%.
                td.Width = New Unit("70%")
                Dim FileImg As New HtmlImage
                With FileImg
                    .Height = 14
                    .Width = 14
                    ' The icon is looked up by the file's Suffix at size 16, then drawn at 14 by
                    ' 14 pixels.
                    .Src = iGARRAVEX.GetSufImgPath(FileDT.Rows(i)("Suffix"), 0, 0, 0, 0, 16, False)
                End With
                td.Controls.Add(FileImg)

                Dim FileLink As New HtmlAnchor
                With FileLink
                    .InnerText = FileDT.Rows(i)("Subject") & FileDT.Rows(i)("Suffix")
                    .Style.Add("color", "black")
                    ' Relies on the window being opened with an object that has an openfile method
                    ' as its dialog arguments. The server, database, ID and suffix are all passed
                    ' through JsString.
                    .Attributes.Add("onclick", "dialogArguments.openfile('" & JsString(cnn.DataSource) & "','" & JsString(cnn.Database) & "','" & JsString(FileDT.Rows(i)("ID")) & "|" & 0 & "','" & JsString(FileDT.Rows(i)("Suffix").ToString.ToLower) & "',window)")
                    ' The empty href makes the anchor render as a link, while the onclick handler
                    ' does the actual opening.
                    .HRef = ""
                    .Style.Add("CURSOR", "hand")
                End With

                td.Controls.Add(FileLink)
                tr.Controls.Add(td)
                td = New TableCell
                td.Width = New Unit("30%")
                ' The second cell shows the FileDate column as text.
                td.Text = .Item("FileDate")
                tr.Controls.Add(td)
                TabGL.Controls.Add(tr)
            End With
        Next

    End Sub

    Private Shared Function JsString(ByVal value As Object) As String
        Dim s As String = Convert.ToString(value)
        Dim sb As New System.Text.StringBuilder(s.Length)
        For Each c As Char In s
            If Char.IsLetterOrDigit(c) OrElse c = "."c OrElse c = "_"c OrElse c = "-"c OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' When Load exits early on CID 0, cnn is never set, so it is checked before closing.
        If Not (cnn Is Nothing) Then
            cnn.Close()
        End If

    End Sub
End Class
