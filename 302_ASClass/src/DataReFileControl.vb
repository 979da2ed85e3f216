Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Namespace ASClass
''' <summary>
''' 输出文件列表
''' </summary>
''' <remarks></remarks>
Public Class DataReFileControl
    ''' <summary>
    ''' Category ID taken from the CID attribute; it stays 0 when the attribute is missing or isn't
    ''' a number.
    ''' </summary>
    Private CID As Long
    ''' <summary>
    ''' Only files with these suffixes can have their content shown inline above the list.
    ''' </summary>
    Private ShowSuffix As String = ".htm.html.txt"
    Dim _oPage As Page
    Dim _Html_Control As HtmlControls.HtmlControl
    Dim _ControlClass As String
    Dim _ContentClass As String
    Dim _DownloadClass As String
    Dim _FileListItemTemplate As String
    Dim _FileListHeaderTemplate As String
    Dim _FileListFooterTemplate As String
    Dim _TitleTemplate As String
    Dim _BodyTemplate As String
    Dim _Id As String
    ''' <summary>
    ''' These field defaults are set before the constructor body runs, so a QuatatixSys-prefixed
    ''' SvName or DbName attribute is resolved against the DbConn server and database.
    ''' </summary>
    Dim _SvName As String = DbConn.SvName
    Dim _DbName As String = DbConn.DbName
    ''' <summary>
    ''' 输出文件列表的控件
    ''' </summary>
    ''' <param name="oPage">Page类</param>
    ''' <param name="Html_Control">Html_Controls</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef oPage As Page, ByVal Html_Control As HtmlControls.HtmlControl)
        _oPage = oPage
        _Html_Control = Html_Control
        ' SvName is resolved before DbName, so a QuatatixSys-prefixed DbName is looked up using
        ' the server already chosen.
        _SvName = GetAttributesString("SvName")
        _DbName = GetAttributesString("DbName")
        ' An empty value or "def", in any letter case, falls back to the DbConn default.
        If _SvName Is Nothing OrElse _SvName = String.Empty OrElse _SvName.ToLower = "def" Then _SvName = DbConn.SvName
        If _DbName Is Nothing OrElse _DbName = String.Empty OrElse _DbName.ToLower = "def" Then _DbName = DbConn.DbName
        Long.TryParse(GetAttributesString("CID"), CID)
        ' These attributes are read as they stand, without QueryString or QuatatixSys lookup, and
        ' are Nothing when absent.
        _ControlClass = _Html_Control.Attributes("ControlClass")
        _ContentClass = _Html_Control.Attributes("ContentClass")
        _DownloadClass = _Html_Control.Attributes("DownloadClass")
        _FileListItemTemplate = _Html_Control.Attributes("FileListItemTemplate")
        _FileListHeaderTemplate = _Html_Control.Attributes("FileListHeaderTemplate")
        _FileListFooterTemplate = _Html_Control.Attributes("FileListFooterTemplate")
        _TitleTemplate = _Html_Control.Attributes("TitleTemplate")
        _BodyTemplate = _Html_Control.Attributes("BodyTemplate")
        _Id = _Html_Control.Attributes("id")
    End Sub
    ''' <summary>
    ''' 获取控件的属性
    ''' </summary>
    ''' <param name="AttributesName">属性的名称</param>
    ''' <remarks></remarks>
    Private Function GetAttributesString(ByVal AttributesName As String) As String
        ' A missing attribute gives "", not Nothing.
        Dim Str As String = _Html_Control.Attributes(AttributesName)
        If Str Is Nothing Then Return ""
        ' IndexOf = 0 means the value starts with the prefix; e.g. "QueryString:cid" becomes
        ' Request.QueryString("cid").
        If Str.IndexOf("QueryString") = 0 Then
            Str = _oPage.Request.QueryString(Str.Replace("QueryString:", ""))
        ElseIf Str.IndexOf("QuatatixSys") = 0 Then
            ' Reads a system parameter from the database currently held in _SvName and _DbName.
            Dim s As New GetSysPara(_SvName, _DbName)
            Str = s.GetDbSysPara(Str.Replace("QuatatixSys:", ""))
        End If
        Return Str
    End Function
    ''' <summary>
    ''' 获取输出Control
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetHtmlControl() As HtmlControls.HtmlControl
        Dim Div_Main As New System.Web.UI.HtmlControls.HtmlGenericControl("Div")
        Dim Div_Con As New System.Web.UI.HtmlControls.HtmlGenericControl("Div")
        Dim Div_FileList As New System.Web.UI.HtmlControls.HtmlGenericControl("Div")
        Div_Main.Attributes.Add("class", _ControlClass)
        Div_Con.Attributes.Add("class", _ContentClass)
        Div_FileList.Attributes.Add("class", _DownloadClass)
        Dim GetFile As New GetFile(_SvName, _DbName)
        ' One row per file under the category, each with at least a Suffix column.
        Dim Dt As DataTable = GetFile.GetFileList(CID)
        For I As Integer = 0 To Dt.Rows.Count - 1
            ' Only the first row can be shown inline. ShowSuffix becomes " .htm .html .txt", which
            ' splits into "", ".htm", ".html" and ".txt". An index above 0 therefore means a real
            ' suffix matched, and a blank suffix, at index 0, is excluded. A BodyTemplate is also
            ' required.
            If I = 0 AndAlso Array.IndexOf(ShowSuffix.Replace(".", " .").Split(" "c), Dt.Rows(0)("Suffix").ToString.ToLower) > 0 AndAlso _BodyTemplate <> "" Then
                Dim Dt1 As DataTable = GetFile.GetFileContent(CID, 0)
                ' When the stored content is null, nothing is output for the first row.
                If Not IsDBNull(Dt1.Rows(0)("ConTent")) Then
                    Div_Con.InnerHtml += ItemTemplateString(Dt.DefaultView(0), _TitleTemplate)
                    Dim tC As [Byte]() = CType(Dt1.Rows(0)("Content"), [Byte]())
                    ' The content bytes are always decoded as GB2312, whatever the file type.
                    Dim enc As Encoding = System.Text.Encoding.GetEncoding("gb2312")
                    Dim s As String = enc.GetString(tC)
                    ' Plain text is HTML-escaped and its CR/LF line breaks become <br>. .htm and
                    ' .html content is inserted as markup.
                    If Dt.Rows(0)("suffix").ToString.ToLower = ".txt" Then s = System.Web.HttpUtility.HtmlEncode(s).Replace(vbNewLine, "<br>")
                    ' {Content} is replaced after the column placeholders, so file text is never
                    ' scanned for column names.
                    Div_Con.InnerHtml += ItemTemplateString(Dt.DefaultView(0), _BodyTemplate).Replace("{Content}", s)
                    ' The inline file still gets its entry in the download list.
                    Div_FileList.InnerHtml += ItemTemplateString(Dt.DefaultView(I), _FileListItemTemplate)
                End If
            Else
                Div_FileList.InnerHtml += ItemTemplateString(Dt.DefaultView(I), _FileListItemTemplate)
            End If
        Next
        ' The header and footer wrap the items even when there are no items.
        Div_FileList.InnerHtml = _FileListHeaderTemplate & Div_FileList.InnerHtml & _FileListFooterTemplate
        ' Each inner div is attached only if it ended up with some markup.
        If Div_Con.InnerHtml <> "" Then Div_Main.Controls.Add(Div_Con)
        If Div_FileList.InnerHtml <> "" Then Div_Main.Controls.Add(Div_FileList)
        Return Div_Main
    End Function
    ''' <summary>
    ''' Fills a template from one row. Each {ColumnName} is replaced by the HTML-encoded value, and
    ''' then the icon, CID, SvName and DbName placeholders are replaced. The row must have a Suffix
    ''' column.
    ''' </summary>
    Function ItemTemplateString(ByVal Rv As DataRowView, ByVal ItemTemplate As String) As String
        For Each mColumn As DataColumn In Rv.DataView.Table.Columns
            Dim cName As String = mColumn.ColumnName
            Dim vl As String = Rv(cName).ToString
            ' Non-null dates are shortened to yyyy-MM-dd, for example 2023-05-01 14:30 becomes
            ' "2023-05-01".
            If mColumn.DataType Is System.Type.GetType("System.DateTime") AndAlso Not IsDBNull(Rv(cName)) Then vl = CDate(Rv(cName)).ToString("yyyy-MM-dd")
            ' A non-null Size column is shown in readable units through SizeToString.
            If cName = "Size" AndAlso Not IsDBNull(Rv(cName)) Then vl = SizeToString(Rv(cName))
            ItemTemplate = ItemTemplate.Replace("{" & cName & "}", System.Web.HttpUtility.HtmlEncode(vl))
        Next
        Dim GetIco As New GARRAVEX.ICO.GetCreat
        ' Icon paths are requested only when the template uses them, in 32 or 16 pixel size by
        ' suffix.
        If ItemTemplate.IndexOf("{ImgPath32}") > -1 Then ItemTemplate = ItemTemplate.Replace("{ImgPath32}", GetIco.GetSufImgPath(Rv("Suffix"), 0, 0, 0, "", "32", False))
        If ItemTemplate.IndexOf("{ImgPath16}") > -1 Then ItemTemplate = ItemTemplate.Replace("{ImgPath16}", GetIco.GetSufImgPath(Rv("Suffix"), 0, 0, 0, "", "16", False))
        ' CID is numeric, so it is inserted without encoding.
        ItemTemplate = ItemTemplate.Replace("{CID}", CID)
        ItemTemplate = ItemTemplate.Replace("{SvName}", System.Web.HttpUtility.HtmlEncode(_SvName))
        ItemTemplate = ItemTemplate.Replace("{DbName}", System.Web.HttpUtility.HtmlEncode(_DbName))
        Return ItemTemplate
    End Function
    ''' <summary>
    ''' 将文件大小转换成下载列表上显示的技术算法可以参考
    ''' </summary>
    ''' <param name="Size">文件大小</param>
    ''' <remarks></remarks>
    Public Function SizeToString(ByVal Size As Double) As String
        ' For example, 500 gives "500 Byte", 1536 gives "1.50 KB" and 3145728 gives "3.00 MB".
        If Size < 1024 Then
            Return Size.ToString() + " Byte"
        ElseIf Size < 1048576 Then
            Size = Size / 1024
            Return Size.ToString("0.00") + " KB"
        Else
            Size = Size / 1048576
            Return Size.ToString("0.00") + " MB"
        End If
    End Function
End Class
End Namespace
