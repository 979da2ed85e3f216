Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class HtmlEdit_EditControl
    Inherits System.Web.UI.UserControl

    Protected _ControlHeight As Integer = 300

    ''' <summary>
    ''' These paths are app-relative; ReadXMLConfig maps them to disk with Server.MapPath, and a
    ''' missing file just gives no list.
    ''' </summary>
    Protected Usualphrase_Config As String = "~/HtmlEdit/Usualphrase.config"
    Protected portrait_Config As String = "~/HtmlEdit/Portrait.config"


    Public WriteOnly Property ControlHeight() As Integer
        Set(ByVal value As Integer)
            ' The setter stores the value less 33, so setting 400 leaves _ControlHeight at 367; if
            ' it is never set, the field keeps its default of 300 as it is.
            _ControlHeight = value - 33
        End Set
    End Property

    '是否有头像按钮
    Public WriteOnly Property Button_Portrait() As Boolean
        Set(ByVal value As Boolean)
            ' Each Button_ property only sets the Visible flag of its toolbar control; being
            ' write-only, the current state must be read from the button itself.
            PortraitButton.Visible = value
        End Set
    End Property


    '是否有项目编码按钮
    Public WriteOnly Property Button_Insertunorderedlist() As Boolean
        Set(ByVal value As Boolean)
            InsertunorderedlistButton.Visible = value
        End Set
    End Property

    '是否有数字序列按钮
    Public WriteOnly Property Button_Insertorderedlist() As Boolean
        Set(ByVal value As Boolean)
            InsertorderedlistButton.Visible = value
        End Set
    End Property

    '是否有降低缩进量按钮
    Public WriteOnly Property Button_Outdent() As Boolean
        Set(ByVal value As Boolean)
            OutdentButton.Visible = value
        End Set
    End Property

    '是否有增加缩进量按钮
    Public WriteOnly Property Button_Indent() As Boolean
        Set(ByVal value As Boolean)
            IndentButton.Visible = value
        End Set
    End Property


    '是否有剪切按钮
    Public WriteOnly Property Button_Cut() As Boolean
        Set(ByVal value As Boolean)
            CutButton.Visible = value
        End Set
    End Property

    '是否有复制按钮
    Public WriteOnly Property Button_Copy() As Boolean
        Set(ByVal value As Boolean)
            CopyButton.Visible = value
        End Set
    End Property

    '是否有粘贴按钮
    Public WriteOnly Property Button_Paste() As Boolean
        Set(ByVal value As Boolean)
            PasteButton.Visible = value
        End Set
    End Property

    '是否有加粗按钮
    Public WriteOnly Property Button_Blod() As Boolean
        Set(ByVal value As Boolean)
            BlodButton.Visible = value
        End Set
    End Property


    '是否有斜体按钮
    Public WriteOnly Property Button_Italic() As Boolean
        Set(ByVal value As Boolean)
            ItalicButton.Visible = value
        End Set
    End Property


    '是否有下划线按钮
    Public WriteOnly Property Button_Underline() As Boolean
        Set(ByVal value As Boolean)
            UnderlineButton.Visible = value
        End Set
    End Property

    '是否有前景色按钮
    Public WriteOnly Property Button_ForeColor() As Boolean
        Set(ByVal value As Boolean)
            ForeColorButton.Visible = value
        End Set
    End Property

    '是否有字体大小按钮
    Public WriteOnly Property Button_Fontsize() As Boolean
        Set(ByVal value As Boolean)
            FontsizeButton.Visible = value
        End Set
    End Property

    '是否有字体按钮
    Public WriteOnly Property Button_Fontface() As Boolean
        Set(ByVal value As Boolean)
            FontfaceButton.Visible = value
        End Set
    End Property

    '是否有居左按钮
    Public WriteOnly Property Button_Justifyleft() As Boolean
        Set(ByVal value As Boolean)
            JustifyleftButton.Visible = value
        End Set
    End Property

    '是否有居中按钮
    Public WriteOnly Property Button_Justifycenter() As Boolean
        Set(ByVal value As Boolean)
            JustifycenterButton.Visible = value
        End Set
    End Property

    '是否有右对齐按钮
    Public WriteOnly Property Button_Justifyright() As Boolean
        Set(ByVal value As Boolean)
            JustifyrightButton.Visible = value
        End Set
    End Property


    '是否有插入图片按钮
    Public WriteOnly Property Button_createImg() As Boolean
        Set(ByVal value As Boolean)
            createImgButton.Visible = value
        End Set
    End Property

    '是否有常用语按钮
    Public WriteOnly Property Button_Usualphrase() As Boolean
        Set(ByVal value As Boolean)
            UsualphraseButton.Visible = value
        End Set
    End Property

    '是否有视图切换按钮
    Public WriteOnly Property Button_setMode() As Boolean
        Set(ByVal value As Boolean)
            setModeButton.Visible = value
        End Set
    End Property

    '是否有绘图按钮
    Public WriteOnly Property Button_Draw() As Boolean
        Set(ByVal value As Boolean)
            DrawButton.Visible = value
        End Set
    End Property

    '网页内容--传
    Public Property content_innerHTML() As String
        Get

            ' Reads URL-decode the hidden field, so the field is expected to hold encoded HTML;
            ' for example %3Cp%3E reads back as <p>.
            Return System.Web.HttpUtility.UrlDecode(content.Value)
        End Get
        Set(ByVal value As String)
            ' The setter stores the value as given, without encoding, yet every read decodes it,
            ' so plus signs or percent sequences in plain text change on the next read.
            content.Value = value
        End Set
    End Property

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' This runs at Init, after declarative attributes are applied, so Button_Draw set in
        ' markup is overridden here; setting it from code later still takes effect.
        DrawButton.Visible = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Phrase links are built only on the first request; postbacks leave the grid as it is.
        If Page.IsPostBack = True Then
            '无操作
        Else
            Usualphrase_Load()
        End If
    End Sub

    Protected Sub Usualphrase_Load()
        ' Nothing here means the config file is missing, failed to load, or has no appsettings
        ' element, and the grid keeps its markup.
        Dim tempXmlNodeList As XmlNodeList = ReadXMLConfig(Usualphrase_Config)
        If tempXmlNodeList Is Nothing Then
            Exit Sub
        End If
        ' The grid is cleared only when the list has nodes, so an empty appsettings element leaves
        ' the grid's default markup in place.
        If tempXmlNodeList.Count > 0 Then
            UsualphraseGrid.InnerHtml = ""
        End If

        For Each xe As XmlNode In tempXmlNodeList
            ' Non-element nodes such as comments are skipped; each element's value attribute
            ' becomes one link that calls insertText and hides the element two levels above the
            ' link.
            If TypeOf xe Is XmlElement Then
            Dim tempStr As String = xe.Attributes("value").Value

            UsualphraseGrid.InnerHtml = UsualphraseGrid.InnerHtml + "<A class=""n""  onClick=""insertText(this);this.parentNode.parentNode.style.display='none'"" href=""javascript:void(0)"">" & tempStr & "</A>"
            End If
        Next xe

    End Sub

    '读取XML配置文件，strFilePath为XML路径
    Private Function ReadXMLConfig(ByVal strFilePath As String) As XmlNodeList
        strFilePath = Server.MapPath(strFilePath)
        If System.IO.File.Exists(strFilePath) Then
            Dim tempXmlDocument As XmlDocument = New XmlDocument()
            ' With no resolver, external DTDs or entities are not fetched while the file loads.
            tempXmlDocument.XmlResolver = Nothing
            Try
                tempXmlDocument.Load(strFilePath)
                Dim tempXmlNodeList As XmlNodeList = tempXmlDocument.DocumentElement.ChildNodes
                ' Each child of the root is cast to XmlElement; any exception during the load or
                ' this loop falls to the Catch and returns Nothing.
                For Each xe As XmlElement In tempXmlNodeList
                    ' The first child named appsettings, compared case-insensitively, supplies the
                    ' nodes returned.
                    If xe.Name.ToLower = "appsettings" Then
                        Return xe.ChildNodes
                    End If
                Next xe
            Catch
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

    '读取内容并将图片导入数据库返回内容
    Public Function GetInnerHTML_hasImg(ByVal nId As Int64) As String
        ' Group 2 captures an optional opening quote, group 3 is a src URL containing /FileTemp/,
        ' and group 4 must repeat the same quote; for <img src="/x/FileTemp/a.png"> group 3 is
        ' /x/FileTemp/a.png.
        Dim strIMG As String = "(<img[^>]*src=(['""]?))([^'""<]*/FileTemp/.[^'"">]*)(\2[^>]*>)"
        Dim ms As MatchCollection = Regex.Matches(content_innerHTML, strIMG, RegexOptions.IgnoreCase)

        ' Numbering starts at the count of images already stored for nId, so with two stored, the
        ' first new image is DBRmtimgNo.2.
        Dim pic_i As Int16 = Geti(nId)

        Dim ImageP As String = "../file/"

        For Each m As Match In ms
            ' Only the file name is kept from the URL and looked up in ../FileTemp; a match with
            ' no such file is left unchanged and uses no number.
            Dim file_Name As String = System.IO.Path.GetFileName(m.Groups(3).Value)
            Dim temppath As String = Server.MapPath("../FileTemp/" + file_Name)
            If System.IO.File.Exists(temppath) = True Then
                Dim BID As Integer = SaveImg(temppath, nId, pic_i)

                ' Replace swaps every occurrence of the URL; with nId 5, BID 12 and pic_i 3 it
                ' becomes
                ' ../file/getImgData.aspx?dayBookID=5&BID=12&Xtype=ReadDBImg&ImgID=DBRmtimgNo.3,
                ' and the result is re-encoded so the next content_innerHTML read decodes it.
                content.Value = System.Web.HttpUtility.UrlEncode(content_innerHTML.Replace(m.Groups(3).Value, ImageP + "getImgData.aspx?dayBookID=" + nId.ToString + "&BID=" & BID & "&Xtype=ReadDBImg&ImgID=DBRmtimgNo." + pic_i.ToString))

                pic_i = pic_i + 1
            End If
        Next
        ' The script pass reads the content already rewritten by the image loop and writes back to
        ' the same field, so the returned HTML carries both rewrites.
        ReadScript(nId)
        Return content_innerHTML
    End Function

    '把脚本写入数据库
    Private Function ReadScript(ByVal nId As Int64) As String
        ' This pattern matches INPUT tags whose src contains XType=ReadScript; group 3, the src
        ' URL, is what gets replaced.
        Dim strReg As String = "(<INPUT[^>]*src=(['""]?))([^'""<]*XType=ReadScript[^'"">]*)(\2[^>]*>)"
        Dim ms As MatchCollection = Regex.Matches(content_innerHTML, strReg, RegexOptions.IgnoreCase)

        ' Geti is queried again here, after the image loop, instead of continuing the image
        ' counter.
        Dim pic_i As Int16 = Geti(nId)

        Dim ImageP As String = "../file/"
        For Each m As Match In ms
            ' A new connection is opened for every match and closed in the Finally.
            Dim ClsGetScript As New ZaltaTro.ClTo_G.Cls_GetUserScript
            Dim Conn As New GARRAVEX.UserConn.UserConn

            ClsGetScript.OperationUid = Conn.UserUID
            ClsGetScript.Password = Conn.UserPsw
            Dim DBConn As SqlClient.SqlConnection = Conn.GetSqlDBconn
            Try

            Dim Tb As DataTable = ClsGetScript.GetUserScript(DBConn)
            ' When a row exists, the first row's Content bytes and Suffix are stored under the
            ' current number, and pic_i then advances.
            If Tb.Rows.Count > 0 Then
                Dim BID As Integer = ZaltaTro.ClToMod.rsToBin(CType(Tb.Rows.Item(0).Item("Content"), Byte()), _
                                                                nId, _
                                                                Conn.UserUID, _
                                                                CStr(Tb.Rows.Item(0).Item("Suffix")), _
                                                                "DAYBOOKIMG", _
                                                                DBConn, _
                                                                "DBRmtimgNo." + pic_i.ToString, _
                                                                0 _
                                                                )

                content.Value = System.Web.HttpUtility.UrlEncode(content_innerHTML.Replace(m.Groups(3).Value, ImageP + "getImgData.aspx?dayBookID=" + nId.ToString + "&BID=" & BID & "&Xtype=ReadDBImg&ImgID=DBRmtimgNo." + pic_i.ToString))

                pic_i = pic_i + 1
            Else
                ' With no row, the src still points to getImgData.aspx but with BID 99999, and
                ' pic_i stays the same, so the next match reuses that number.
                content.Value = System.Web.HttpUtility.UrlEncode(content_innerHTML.Replace(m.Groups(3).Value, ImageP + "getImgData.aspx?dayBookID=" + nId.ToString + "&BID=99999&Xtype=ReadDBImg&ImgID=DBRmtimgNo." + pic_i.ToString))
            End If

            Finally
            DBConn.Close()
            End Try
        Next
        Return content_innerHTML
    End Function

    '将图片存入数据库
    Private Function SaveImg(ByVal Filepath As String, ByVal DayBookID As Int64, ByVal i As Int16) As Integer
        Dim Conn As New GARRAVEX.UserConn.UserConn
        ' The file is opened before the Try, so if opening throws, no connection is made and the
        ' temp file remains.
        Dim fileStream As System.IO.FileStream = System.IO.File.OpenRead(Filepath)
        Dim DBConn As SqlClient.SqlConnection = Nothing
        Dim BID As Integer
        Try
        DBConn = Conn.GetSqlDBconn
        BID = ZaltaTro.ClToMod.rsToBin(fileStream, DayBookID, Conn.UserUID, System.IO.Path.GetExtension(Filepath), _
                                                         "DAYBOOKIMG", _
                                                          DBConn, _
                                                           "DBRmtimgNo." + i.ToString, _
                                                            0 _
                                                            )
        Finally
        ' Both the stream and the connection are closed even when rsToBin throws.
        fileStream.Close()
        If DBConn IsNot Nothing Then DBConn.Close()
        End Try
        ' The temp file is deleted only after rsToBin returns; an exception skips the delete and
        ' leaves the file in FileTemp.
        System.IO.File.Delete(Filepath)
        DBConn = Nothing
        Return BID
    End Function

    '获取已有图片的个数
    Private Function Geti(ByVal DayBookId As Int64) As Integer
        Dim i As New ZaltaTro.ClTo_G.Cls_GetFileContent
        Dim Conn As New GARRAVEX.UserConn.UserConn
        Dim DBConn As SqlClient.SqlConnection = Conn.GetSqlDBconn

        i.CID = DayBookId
        i.ID = 0
        ' The rows returned for this DayBookId from DayBookImg give the first free image number
        ' used by GetInnerHTML_hasImg and ReadScript.
        i.TableName = "DayBookImg"
        i.OperationUid = Conn.UserUID
        i.Password = Conn.UserPsw
        Dim Tb As DataTable = Nothing
        Try
        Tb = i.GetFileContent(DBConn)
        Finally
        DBConn.Close()
        End Try

        ' The count is of rows, so it is zero when nothing is stored yet.
        Return Tb.Rows.Count
    End Function

End Class
