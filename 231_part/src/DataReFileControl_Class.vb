Imports GARRAVEX.ICO
Imports System.Data

Public Class DataReFileControl_Class
    Public CID As Long
    Public ShowSuffix As String = ".htm.html.txt"

    Public _oPage As Web.UI.Page
    Public _ControlClass As String = ""
    Public _ContentClass As String = ""
    Public _DownloadClass As String = ""
    Public _FileListItemTemplate As String = ""
    Public _FileListHeaderTemplate As String = ""
    Public _FileListFooterTemplate As String = ""
    Public _TitleTemplate As String = ""
    Public _BodyTemplate As String = ""
    Private _SvName As String = ASClass.DbConn.SvName
    Private _DbName As String = ASClass.DbConn.DbName

    Public Sub New(ByRef oPage As Web.UI.Page)
        _oPage = oPage
    End Sub

    Public Function GetHtmlControl() As Web.UI.HtmlControls.HtmlControl
        Dim PHcon As New Web.UI.HtmlControls.HtmlGenericControl("Div")
        Dim pContent As New Web.UI.HtmlControls.HtmlGenericControl("Div")
        Dim pDownload As New Web.UI.HtmlControls.HtmlGenericControl("Div")

        PHcon.Attributes.Add("class", _ControlClass)
        pContent.Attributes.Add("class", _ContentClass)
        pDownload.Attributes.Add("class", _DownloadClass)

        Dim GF As New ASClass.GetFile(_SvName, _DbName)
        Dim DT As DataTable = GF.GetFileList(CID)
        For I As Integer = 0 To DT.Rows.Count - 1
            ' Only the first row can be shown inline, and only when its suffix starts with "." and
            ' the body template is set. Appending "." to both sides makes the lookup match whole
            ' suffixes: ".TXT" becomes ".txt.", which is found in ".htm.html.txt.", while ".ht."
            ' is not. Rows that are not inlined go to the download list.
            If I = 0 AndAlso DT.Rows(0)("Suffix").ToString.StartsWith(".") AndAlso (ShowSuffix & ".").IndexOf(DT.Rows(0)("Suffix").ToString.ToLower & ".") > -1 AndAlso _BodyTemplate <> "" Then
                Dim DT_File As DataTable = GF.GetFileContent(CID, 0)
                ' If the content is null, the first row appears neither inline nor in the download
                ' list.
                If Not IsDBNull(DT_File.Rows(0)("ConTent")) Then
                    pContent.InnerHtml &= ItemTemplateString(DT.DefaultView(0), _TitleTemplate)
                    Dim Bv As Byte() = DT_File.Rows(0)("Content")
                    ' The bytes are decoded as gb2312 whatever the file's own encoding is.
                    Dim Coding As Text.Encoding = Text.Encoding.GetEncoding("gb2312")
                    Dim SCo As String = Coding.GetString(Bv)
                    ' Only .txt content is HTML-encoded and has CRLF turned into <br>. .htm and
                    ' .html content is inserted as raw markup.
                    If DT.Rows(0)("suffix").ToString.ToLower = ".txt" Then SCo = Web.HttpUtility.HtmlEncode(SCo).Replace(vbCrLf, "<br>")

                    ' Row placeholders are filled first and {Content} last, so the file text
                    ' itself is not scanned for column placeholders.
                    pContent.InnerHtml &= ItemTemplateString(DT.DefaultView(0), _BodyTemplate).Replace("{Content}", SCo)
                End If
            Else
                pDownload.InnerHtml &= ItemTemplateString(DT.DefaultView(I), _FileListItemTemplate)
            End If
        Next
        ' Header and footer are added even when no rows were listed. With a non-empty header, the
        ' download div is therefore always attached.
        pDownload.InnerHtml = _FileListHeaderTemplate & pDownload.InnerHtml & _FileListFooterTemplate

        If pContent.InnerHtml <> "" Then
            PHcon.Controls.Add(pContent)
        End If
        If pDownload.InnerHtml <> "" Then
            PHcon.Controls.Add(pDownload)
        End If

        Return PHcon
    End Function

    ''' <summary>
    ''' Replaces each {ColumnName} in the template with that column's HTML-encoded value for the
    ''' row. DateTime values are written as yyyy-MM-dd and the Size column is formatted by
    ''' SizeToString. Icon paths and the server and database names are inserted afterwards without
    ''' encoding.
    ''' </summary>
    Public Function ItemTemplateString(ByVal Rv As DataRowView, ByVal ItemTemplate As String) As String
        Dim Val As String
        For Each DC As DataColumn In Rv.DataView.Table.Columns
            Val = Rv(DC.ColumnName).ToString
            If DC.DataType Is System.Type.GetType("System.DateTime") AndAlso Not IsDBNull(Rv(DC.ColumnName)) Then
                Val = CDate(Rv(DC.ColumnName)).ToString("yyyy-MM-dd")
            End If
            If DC.ColumnName = "Size" AndAlso Not IsDBNull(Rv(DC.ColumnName)) Then
                Val = SizeToString(CDbl(Rv(DC.ColumnName)))
            End If
            ItemTemplate = ItemTemplate.Replace("{" & DC.ColumnName & "}", Web.HttpUtility.HtmlEncode(Val))
        Next

        Dim C As New GARRAVEX.ICO.GetCreat
        ' The icon lookup runs only when its placeholder appears, and it is keyed on the row's
        ' Suffix.
        If ItemTemplate.IndexOf("{ImgPath32}") > -1 Then
            ItemTemplate = ItemTemplate.Replace("{ImgPath32}", C.GetSufImgPath(CStr(Rv("Suffix")), 0, 0, 0, "", "32", False))
        End If
        If ItemTemplate.IndexOf("{ImgPath16}") > -1 Then
            ItemTemplate = ItemTemplate.Replace("{ImgPath16}", C.GetSufImgPath(CStr(Rv("Suffix")), 0, 0, 0, "", "16", False))
        End If

        ItemTemplate = ItemTemplate.Replace("{SvName}", _SvName)
        ItemTemplate = ItemTemplate.Replace("{DbName}", _DbName)

        Return ItemTemplate
    End Function

    ''' <summary>
    ''' Uses 1024-based units: 500 gives "500 Byte", 1536 gives "1.50 KB", and 1048576 gives "1.00
    ''' MB".
    ''' </summary>
    Public Function SizeToString(ByVal Size As Double) As String
        If Size < 1024 Then
            Return Size.ToString() & " Byte"
        ElseIf Size < 1048576 Then
            Size = Size / 1024
            Return Size.ToString("0.00") & " KB"
        Else
            Size = Size / 1048576
            Return Size.ToString("0.00") & " MB"
        End If
    End Function

End Class
