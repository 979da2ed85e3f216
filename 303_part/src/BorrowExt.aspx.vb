Imports System.Data
Partial Class ProcessMail_BorrowExt
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The Cid query text is converted to Long for GetFileText, so a non-numeric value throws
        ' before any HTML is built. The returned string becomes raw inner HTML of the div, which
        ' is why each data value inserted below goes through HtmlEncode.
        PageDiv.InnerHtml = GetFileText(Request.QueryString("Cid"))


    End Sub
    ''' <summary>
    ''' Builds the whole page as one string. It appends a property table holding {Name}
    ''' placeholders, then up to two file lists, and only at the very end fills the placeholders
    ''' from the first catalog row.
    ''' </summary>
    Protected Function GetFileText(ByVal CID As Long) As String
        Dim objCatalog As New GARRAVEX.Catalog.CatalogBase
        ' Only row 0 of dt is used, and it is read at the end of the method, so a CID with no
        ' catalog row throws there after all lists are built.
        Dim dt As DataTable = objCatalog.GetCatalog(CID)
        Dim Content As String = String.Empty
        Content = Content + "【申请借阅文件属性】<hr>"
        Content = Content + "<table width='100%' border='0' cellspacing='0' cellpadding='0' style='font-size:12px;'>"
        Content = Content + "<tr>"
        ' The placeholders {ImgSrc}, {Subject}, {Tag}, {Author}, {FileDate}, {GDBH}, {GeogID} and
        ' {FilePath} are replaced by the Replace calls at the end of the method.
        Content = Content + "<td rowspan='10' style='width: 50px; height:50px;'>&nbsp;<img height='32' width='32' src='{ImgSrc}' /></td>"
        Content = Content + "<td colspan='3' style='height: 19pxword-wrap:break-word; white-space:normal;'>题名：{Subject}</td>"
        Content = Content + "</tr>"
        Content = Content + "<tr>"
        Content = Content + "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'>编号：{Tag} </span></td>"
        Content = Content + "</tr>"
        Content = Content + "<tr>"
        Content = Content + "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'>责任者：{Author} </span></td>"
        Content = Content + "</tr>"
        Content = Content + "<tr>"
        Content = Content + "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'>日期：{FileDate} </span></td>"
        Content = Content + "</tr>"
        Content = Content + "<tr>"
        Content = Content + "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'>归档编号：{GDBH} </span></td>"
        Content = Content + "</tr>"
        Content = Content + "<tr>"
        Content = Content + "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'>存放地点：{GeogID} </span></td>"
        Content = Content + "</tr>"
        Content = Content + "<tr>"
        Content = Content + "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'>路径：{FilePath} </span></td>"
        Content = Content + "</tr>"
        Content = Content + "</table>"
        Dim objmailsession As New GARRAVEX.ProcessMail.MailSession
        ' The MailId query value goes to GetTel and the result is wrapped in ArrayValue. Its
        ' "type" item decides whether the list of requested files is shown.
        Dim xml As New GARRAVEX.DbFun.ArrayValue(objmailsession.GetTel(Request.QueryString("MailId")))
        If xml.MyItem("type") = "BorrowConsent" Then ' 通知文件借阅人文件的途径
            Dim dt3 As DataTable = objCatalog.GetFile_List(CID)
            Content = Content + "<br>【申请借阅的文件清单】<hr>"
            Content = Content + "<table width='100%' border='0' cellspacing='0' cellpadding='0' style='font-size:12px;'>"
            For Each Row As DataRow In dt3.Rows
                ' gOType returns "_blank" or "_self" for this suffix. That result picks between a
                ' window.open link and a plain link.
                Dim gotype As String = gOType(Row("Suffix"))
                Content = Content + "<tr>"
                ' The icon path is HTML-encoded because it sits inside a quoted src attribute.
                Content = String.Concat(Content, "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'><img src='", Server.HtmlEncode(GetICO16(Row("Suffix"))), "' />")
                If gotype = "_blank" Then
                    ' ASP.NET query keys are case-insensitive, so "CID" here reads the same value
                    ' as "Cid". QueryValue percent-encodes each part, so a Sequence of "3&x"
                    ' becomes "3%26x" and cannot add parameters.
                    Content = Content + "<a href='#' onclick=window.open('../file/ReadFile.aspx?CID=" & QueryValue(Request.QueryString("CID")) & "&Sequence=" & QueryValue(Row("Sequence")) & "')> " & Server.HtmlEncode(Row("Subject").ToString()) & "</a></span></td>"
                Else
                    Content = Content + "<a href='../file/ReadFile.aspx?CID=" & QueryValue(Request.QueryString("CID")) & "&Sequence=" & QueryValue(Row("Sequence")) & "'> " & Server.HtmlEncode(Row("Subject").ToString()) & "</a></span></td>"
                End If
                Content = Content + "</tr>"

            Next
            Content = Content + "</table>"
        End If
        '通知文件借阅人
        Dim objmail As New GARRAVEX.ProcessMail.MailBase
        Dim objcreat As New GARRAVEX.ICO.GetCreat
        ' The attachment rows for this Cid and BatChID are fetched with a fixed third argument of
        ' 0. The approved-files section is written only when at least one row comes back.
        Dim dt2 As DataTable = objmail.GetMail_Attach(Request.QueryString("Cid"), Request.QueryString("BatChID"), 0)

        If dt2.Rows.Count > 0 Then
            Content = Content + "<br>【同意借阅文件】<hr>"
            Content = Content + "<table width='100%' border='0' cellspacing='0' cellpadding='0' style='font-size:12px;'>"
            For Each Row As DataRow In dt2.Rows
                Dim gotype As String = gOType(Row("Suffix"))
                Content = Content + "<tr>"
                Content = String.Concat(Content, "<td colspan='3' style='height: 25px;word-wrap:break-word; white-space:normal;'><span style='height:25px;'><img src='", Server.HtmlEncode(GetICO16(Row("Suffix"))), "' />")
                If gotype = "_blank" Then
                    ' Unlike the requested-file links, these links also carry the batch, for
                    ' example CID=5&BatchID=9&Sequence=2.
                    Content = Content + "<a href='#' onclick=window.open('../file/ReadFile.aspx?CID=" & QueryValue(Request.QueryString("CID")) & "&BatchID=" & QueryValue(Request.QueryString("BatChID")) & "&Sequence=" & QueryValue(Row("Sequence")) & "')> " & Server.HtmlEncode(Row("Subject").ToString()) & "</a></span></td>"
                Else
                    Content = Content + "<a href='../file/ReadFile.aspx?CID=" & QueryValue(Request.QueryString("CID")) & "&BatchID=" & QueryValue(Request.QueryString("BatChID")) & "&Sequence=" & QueryValue(Row("Sequence")) & "'> " & Server.HtmlEncode(Row("Subject").ToString()) & "</a></span></td>"
                End If
                Content = Content + "</tr>"

            Next
            Content = Content + "</table>"
        End If


        ' CType to String throws if Subject is DBNull. The fields below use ToString instead,
        ' which gives empty text for DBNull.
        Content = Content.Replace("{Subject}", Server.HtmlEncode(CType(dt.Rows(0)("Subject"), String)))
        Content = Content.Replace("{Tag}", Server.HtmlEncode(dt.Rows(0)("Tag").ToString))
        Content = Content.Replace("{Author}", Server.HtmlEncode(dt.Rows(0)("Author").ToString))
        ' The date is turned into text, parsed back with CDate and formatted by ToLongDateString
        ' under the current culture, so an empty date makes CDate throw.
        Content = Content.Replace("{FileDate}", Server.HtmlEncode(CDate(dt.Rows(0)("FileDate").ToString).ToLongDateString))

        Content = Content.Replace("{GDBH}", Server.HtmlEncode(dt.Rows(0)("GDBH").ToString))
        Content = Content.Replace("{GeogID}", Server.HtmlEncode(dt.Rows(0)("GeogID").ToString))
        ' The path comes from a separate GetPath call on the same CID, not from a column of dt.
        Content = Content.Replace("{FilePath}", Server.HtmlEncode(objCatalog.GetPath(CID)))
        Content = Content.Replace("{ImgSrc}", Server.HtmlEncode(GetICO(dt.Rows(0)("Suffix"))))
        Return Content
    End Function
    ''' <summary>
    ''' Returns empty text for Nothing or DBNull. Otherwise the value's text is escaped with
    ''' Uri.EscapeDataString, so "a b&amp;c" becomes "a%20b%26c".
    ''' </summary>
    Private Function QueryValue(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
        Return Uri.EscapeDataString(value.ToString())
    End Function
    ''' <summary>
    ''' Differs from GetICO16 only in the size argument: "32" gives the header image and "16" gives
    ''' the list icons.
    ''' </summary>
    Protected Function GetICO(ByVal Suffix As String) As String
        Dim objCreat As New GARRAVEX.ICO.GetCreat
        Return objCreat.GetSufImgPath(Suffix, 0, 0, 0, "", "32", False)
    End Function
    Public Function GetICO16(ByVal Suffix As String) As String
        Dim objCreat As New GARRAVEX.ICO.GetCreat
        Return objCreat.GetSufImgPath(Suffix, 0, 0, 0, "", "16", False)
    End Function
    Public Function gOType(ByVal suf As String) As String
        ' The extension list is split on "." with empty entries dropped. The suffix is lower-cased
        ' and its leading dots trimmed, so ".HTML" and "html" both match and return "_blank",
        ' while "pdf" returns "_self".
        If System.Array.IndexOf(".htm.html.gif.ico.mht.gd.sep.lst.bat.xml.png.vb.cs.xml.docx".Split(New Char() {"."c}, System.StringSplitOptions.RemoveEmptyEntries), suf.ToLower.TrimStart("."c)) > -1 Then
            Return "_blank"
        Else
            Return "_self"
        End If
    End Function
End Class
