Imports GARRAVEX
Imports ZaltaTro
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASClass
''' <summary>
''' Renders the files of one catalog as HTML. All settings come from attributes on the given
''' control. GetHtmlControl builds a wrapper div holding a content div and a download-list div, each
''' filled through ItemTemplateString.
''' </summary>
Public Class DataReFileControl

    Private _oPage As System.Web.UI.Page
    Private _Html_Control As System.Web.UI.HtmlControls.HtmlControl
    Private _ControlClass, _ContentClass, _DownloadClass As String
    Private _FileListItemTemplate, _FileListHeaderTemplate, _FileListFooterTemplate, _TitleTemplate, _BodyTemplate As String
    Private _SvName, _DbName As String

    Private CID As Long
    Private ShowSuffix As String = ".htm.html.txt"
    Public Sub New(ByRef oPage As System.Web.UI.Page, ByVal Html_Control As System.Web.UI.HtmlControls.HtmlControl)
        Me._oPage = oPage
        Me._Html_Control = Html_Control
        ' CID stays 0 when the attribute is missing or not a number, because TryParse leaves 0 on
        ' failure.
        Long.TryParse(GetAttributesString("CID"), CID)
        Me._ControlClass = Me._Html_Control.Attributes.Item("ControlClass")
        Me._ContentClass = Me._Html_Control.Attributes.Item("ContentClass")
        Me._DownloadClass = Me._Html_Control.Attributes.Item("DownloadClass")
        Me._FileListItemTemplate = Me._Html_Control.Attributes.Item("FileListItemTemplate")
        Me._FileListHeaderTemplate = Me._Html_Control.Attributes.Item("FileListHeaderTemplate")
        Me._FileListFooterTemplate = Me._Html_Control.Attributes.Item("FileListFooterTemplate")
        Me._TitleTemplate = Me._Html_Control.Attributes.Item("TitleTemplate")
        Me._BodyTemplate = Me._Html_Control.Attributes.Item("BodyTemplate")
        Me._SvName = GetAttributesString("SvName")
        Me._DbName = GetAttributesString("DbName")
        ' A missing, empty or "def" value (in any case) falls back to DbConn's names. Nothing
        ' arrives here when a QueryString key is absent.
        If Me._SvName Is Nothing OrElse _
         Me._SvName = String.Empty OrElse _
         Me._SvName.ToLower = "def" Then
            Me._SvName = DbConn.SvName
        End If
        If Me._DbName Is Nothing OrElse _
         Me._DbName = String.Empty OrElse _
         Me._DbName.ToLower = "def" Then
            Me._DbName = DbConn.DbName
        End If

    End Sub
    ''' <summary>
    ''' A missing attribute returns "". A value that starts with "QueryString" is read from the
    ''' request instead, so "QueryString:cid" returns Request.QueryString("cid"), which is Nothing
    ''' when that key is absent.
    ''' </summary>
    Private Function GetAttributesString(ByVal AttributesName As String) As String
        Dim GetAttributes As String = Me._Html_Control.Attributes.Item(AttributesName)
        If GetAttributes Is Nothing Then
            Return ""
        End If
        If GetAttributes.IndexOf("QueryString") = 0 Then
            GetAttributes = Me._oPage.Request.QueryString(GetAttributes.Replace("QueryString:", ""))
        End If
        Return GetAttributes
    End Function
    Public Function GetHtmlControl() As System.Web.UI.HtmlControls.HtmlControl
        Dim dtShowFile As DataTable
        Dim Html_Control As New HtmlGenericControl("Div")
        ' In VB, As New with several names creates a separate instance for each name, so the
        ' content and download divs are distinct objects.
        Dim Html_Control1, Html_Control2 As New HtmlGenericControl("Div")

        Html_Control.Attributes.Add("class", Me._ControlClass)
        Html_Control1.Attributes.Add("class", Me._ContentClass)
        Html_Control2.Attributes.Add("class", Me._DownloadClass)


        Dim _FileList As New GetFile(Me._SvName, Me._DbName)
        ' One row per file in the catalog. Only the first row can become the inline body.
        dtShowFile = _FileList.GetFileList(CID)

        For i As Int32 = 0 To dtShowFile.Rows.Count - 1
            If (i = 0) Then
                ' The first file is shown inline only when its suffix is one of the listed text
                ' types and a BodyTemplate is set. Otherwise it joins the download list. If it
                ' qualifies but its stored content is null, it appears in neither place.
                If Array.IndexOf(ShowSuffix.Replace(".", " .").Split(" "c), dtShowFile.Rows.Item(0).Item("Suffix").ToString.ToLower) > 0 AndAlso _BodyTemplate <> "" Then
                    Dim dtShowContent As DataTable
                    ' Index 0 reads the stored bytes of the catalog's first file, which are
                    ' decoded as GB2312 to match how AddFile stores text.
                    dtShowContent = _FileList.GetFileContent(CID, 0)
                    If IsDBNull(dtShowContent.Rows.Item(0).Item("ConTent")) = False Then
                        Html_Control1.InnerHtml += ItemTemplateString(dtShowFile.DefaultView(0), _TitleTemplate)
                        Dim objFile() As Byte = CType(dtShowContent.Rows.Item(0).Item("Content"), Byte())
                        Dim StrBody As Text.Encoding = Text.Encoding.GetEncoding("gb2312")
                        Dim BodyStr As String = StrBody.GetString(objFile)
                        If dtShowFile.Rows.Item(0).Item("suffix").ToString.ToLower = ".txt" Then
                            ' Plain text is HTML-encoded and its CR LF breaks become <br>. For
                            ' example, "a<b", a new line, then "c" renders as "a&lt;b<br>c". HTML
                            ' bodies are inserted without encoding.
                            BodyStr = System.Web.HttpUtility.HtmlEncode(BodyStr).Replace(vbNewLine, "<br>")
                        End If
                        ' {Content} is replaced after ItemTemplateString has run, so column values
                        ' are encoded but the body is not.
                        Html_Control1.InnerHtml += ItemTemplateString(dtShowFile.DefaultView(0), _BodyTemplate).Replace("{Content}", BodyStr)
                    End If
                Else
                    Html_Control2.InnerHtml += ItemTemplateString(dtShowFile.DefaultView(i), _FileListItemTemplate)
                End If
            Else
                Html_Control2.InnerHtml += ItemTemplateString(dtShowFile.DefaultView(i), _FileListItemTemplate)
            End If


        Next
        ' The header and footer wrap the list even when no item was added, so the download div
        ' appears whenever either template is non-empty.
        Html_Control2.InnerHtml = Me._FileListHeaderTemplate + Html_Control2.InnerHtml + _FileListFooterTemplate
        If Html_Control1.InnerHtml <> "" Then
            Html_Control.Controls.Add(Html_Control1)
        End If
        If Html_Control2.InnerHtml <> "" Then
            Html_Control.Controls.Add(Html_Control2)
        End If
        Return Html_Control
    End Function

    ''' <summary>
    ''' Replaces each {ColumnName} with the row's HTML-encoded value, formatting DateTime columns as
    ''' yyyy-MM-dd and Size through SizeToString. It then fills {ImgPath32} and {ImgPath16} with
    ''' icon paths for the row's Suffix, and {SvName} and {DbName} with the resolved names.
    ''' Placeholders that match no column stay as written.
    ''' </summary>
    Public Function ItemTemplateString(ByVal Rv As DataRowView, ByVal ItemTemplate As String) As String
        Dim dc As DataColumn
        Dim Value As String
        For Each dc In Rv.DataView.Table.Columns
            Value = Rv.Item(dc.ColumnName).ToString()
            If dc.DataType Is System.Type.GetType("System.DateTime") AndAlso IsDBNull(Rv.Item(dc.ColumnName)) = False Then
                Value = CType(Rv.Item(dc.ColumnName), DateTime).ToString("yyyy-MM-dd")
            End If
            If dc.ColumnName = "Size" AndAlso IsDBNull(Rv.Item(dc.ColumnName)) = False Then
                Value = SizeToString(CType(Rv.Item(dc.ColumnName), Double))
            End If
            ItemTemplate = ItemTemplate.Replace("{" & dc.ColumnName & "}", System.Web.HttpUtility.HtmlEncode(Value))
        Next
        Dim _GetCreat As New GARRAVEX.ICO.GetCreat
        If ItemTemplate.IndexOf("{ImgPath32}") > -1 Then
            ItemTemplate = ItemTemplate.Replace("{ImgPath32}", _GetCreat.GetSufImgPath(CType(Rv.Item("Suffix"), String), 0, 0, 0, "", "32", False))
        End If
        If ItemTemplate.IndexOf("{ImgPath16}") > -1 Then
            ItemTemplate = ItemTemplate.Replace("{ImgPath16}", _GetCreat.GetSufImgPath(CType(Rv.Item("Suffix"), String), 0, 0, 0, "", "16", False))
        End If

        ItemTemplate = ItemTemplate.Replace("{SvName}", System.Web.HttpUtility.HtmlEncode(Me._SvName))
        ItemTemplate = ItemTemplate.Replace("{DbName}", System.Web.HttpUtility.HtmlEncode(Me._DbName))
        Return ItemTemplate
    End Function

    ''' <summary>
    ''' Sizes below 1024 are printed unchanged, for example "500 Byte". Below 1024×1024 they are
    ''' shown in KB with two decimals, so 1536 gives "1.50 KB". Anything larger is shown in MB, so
    ''' 3145728 gives "3.00 MB".
    ''' </summary>
    Function SizeToString(ByVal Size As Double) As String
        If Size < 1024 Then
            Return Size.ToString & " Byte"
        ElseIf Size < 1024 * 1024 Then
            Size /= 1024
            Return Size.ToString("0.00") & " KB"
        Else
            Size /= 1024 * 1024
            Return Size.ToString("0.00") & " MB"
        End If
    End Function

End Class
End Namespace
