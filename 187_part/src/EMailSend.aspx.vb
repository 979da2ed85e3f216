Imports GARRAVEX.FindFile
Imports GARRAVEX.Catalog
Imports GARRAVEX.UserConn
Imports GARRAVEX.FolderCode
Imports GARRAVEX.DbFun
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_S
Imports System.Web
Imports System.IO
Imports System.Web.UI
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Drawing
Imports GARRAVEX.System
Imports OpenSmtp.Mail
Imports System.Text
Imports System.Security.Cryptography 'DESCryptoServiceProvider用到

''' <summary>
''' Code-behind for a mail-composing page that sends HTML mail through an SMTP server read from
''' system parameters, and keeps a copy of each sent mail in the user's sent box. Page_Load sets up
''' the editor, stops the page if SMTP settings are missing, and pre-fills recipients from catalog
''' IDs in the query string via getAddress and GetCidsCatalog. The Ajax method SendMail archives the
''' mail through NewFile, Otherfield and Upatt when GetMailBoxId finds a box, then builds and sends
''' the message, reusing files already placed in ~/FileTemp as attachments. GetPageHTML pages the
''' sent box through TW_GetPageData and renders user controls to HTML strings with ViewManager.
''' EncryptDES and DecryptDES form a pair sharing the Keys IV, and the stored SMTP password is read
''' through DecryptDES.
''' </summary>
Public Class TWInfoManagement_EMailSend
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' The only control the server fills: Page_Load appends addresses derived from the Cids query
    ''' string to its existing value.
    ''' </summary>
    Protected WithEvents MailTo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents UserTree1 As TWInfoManagement_UserTree
    Protected WithEvents CopyTo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MiTo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Subject As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EditControl1 As HtmlEdit_EditControl
    Protected WithEvents AjaxFileList As System.Web.UI.HtmlControls.HtmlForm


    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


    ''' <summary>
    ''' IV shared by EncryptDES and DecryptDES. Changing it leaves values encrypted earlier
    ''' undecodable, and DecryptDES then hands them back unchanged.
    ''' </summary>
    Private Shared Keys() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        '取消回退
        If Page.IsPostBack Then
            ' Setup runs only on the first GET. Ajax calls do not depend on anything done below.
            Exit Sub
        End If
        '清空按钮
        EditControl1.Button_createImg = False
        EditControl1.Button_Draw = False           '涂抹
        EditControl1.Button_Usualphrase = False    '常用短语
        EditControl1.Button_Portrait = False       '插入图片 
        EditControl1.ControlHeight = 250




        Dim Value As String, Address As String, MailServe As String, MailName As String, MailPsw As String

        Dim GetQuatatix_Sys As New GARRAVEX.System.GetQuatatix_Sys



        MailServe = GetQuatatix_Sys.GetSysPara("EMail_STMP")
        Value = GetQuatatix_Sys.GetSysPara("EMail_Address")
        MailName = GetQuatatix_Sys.GetSysPara("EMail_Name")
        ' DecryptDES returns its input on any failure, so a password stored without encryption
        ' still reaches the empty check as is.
        MailPsw = DecryptDES(GetQuatatix_Sys.GetSysPara("EMail_Psw"), "EMailPsw")
        '系统没设置邮箱信息时，提示并结束输出。
        If MailServe = String.Empty Or Value = String.Empty Or MailName = String.Empty Or MailPsw = String.Empty Then
            Response.Write("Smtp服务器信息尚未设置！")
            ' Response.End stops the request here, so neither Ajax registration nor recipient
            ' pre-filling happens without full SMTP settings.
            Response.End()
        End If
        Ajax.Utility.RegisterTypeForAjax(GetType(TWInfoManagement_EMailSend))

        Address = Convert.ToString(Request.QueryString("Cids"))
        ' Cids is passed unchanged to GetCidsCatalog, so it must be in the form that catalog
        ' lookup accepts, such as a comma-separated ID list.
        If Address <> String.Empty Then MailTo.Value &= getAddress(Address)
    End Sub

    ''' <summary>
    ''' Fetches catalog rows for the given IDs using the current user's ID and password from
    ''' UserConn. The connection is opened here and closed before returning.
    ''' </summary>
    Function GetCidsCatalog(ByVal Cids As String) As System.Data.DataTable
        Dim a_CIdToCatlogInfo As New Cls_GetCatalogFromCID
        Dim Dt As System.Data.DataTable
        Dim cnQuatatix As System.Data.SqlClient.SqlConnection
        Dim UserConn1 As New GARRAVEX.UserConn.UserConn
        With UserConn1
            cnQuatatix = .GetSqlDBconn()
            a_CIdToCatlogInfo.CIDs = Cids
            a_CIdToCatlogInfo.OperationUid = .UserUID
            a_CIdToCatlogInfo.Password = .UserPsw
            Dt = a_CIdToCatlogInfo.GetCatalogFromCID(cnQuatatix)
            cnQuatatix.Close()
        End With
        Return Dt
    End Function

    ''' <summary>
    ''' Returns "True" when the SMTP send succeeds, the exception message when it fails, or "False"
    ''' (the Boolean converted to this String return) when SMTP settings are incomplete. Att is a
    ''' ";"-separated list of entries that ArrayValue parses for FileName and Path.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> Public Function SendMail(ByVal MailTo As String, ByVal Copyto As String, ByVal MiTo As String, ByVal Subject As String, ByVal HtmlBody As String, ByVal Att As String) As String
        '取得发送smtp服务器信息

        Dim Value As String, MailServe As String, MailName As String, MailPsw As String
        Dim GetQuatatix_Sys As New GARRAVEX.System.GetQuatatix_Sys



        MailServe = GetQuatatix_Sys.GetSysPara("EMail_STMP")
        Value = GetQuatatix_Sys.GetSysPara("EMail_Address")
        MailName = GetQuatatix_Sys.GetSysPara("EMail_Name")
        MailPsw = DecryptDES(GetQuatatix_Sys.GetSysPara("EMail_Psw"), "EMailPsw")

        '系统没设置邮箱信息时，返回False。
        If MailServe = String.Empty Or Value = String.Empty Or MailName = String.Empty Or MailPsw = String.Empty Then
            SendMail = False
            Exit Function
        End If

        '内部保存邮件
        Dim FileBoxID As Long, NewFileID As Long
        ' Zero means the user has no sent box. Archiving is then skipped entirely, but the mail is
        ' still sent.
        FileBoxID = GetMailBoxId()
        If FileBoxID <> 0 Then
            NewFileID = NewFile(FileBoxID, Subject, HtmlBody)
            ' Records To, CC and BCC on the new archive item as raw strings, before any trimming
            ' or splitting.
            Otherfield(NewFileID, MailTo, Copyto, MiTo)
            Dim UpFiles() As String
            UpFiles = Split(Att, ";")
            For Each o As String In UpFiles
                Dim UpFile As New ArrayValue(o)
                Dim FileName As String = UpFile.MyItem("FileName"), Path As String = UpFile.MyItem("Path")
                ' Entries lacking either FileName or Path are ignored, which also covers the empty
                ' entry after a trailing ";".
                If Not (FileName = String.Empty) And Not (Path = String.Empty) Then
                    Dim Fs As System.IO.FileStream
                    ' The attachments are the files 023 EMailAtt put in FileTemp: of a listed path only the name is taken.
                    Fs = System.IO.File.Open(System.IO.Path.Combine(HttpContext.Current.Server.MapPath("~/FileTemp"), System.IO.Path.GetFileName(Path)), System.IO.FileMode.Open, IO.FileAccess.Read)
                    Try
                        Dim FileAttach As New Attachment(Fs, FileName)
                        Upatt(NewFileID, FileName, Fs)
                    Finally
                        ' Closing in Finally releases the file even when Upatt throws.
                        Fs.Close()
                    End Try
                End If
            Next
        End If

        '发件人电子邮件地址
        Dim from As EmailAddress = New EmailAddress(Value, "示例市信息服务平台")
        Dim mailMessage As MailMessage = New MailMessage()
        'mailMessage 发件人
        mailMessage.From = from
        'mailMessage 邮件主题
        mailMessage.Subject = Subject
        mailMessage.Body = "无法阅览HTML内容！"
        ' Body is the plain-text fallback, and HtmlBody carries the real content.
        mailMessage.HtmlBody = HtmlBody
        '内容编码
        mailMessage.Charset = "gb2312"

        '收件人
        For Each mailto_i As String In Split(MailTo, ";")
            ' Trimming matters because getAddress joins addresses with ";  ". For "a@x;  b@y;  "
            ' the pieces "  b@y" and the trailing "  " become "b@y" and an empty string, and the
            ' empty one is skipped.
            mailto_i = mailto_i.Trim
            If mailto_i <> String.Empty Then
                Dim to1 As EmailAddress = New EmailAddress(mailto_i, "")
                mailMessage.To.Add(to1)
            End If
        Next
        '抄送
        For Each copyto1 As String In Split(Copyto, ";")
            copyto1 = copyto1.Trim
            If copyto1 <> String.Empty Then
                Dim copyto2 As EmailAddress = New EmailAddress(copyto1, "")
                mailMessage.CC.Add(copyto2)
            End If
        Next

        '秘密抄送
        For Each miclassto As String In Split(MiTo, ";")
            miclassto = miclassto.Trim
            If miclassto <> String.Empty Then
                Dim miclasstoAddress As EmailAddress = New EmailAddress(miclassto, "")
                mailMessage.BCC.Add(miclasstoAddress)


            End If
        Next

        '邮件附件
        For Each f As String In Split(Att, ";")
            Dim UpFile As New ArrayValue(f)
            Dim FName As String = UpFile.MyItem("FileName"), FilePath As String = UpFile.MyItem("Path")
            If Not (FName = String.Empty) And Not (FilePath = String.Empty) Then
                Dim FileStream As System.IO.FileStream
                FileStream = System.IO.File.Open(System.IO.Path.Combine(HttpContext.Current.Server.MapPath("~/FileTemp"), System.IO.Path.GetFileName(FilePath)), System.IO.FileMode.Open, IO.FileAccess.Read)
                Dim MailAttach As New Attachment(FileStream, FName)
                mailMessage.Attachments.Add(MailAttach)
                FileStream.Close()
            End If
        Next

        'SMTP服务器
        Dim smtp As Smtp = New Smtp(MailServe, 25)
        smtp.Username = MailName
        smtp.Password = MailPsw
        Try
            smtp.SendMail(mailMessage)
            SendMail = "True"
        Catch ex As Exception
            ' Failures are reported as text rather than thrown, so the Ajax caller must compare
            ' the result with "True".
            SendMail = ex.Message
        End Try
    End Function

#Region "保存邮件"
    ''' <summary>
    ''' Reads the system parameter named "gSend" followed by the current operation UID and treats a
    ''' missing or empty value as 0. A non-numeric value makes CLng throw.
    ''' </summary>
    Private Function GetMailBoxId() As Long
        Dim cnQuatatix As System.Data.SqlClient.SqlConnection
        Dim smsp As New ClsPub()
        Dim dr As String
        With smsp
            cnQuatatix = .cnQuatatix
            '获取系统参数
            Dim a_GetSysPara As New Cls_GetSysPara
            With a_GetSysPara
                .SysPara = "gSend" & smsp.Gca.OperationUid
                dr = .GetSysPara(cnQuatatix)
            End With
            ' The connection is closed before the value is interpreted, so a conversion error
            ' cannot leave it open.
            cnQuatatix.Close()

            If dr Is Nothing Then
                Return 0
            ElseIf IsDBNull(dr) Then
                Return 0
            ElseIf dr = "" Then
                Return 0
            Else
                Return CLng(dr)
            End If
        End With
    End Function
    '新建归档资料
    Function NewFile(ByVal CID As Long, ByVal Subject As String, ByVal Text As String) As Long
        Dim Ad_File As New GARRAVEXLibrary.GARRAVEX_Add_File
        Ad_File.Cat_Subject = Subject
        Ad_File.Cat_Suffix = ".htm"
        Ad_File.Cat_ToFolderID = CID
        Ad_File.Catalog.Author = Ad_File.UserCName
        Ad_File.Catalog.FileDate = Now
        Ad_File.Catalog.Tag = ""
        Ad_File.Catalog.Description = ""
        NewFile = Ad_File.AF_NewFile_Html(Text, HttpContext.Current.Request.Files)
        Return NewFile
    End Function
    '新方法更新其他字段信息
    Sub Otherfield(ByVal Id As Long, ByVal Mailto As String, ByVal CC As String, ByVal BC As String)
        Dim cnQuatatix As System.Data.SqlClient.SqlConnection
        Dim a_OtherField As New ZaltaTro.ClTo_U.Cls_UpdateOtherField
        Dim UserConn1 As New GARRAVEX.UserConn.UserConn
        With UserConn1
            cnQuatatix = .GetSqlDBconn()
            Try
            a_OtherField.CID = Id
            a_OtherField.OperationUid = .UserUID
            a_OtherField.Password = .UserPsw
            '收件人
            a_OtherField.Name = "收件人"
            a_OtherField.OfType = "1"
            a_OtherField.SubItems = "0"
            a_OtherField.Value = Mailto
            a_OtherField.UpdateOtherField(cnQuatatix)
            '抄送
            a_OtherField.Name = "抄送"
            a_OtherField.OfType = "1"
            a_OtherField.SubItems = "0"
            a_OtherField.Value = CC
            a_OtherField.UpdateOtherField(cnQuatatix)
            '密送
            a_OtherField.Name = "密送"
            a_OtherField.OfType = "1"
            a_OtherField.SubItems = "0"
            a_OtherField.Value = BC
            a_OtherField.UpdateOtherField(cnQuatatix)
            Finally
                ' Finally closes the connection even if one of the three updates throws.
                cnQuatatix.Close()
            End Try
        End With
    End Sub
    '------------------------------------------------------------------------------
    '说明：添加附件
    '日期：2008年12月07日
    '------------------------------------------------------------------------------
    Sub Upatt(ByVal ItemID As Long, ByVal FileName As String, ByVal FileStream As System.IO.FileStream)
        Dim dr As System.Data.DataTable
        Dim UserConn1 As New GARRAVEX.UserConn.UserConn
        '附件主题
        Dim strSubject As String
        '附件后缀
        Dim Suffix As String
        Dim cnQuatatix As System.Data.SqlClient.SqlConnection
        With UserConn1
            cnQuatatix = .GetSqlDBconn()
            Try
            '获取附件主题
            strSubject = System.IO.Path.GetFileNameWithoutExtension(FileName)
            '获取附件后缀
            Suffix = System.IO.Path.GetExtension(FileName)
            Dim a_AddFile_Ext As New ZaltaTro.ClTo_A.Cls_AddFile_Ext
            With a_AddFile_Ext
                .OperationUid = UserConn1.UserUID
                .Password = UserConn1.UserPsw
                .CID = ItemID
                .Subject = strSubject
                .FileDate = CStr(Now)
                '获取文件流的长度
                .Size = CInt(FileStream.Length)
                .Suffix = Suffix
                dr = .AddFile_Ext(cnQuatatix)
            End With
            ' The first row's "Sequence" identifies the extension record, and the binary write
            ' below targets it as "Files_Ext,<sequence>".
            ID = dr.Rows(0).Item("Sequence")
            '处理二进制
            Dim strfg As System.IO.FileStream = FileStream
            Dim bytes(CInt(strfg.Length - 1)) As Byte
            ' Rewinds the stream so the whole file is read whatever its current position is.
            strfg.Position = 0
            ' A single Read call is expected to fill the whole array. The array size is Length,
            ' since the upper bound is Length - 1.
            strfg.Read(bytes, 0, CInt(strfg.Length))
            strfg = Nothing
            ZaltaTro.ClToMod.rsToBin(bytes, ItemID, a_AddFile_Ext.OperationUid, Suffix, "Files_Ext," & ID, cnQuatatix, "", 0)
            Finally
                cnQuatatix.Close()
            End Try
        End With
    End Sub

#End Region
    ''' <summary>
    ''' Builds a "; "-joined address list from catalog rows. Rows with Kind 1 contribute the 电子邮箱
    ''' column when the table has it, rows with Kind 2 contribute Author, and other kinds add
    ''' nothing. For two matching rows the result is "a@x;  b@y;  ".
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> Function getAddress(ByVal Cids As String) As String
        Dim dt As System.Data.DataTable
        getAddress = String.Empty
        dt = GetCidsCatalog(Cids)
        For Each dr As System.Data.DataRow In dt.Rows
            '未还原不能邮件
            If dr.Item("suffix").ToString.IndexOf("#") = 0 Then
                Continue For
            End If

            Select Case dr.Item("Kind")
                Case 1
                    If dr.Table.Columns.Contains("电子邮箱") Then
                        If Not (IsDBNull(dr.Item("电子邮箱"))) AndAlso dr.Item("电子邮箱").ToString <> String.Empty Then
                            getAddress = getAddress & dr.Item("电子邮箱").ToString() & ";  "
                        End If
                    End If
                Case 2
                    If Not (IsDBNull(dr.Item("Author"))) AndAlso dr.Item("Author").ToString <> String.Empty Then
                        getAddress = getAddress & dr.Item("Author").ToString() & ";  "
                    End If
            End Select
        Next
    End Function

    ''' <summary>
    ''' DES-encrypts the UTF-8 bytes of encryptString and returns the result as Base64. The key is
    ''' the first 8 characters of encryptKey padded with a fixed suffix, and any exception returns
    ''' the input unchanged.
    ''' </summary>
    Public Function EncryptDES(ByVal encryptString As String, ByVal encryptKey As String) As String
        Try
            encryptKey = encryptKey & "<KEY_SUFFIX>"
            ' DES needs exactly 8 key bytes. An 8-character key with non-ASCII characters yields
            ' more than 8 UTF-8 bytes, makes CreateEncryptor throw, and falls into the Catch.
            ' "EMailPsw" is already 8 characters, so the suffix never affects it.
            Dim rgbKey() As Byte = System.Text.Encoding.UTF8.GetBytes(encryptKey.Substring(0, 8))
            Dim rgbIV() As Byte = Keys
            Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(encryptString)

            Dim DCSP As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim mStream As New System.IO.MemoryStream()
            Dim cStream As New System.Security.Cryptography.CryptoStream _
            (mStream, DCSP.CreateEncryptor(rgbKey, rgbIV), _
              System.Security.Cryptography.CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the padded last block. Without it mStream would lack the
            ' final bytes.
            cStream.FlushFinalBlock()

            Return System.Convert.ToBase64String(mStream.ToArray())
        Catch
            Return encryptString
        End Try
    End Function

    ''' <summary>
    ''' Inverse of EncryptDES with the same key derivation and IV. Input that is not Base64, or that
    ''' fails decryption, is returned unchanged instead of throwing.
    ''' </summary>
    Public Function DecryptDES(ByVal decryptString As String, ByVal decryptKey As String) As String
        Try
            decryptKey = decryptKey & "<KEY_SUFFIX>"
            decryptKey = decryptKey.Substring(0, 8)
            Dim rgbKey() As Byte = System.Text.Encoding.UTF8.GetBytes(decryptKey)

            Dim rgbIV() As Byte = Keys
            Dim inputByteArray() As Byte = System.Convert.FromBase64String(decryptString)
            Dim DCSP As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim mStream As New System.IO.MemoryStream()
            Dim cStream As New System.Security.Cryptography.CryptoStream _
              (mStream, DCSP.CreateDecryptor(rgbKey, rgbIV), _
              System.Security.Cryptography.CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            cStream.FlushFinalBlock()

            Return System.Text.Encoding.UTF8.GetString(mStream.ToArray())
        Catch
            Return decryptString
        End Try
    End Function

    ''' <summary>
    ''' Returns the HTML for one page of the user's sent box: the list control followed by the page
    ''' bar. A missing box returns a notice, and any exception returns "错误！:" plus its message.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> Public Function GetPageHTML(ByVal PageSize As Integer, ByVal PageIndex As Integer) As String
        Try
            Dim BoxId As Long = GetMailBoxId()
            If BoxId = 0 Then
                Return "你没有发件保管箱！你发出的邮件不能被保存！"
            Else
                Dim pageDate As ASClass.Struct.PageDate
                Dim strSession As String = String.Empty
                Dim Get_PageData As New TW_GetPageData
                pageDate = New ASClass.Struct.PageDate()
                ' The returned PageIndex may differ from the requested one because Get_PageData
                ' clamps it, so the bar uses pageDate.PageIndex instead of the argument.
                pageDate = Get_PageData.Get_PageData(BoxId, PageSize, PageIndex)
                Dim manager As New ViewManager(Of TWInfoManagement_CatlogList_CatalogList_sMailBox)
                Dim control1 As TWInfoManagement_CatlogList_CatalogList_sMailBox = manager.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_sMailBox.ascx")
                control1.PageDate = pageDate
                strSession = manager.RenderView(control1)


                Dim managerBar As New ViewManager(Of TWInfoManagement_CatalogList_pageBar)
                Dim controlBar As TWInfoManagement_CatalogList_pageBar = managerBar.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_pageBar.ascx")
                controlBar.PageIndex = pageDate.PageIndex
                controlBar.PageSize = PageSize
                controlBar.RowCount = pageDate.DataCount
                strSession &= managerBar.RenderView(controlBar)
                Return strSession
            End If
        Catch ex As Exception
            Return "错误！:" & ex.Message
        End Try
    End Function
End Class


''' <summary>
''' Renders user controls outside the current page's tree. Each control is loaded into a fresh
''' throwaway Page and then executed into a string.
''' </summary>
Public Class ViewManager(Of T As {UserControl})
    Private m_pageHolder As Page

    Public Function LoadViewControl(ByVal path As String) As T
        ' Each call replaces the holder, so one manager is meant for one control at a time.
        m_pageHolder = New Page()
        Return m_pageHolder.LoadControl(path)
    End Function

    Public Function RenderView(ByVal control As T) As String
        Dim writer As New StringWriter()
        ' Relies on control.Page being the holder page from LoadViewControl, so the control must
        ' come from this manager's LoadViewControl.
        control.Page.Controls.Add(control)
        ' Passing False keeps the current request's form and query collections from being cleared
        ' for the executed page.
        HttpContext.Current.Server.Execute(control.Page, writer, False)
        Return writer.ToString()
    End Function
End Class

''' <summary>
''' Three public Get_PageData overloads fetch a table (from a search, or from a folder ID) and all
''' funnel into the DataTable overload. That overload numbers rows, clamps the page and asks the
''' private overload for the catalog rows of one page.
''' </summary>
Public Class TW_GetPageData

    ''' <summary>
    ''' 获取资料中心数据
    ''' </summary>
    ''' <param name="SearchValue">搜索条件</param>
    ''' <param name="PageSize">每页数量</param>
    ''' <param name="PageIndex">页码</param>
    ''' <returns>返回PageDate结构</returns>
    ''' <remarks></remarks>
    Public Function Get_PageData(ByVal SearchValue As GARRAVEX.Catalog.SearchValue, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate
        Dim dataTable As Data.DataTable
        '读取目录信息
        Dim srch_spr As New GARRAVEX.Catalog.Search_Super
        '读取目录信息
        dataTable = srch_spr.SuperSearch(SearchValue.CID, SearchValue.SearKey, _
                SearchValue.OnlyArchive, _
                SearchValue.OnlyNOArchive, _
                SearchValue.OtherField, _
                SearchValue.CateGory, _
                SearchValue.Entry, _
                SearchValue.FullText, _
                SearchValue.T1, _
                SearchValue.T2, _
                "", _
                -888)
        ' Any extra fixed arguments are passed as given, and the resulting table goes through the
        ' common paging path.
        Return Get_PageData(dataTable, PageSize, PageIndex)
    End Function
    ''' <summary>
    ''' 获取资料中心数据
    ''' </summary>
    ''' <param name="CID">目录标识</param>
    ''' <param name="PageSize">每页数量</param>
    ''' <param name="PageIndex">页码</param>
    ''' <returns>返回PageDate结构</returns>
    ''' <remarks>根据目录标识获取数据</remarks>
    Public Function Get_PageData(ByVal CID As Long, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate
        Dim dataTable As Data.DataTable
        Dim CtlgBase As New GARRAVEX.Catalog.CatalogBase
        dataTable = CtlgBase.OpenCategory(CID, -888, "")
        Return Get_PageData(dataTable, PageSize, PageIndex)
    End Function
    ''' <summary>
    ''' 获取资料中心数据
    ''' </summary>
    ''' <param name="Dt">数据表</param>
    ''' <param name="PageSize">每页数量</param>
    ''' <param name="PageIndex">页码</param>
    ''' <returns>返回PageDate结构</returns>
    ''' <remarks>主要是在此函数中对数据进行加工</remarks>
    Public Function Get_PageData(ByVal Dt As System.Data.DataTable, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate
        ' Format adds a Noid column to Dt itself, so a table that already went through it throws
        ' on a second pass.
        Dt = Format(Dt)
        '根据条件读取资料
        Dim DataCount, PageCount, Page As Integer
        Dim From, ToNO As Long
        DataCount = Dt.Rows.Count
        ' PageSize must be non-zero, because integer division by zero throws here.
        PageCount = DataCount \ PageSize
        Page = PageIndex

        ' Rounds the page count up. For example, 23 rows with PageSize 10 give 2, then 3.
        If DataCount Mod PageSize > 0 Then
            PageCount += 1
        End If
        If Page < 0 Then
            Page = 0
        End If
        ' For 23 rows and PageIndex 5 the page clamps to 2, giving From 20 and To 29, which Get_To
        ' caps at 23. An empty table gives PageCount 0 and Page -1, so From is negative, To is -1,
        ' and no row matches.
        If Page > (PageCount - 1) Then
            Page = CInt(PageCount - 1)
        End If
        From = Get_From(Page, PageSize)
        ToNO = Get_To(Page, PageSize, DataCount)

        Dim PageDate As New ASClass.Struct.PageDate()
        With PageDate
            .DataCount = DataCount
            .PageCount = PageCount
            .Date_Table = Get_PageData(Dt, From, ToNO)
            .PageIndex = Page
        End With
        Return PageDate
    End Function

    ''' <summary>
    ''' Picks rows whose Noid falls in [FromNO, ToNO] and re-reads their full catalog data by ID
    ''' with the current user's credentials. The returned table therefore comes from
    ''' GetCatalogFromCID, not from Dt_XML.
    ''' </summary>
    Private Function Get_PageData(ByVal Dt_XML As System.Data.DataTable, ByVal FromNO As Long, ByVal ToNO As Long) As System.Data.DataTable
        '只取需要得
        Dim FindRows() As Data.DataRow
        '筛选需要得行
        FindRows = Dt_XML.Select("Noid>=" & FromNO & " and Noid<=" & ToNO)
        '构建搜索条件
        Dim CIDstr As String = String.Empty
        If FindRows.Length > 0 Then
            For index As Integer = 0 To FindRows.Length - 1
                CIDstr &= FindRows(index)("ID").ToString()
                ' index never reaches FindRows.Length inside the loop, so every ID is followed by
                ' a comma, the last one included. For IDs 7 and 9 CIDstr is "7,9,".
                If Not (index = FindRows.Length) Then
                    CIDstr &= ","
                End If
            Next
        End If
        With New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID
            '读取数据
            Dim UserConn As New GARRAVEX.UserConn.UserConn

            Dim cnQuatatix As Data.SqlClient.SqlConnection
            Dim Dt As Data.DataTable
            ' The connection is opened per call and closed before the table is returned.
            cnQuatatix = UserConn.GetSqlDBconn()
            .CIDs = CIDstr
            .OperationUid = UserConn.UserUID
            .Password = UserConn.UserPsw
            Dt = .GetCatalogFromCID(cnQuatatix)
            cnQuatatix.Close()
            Return Dt
        End With
    End Function
    Private Function Get_From(ByVal PageIndex As Integer, ByVal PageSize As Integer) As Long
        Dim FromNO As Long '开始序号
        ' Zero-based, so page 0 starts at Noid 0.
        FromNO = PageIndex * PageSize
        Return FromNO
    End Function
    Private Function Get_To(ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal DataCount As Integer) As Long
        Dim ToNO As Long '结束序列号
        ToNO = CInt(PageIndex + 1) * PageSize - 1
        ' The cap is DataCount rather than DataCount - 1. Because Noid stops at DataCount - 1, the
        ' extra bound matches nothing.
        If ToNO > DataCount Then
            ToNO = DataCount
        End If
        Return ToNO
    End Function

    ''' <summary>
    ''' Numbers rows in their current order as 0, 1, 2 …, which is the order the Noid range filter
    ''' pages through.
    ''' </summary>
    Private Function Format(ByVal Dt As Data.DataTable) As Data.DataTable
        Dt.Columns.Add(New Data.DataColumn("Noid", Type.GetType("System.Int32")))
        For i As Integer = 0 To Dt.Rows.Count - 1
            Dt.Rows(i)("Noid") = i
        Next
        Return Dt
    End Function
End Class
