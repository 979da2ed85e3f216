Imports System.IO
Imports System.Web
Imports System.Text
Imports System.Security.Cryptography
Imports ZaltaTro

''' <summary>
''' Page class for the login entry point. Every path through Page_Load ends in a redirect or an
''' ended response, so it never renders its own controls beyond the system title. It has three
''' routes to a login: a query-string login (outSideLogin), a CAS ticket login (PageLoadCAS then
''' UserLoad), and a shortcut for an already established login.
''' </summary>
Public Class MisFrame_login
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents SysName As System.Web.UI.WebControls.Label
    Protected WithEvents Loginbox1 As MisFrame_loginbox
    Protected WithEvents Info1 As MisFrame_info
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Dim clPub As New ClsPub
    ''' <summary>
    ''' PhysicalApplicationPath ends with a backslash, so the "file" part is empty and DirectoryName
    ''' is the application folder itself. For example, "C:\site\" gives "C:\site", and inifilePath
    ''' becomes "C:\site\SysInitVal.ini".
    ''' </summary>
    Dim MyFileInfo As New System.IO.FileInfo(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
    Dim DPath As String = MyFileInfo.DirectoryName
    Dim inifilePath As String = DPath & "\SysInitVal.ini"
#End Region

#Region "parameters"
    'query string receive parameters
    '   &x1=<user name> eg x1=A
    '   &x2=<password> eg x2=B
    '
#End Region

    ''' <summary>
    ''' Byte array used as the DES initialization vector by both EncryptDES and DecryptDES, so the
    ''' two only round-trip when they share it.
    ''' </summary>
    Private Shared Keys As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' Branch order matters. The desktop-tool shortcut is tried first and skips session clearing
    ''' and CAS entirely. Otherwise the lgt handling and PageLoadCAS run, and the cookie-based
    ''' redirect at the end is reached only when neither of them has already redirected or ended the
    ''' response.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim ishome As String = Request.QueryString("loginer")


        '主页集中 version 3.1  2010-08-06
        If ishome = "DeskTopTool" AndAlso ClsPub.curSV <> String.Empty AndAlso ClsPub.curName.ToLower <> "anyone" AndAlso ClsPub.cRegUserName = ClsPub.DecryptDES(Request.QueryString("x1"), "YOUR_KEY") Then
            ' The shortcut only succeeds when ClsPub.curSV and curName were already filled by an
            ' earlier outSideLogin or UserLoad, the user is not "anyone" in any letter case, and
            ' the decrypted x1 equals ClsPub.cRegUserName.
            Dim pgPage As String = "manage.aspx"

            ' The target page comes from the query string only when IsLocalPage accepts it;
            ' otherwise it stays manage.aspx.
            If Request.QueryString("Page") <> "" AndAlso IsLocalPage(Request.QueryString("Page")) Then
                pgPage = Request.QueryString("Page")
            End If

            ' The USBKEYLOGIN session flag is set only for that exact, case-sensitive LoginType
            ' value.
            If Request.QueryString("LoginType") <> "" AndAlso Request.QueryString("LoginType").ToString() = "USBKEYLOGIN" Then
                'USB KEY 登录标识
                Session("USBKEYLOGIN") = "true"
            End If
            ' Response.Redirect with one argument ends the response, so nothing after this line
            ' runs on the shortcut path.
            Response.Redirect(pgPage)

        Else

            ' On postbacks the lgt handling and the session wipe are skipped, but PageLoadCAS
            ' still runs.
            If Not Page.IsPostBack Then
                'Put user code to initialize the page here
                Dim sDlgLink As String = Request.QueryString("lgt")

                ' Reads SysTitle from the [login] section of SysInitVal.ini, defaulting to an
                ' empty string.
                SysName.Text = ClToMod.sGetINI(inifilePath, "login", "SysTitle", "")

                ' lgt "MM" performs a full query-string login. "EE" expires the CardLogin cookie.
                ' Any other value, including a missing one, does nothing here.
                Select Case sDlgLink
                    Case "MM"
                        outSideLogin()
                    Case "EE"
                        Try
                            ' When no CardLogin cookie was sent, ck is Nothing, and the
                            ' NullReferenceException on the next line is swallowed by the empty
                            ' Catch.
                            Dim ck As HttpCookie = Request.Cookies("CardLogin")
                            ' Setting the expiry to the current time and re-sending the cookie
                            ' makes the browser discard it.
                            ck.Expires = Now()
                            Response.AppendCookie(ck)
                        Catch ex As Exception
                        End Try
                End Select

                ' For "MM" this line is not reached after a login attempt, because every outcome
                ' of outSideLogin is a redirect.
                Session.RemoveAll()
            End If
            ' When CAS is enabled, this call always redirects, ends the response, or logs in
            ' through UserLoad. The cookie checks below therefore run only with CAS off.
            PageLoadCAS()

            ' 根据cookie信息跳转到新的登陆页面
            If Request.Cookies("login") IsNot Nothing Then
                ' The LoginType subkey picks the target: "UsbKey" goes to the USB key page, and
                ' any other value, including a missing one, goes to the password page.
                Dim pwType As String = Request.Cookies("login")("LoginType")
                If pwType = "UserPsw" Then
                    Response.Redirect("../UsbKey/PassWLogin.aspx")
                ElseIf pwType = "UsbKey" Then
                    Response.Redirect("../UsbKey/USBKeyLogin.aspx")
                Else
                    Response.Redirect("../UsbKey/PassWLogin.aspx")
                End If

            Else
                ' Without a login cookie the password page is used.
                Response.Redirect("../UsbKey/PassWLogin.aspx")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Query-string login. It decrypts the connection and user parameters, hashes the password,
    ''' resolves the user ID, and loads the menu version. It then verifies the user, fills ClsPub
    ''' with the session values that Page_Load's shortcut later checks, writes the persistent login
    ''' cookie, and redirects.
    ''' </summary>
    Private Sub outSideLogin()
        Dim sv As String = Request.QueryString("svn")
        Dim db As String = Request.QueryString("dbn")
        Dim mrolusr As String = Request.QueryString("rolusr")
        Dim mrolpsw As String = Request.QueryString("rolpsw")
        Dim mname As String = Request.QueryString("x1")
        Dim rpc As String = Request.QueryString("rpc")
        Dim mpassw As String = Request.QueryString("x2")
        ' The session value is read here, before Session.Clear at 132 would erase it.
        If mpassw Is Nothing Then mpassw = CStr(Session("x2")) '003 loginCls的登录：密码在会话中
        Dim mpass As String
        Dim ActiveX As String = Request.QueryString("act")

        ' ActiveX falls back from the act parameter to the login cookie's ActiveX subkey and then
        ' to "false". A missing query value compares equal to "" in VB, so it also falls back, and
        ' ActiveX is never Nothing afterwards.
        If ActiveX = "" Then
            If Request.Cookies("login") IsNot Nothing AndAlso Not Request.Cookies("login")("ActiveX") Is Nothing Then
                ActiveX = Request.Cookies("login")("ActiveX")
            Else
                ActiveX = "false"
            End If
        End If

        ' Each encrypted query value is passed through ClsPub.DecryptDES with the same key string.
        sv = ClsPub.DecryptDES(sv, "YOUR_KEY")
        db = ClsPub.DecryptDES(db, "YOUR_KEY")

        mrolusr = ClsPub.DecryptDES(mrolusr, "YOUR_KEY")
        mrolpsw = ClsPub.DecryptDES(mrolpsw, "YOUR_KEY")

        mname = ClsPub.DecryptDES(mname, "YOUR_KEY")
        mpassw = ClsPub.DecryptDES(mpassw, "YOUR_KEY")
        ' Only a missing svn switches server, database and role credentials to the [login] INI
        ' values; user name and password still come from the request or session.
        If Request.QueryString("svn") Is Nothing Then '003 loginCls的登录不传服务器、数据库和角色：取SysInitVal.ini
            sv = ClToMod.sGetINI(inifilePath, "login", "ServerName", "")
            db = ClToMod.sGetINI(inifilePath, "login", "DataBaseName", "")
            mrolusr = ClToMod.sGetINI(inifilePath, "login", "RoleName", "")
            mrolpsw = ClToMod.sGetINI(inifilePath, "login", "RolePassword", "")
        End If

        ' The MD5 hash is returned as a hexadecimal string. This same string is checked by IsUser,
        ' stored in ClsPub.Password, and encrypted into the cookie.
        mpass = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(mpassw, _
     "MD5")
        Session.Clear()

        ' Connection settings are trimmed before use, and the same trimmed values are later stored
        ' in ClsPub.
        Dim clTD As New ZaltaTro.ClTo_C.Cls_ConnectDb
        clTD.ServerName = Trim(sv)
        clTD.DatabaseName = Trim(db)
        clTD.User_uid = Trim(mrolusr)
        clTD.User_Pwd = Trim(mrolpsw)
        '打开数据库连接
        Dim csql As New SqlClient.SqlConnection
        Dim NameUID As Integer
        Dim clIn As New ZaltaTro.ClTo_I.Cls_IsUserName
        ' A failure in connecting, looking up the name, querying the menu, or converting Sequence
        ' to Int16 (for example, a value above 32767) leads to err=7. The redirect in the Catch
        ' ends the response, so the steps below never see a failed connection.
        Try
            ClsPub.sUserVer = ClToMod.sGetINI(inifilePath, "login", "SysVerName", "")
            csql = clTD.Connect
            Dim Dtemp As New DataTable
            clIn.UserName = mname
            ' The lookup password carries a ",###LOGIN" suffix, and that suffixed value is also
            ' passed on to getRightMenu.
            clIn.Password = mpass & ",###LOGIN"
            NameUID = clIn.IsUserName(csql)
            Dtemp = clPub.getRightMenu(csql, NameUID, clIn.Password, "DB,1", 999, False)
            If Not Dtemp Is Nothing AndAlso Dtemp.Rows.Count > 0 Then
                ' Only the first row's Sequence is used. An empty or missing table leaves
                ' ClsPub.nUserVer unchanged.
                ClsPub.nUserVer = CType(Dtemp.Rows(0)("Sequence"), Int16)
            End If
        Catch
            If csql IsNot Nothing Then csql.Close()
            Response.Redirect("err.aspx?err=7")
        End Try

        Dim clUid As New ZaltaTro.ClTo_I.Cls_IsUser
        clUid.OperationUid = NameUID
        clUid.Password = mpass
        ' A result of 0 from IsUser rejects the login with err=8 after closing the connection.
        Dim vInt As Integer = clUid.IsUser(csql)
        If vInt = 0 Then
            csql.Close()
            Response.Redirect("err.aspx?err=8")
        Else

            Dim GetUserName As New ZaltaTro.ClTo_G.Cls_GetUserName
            GetUserName.OperationUid = NameUID
            GetUserName.GetUserName(csql)
            Dim vTmps As String = GetUserName.UserCName
            ' When no display name is stored, the login name is shown instead.
            If vTmps = "" Then vTmps = mname
            '判断编号是否含公司信息
            If InStr(1, vTmps, "\") > 0 Then
                ' Only text after the first backslash is kept. For example, "AB\CD" gives InStr 3,
                ' so Mid starts at 4 and yields "CD"; "A\B\C" yields "B\C".
                ClsPub.curCName = Mid(vTmps, InStr(1, vTmps, "\") + 1)
            Else
                ClsPub.curCName = vTmps
            End If

            ClsPub.SV = Trim(sv)
            ClsPub.DB = Trim(db)
            ClsPub.curSV = Trim(sv)
            ClsPub.curDB = Trim(db)
            ClsPub.RoleUsr = Trim(mrolusr) '写入角色用户名密码
            ClsPub.RolePwd = Trim(mrolpsw)
            ClsPub.curName = mname  '写入系统用户名
            ClsPub.OperationUid = NameUID
            ClsPub.Password = mpass
            ClsPub.curUID = NameUID '写入系统用户ID
            Dim gTag As New GARRAVEXLibrary.UserConfig
            ClsPub.DolikeTag = gTag.DolikeTag

            ClsPub.nVsNum = clPub.GetVsNumType(csql)

            ' The page's clPub keeps a reference to this connection, which is closed at 233 before
            ' the redirect.
            clPub.cnQuatatix = csql

            ' CBool accepts "True"/"False" text in any case, or numeric text.
            ClsPub.HasActiveX = CBool(ActiveX)


            Dim clUC As New GARRAVEXLibrary.UserConfig
            ClsPub.DolikeTag = clUC.DolikeTag

            Dim rawUrl As String
            Dim appPath As String
            ' The cookie path is located in upper-cased copies but cut from the original RawUrl,
            ' so the path keeps the request's own casing. For example, RawUrl "/MyApp/login.aspx"
            ' with ApplicationPath "/myapp" gives index 0 and length 6, so the path is "/MyApp".
            rawUrl = Request.RawUrl.ToUpper
            appPath = Request.ApplicationPath.ToUpper
            ' The name is URL-encoded as GB2312 before encryption, so cookie x1 holds the
            ' encrypted encoded form.
            mname = System.Web.HttpUtility.UrlEncode(mname, System.Text.Encoding.GetEncoding("GB2312"))

            Dim objCookie As New HttpCookie("login")
            ' The cookie persists for 999 days and is marked Secure only when this request itself
            ' arrived over HTTPS.
            objCookie.Expires = DateTime.Now.AddDays(999)
            objCookie.HttpOnly = True
            objCookie.Secure = Request.IsSecureConnection
            objCookie.Path = Request.RawUrl.Substring(rawUrl.IndexOf(appPath), appPath.Length)
            objCookie.Values.Add("x1", ClsPub.EncryptDES(mname, "YOUR_KEY"))
            objCookie.Values.Add("x2", ClsPub.EncryptDES(mpass, "YOUR_KEY"))
            objCookie.Values.Add("x5", ClsPub.EncryptDES(CStr(NameUID), "YOUR_KEY")) '用户ID
            ' Because of the fallback at 107, this condition always holds and the ActiveX subkey
            ' is always written; the rpc subkey is written only when rpc was supplied.
            If ActiveX Is Nothing = False Then objCookie.Values.Add("ActiveX", ActiveX)
            If rpc Is Nothing = False Then objCookie.Values.Add("RemPwdC", rpc)
            Response.AppendCookie(objCookie)

            Dim pgPage As String = "manage.aspx"

            '主页集中     2010-08-06

            If Request.QueryString("Page") <> "" AndAlso IsLocalPage(Request.QueryString("Page")) Then
                pgPage = Request.QueryString("Page")
            End If

            If Request.QueryString("LoginType") <> "" AndAlso Request.QueryString("LoginType").ToString() = "USBKEYLOGIN" Then
                'USB KEY 登录标识
                Session("USBKEYLOGIN") = "true"
            End If
            csql.Close()
            Response.Redirect(pgPage)
        End If

    End Sub

#Region "$ON$CAS"

    ''' <summary>
    ''' Each CAS setting is read from the [CAS] INI section once and cached in Application state, so
    ''' later INI edits take effect only after the application restarts.
    ''' </summary>
    Private Function IniCAS(ByVal sName As String, ByVal sDefault As String) As String

        If HttpContext.Current.Application(sName) Is Nothing Then
            HttpContext.Current.Application(sName) = ClToMod.sGetINI(inifilePath, "CAS", sName, sDefault)
        End If
        Return HttpContext.Current.Application(sName).ToString()
    End Function
    Private Sub PageLoadCAS()

        ' CAS handling is skipped entirely unless the OPen setting converts to True.
        Dim OPen As Boolean = CBool(IniCAS("OPen", "False"))
        If OPen = False Then Exit Sub
        Dim CASHOST As String = IniCAS("CASHOST", "https://sso.example:8443/cas/")

        ' ServicePointManager is process-wide, so this callback governs certificate checks for
        ' every outgoing request in the application, not just the CAS call.
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CheckValidationResult

        Dim ticket As String = Request.QueryString("ticket")

        'service参数的值会传递到CAS Server端，在ST认证合法后会构建一个重定向的URL，
        'Location:service?ticket=ST-XXXXXXXX，所以service的取值至关重要。
        'GetLeftPart 将资源标识符的一部分放回到 Uri，不需要包括$url?后面的参数，例如: $url?id=sssd&type=menu
        'System.Uri.UriPartial枚举参数，Authority 域名加端口号 可用于获取主机名,Path
        Dim service As String = Request.Url.GetLeftPart(UriPartial.Path)

        ' With no ticket, the browser is sent to the CAS login page, which returns here with a
        ' ticket appended to service.
        If ticket Is Nothing OrElse ticket.Length = 0 Then
            ' This is the first time through - redirect to CAS
            Dim redirect As String = CASHOST + "login?service=" + service
            Response.Redirect(redirect)
        Else
            ' Validate the Service Ticket
            Dim validateUrl As String = CASHOST + "serviceValidate?ticket=" + HttpUtility.UrlEncode(ticket) + "&service=" + service
            ' The ticket is validated with a server-side GET to serviceValidate, and the whole XML
            ' body is read into a string.
            Dim net As System.Net.WebClient = New System.Net.WebClient()
            Dim sr As StreamReader = New StreamReader(net.OpenRead(validateUrl))

            Dim casResponse As String = sr.ReadToEnd
            sr.Close()

            ' Setup the XML parser
            Dim nameTable As New Xml.NameTable
            'System.Xml.XmlNameTable负责Xml的属性名称，元素名称，命名空间
            Dim mgr As New Xml.XmlNamespaceManager(nameTable)
            'System.Xml.XmlNamespaceManager类管理当前操作中的命名空间的范围
            Dim parserContext As New Xml.XmlParserContext(Nothing, mgr, Nothing, Xml.XmlSpace.None)
            'System.Xml.XmlParserContext封装分析Xml文档片段时所必需的信息
            Dim xr As New Xml.XmlTextReader(casResponse, System.Xml.XmlNodeType.Element, parserContext)
            ' With DTD processing prohibited, a DOCTYPE in the response raises an XmlException,
            ' and with no resolver, no external resources are loaded.
            xr.DtdProcessing = Xml.DtdProcessing.Prohibit
            xr.XmlResolver = Nothing
            'Xml文档的阅读器 

            Dim UserName As String = Nothing

            'System.Xml.XmlSpace 确定 XML 空白处理 Default Preserve
            'System.Xml.XmlNodeType.Element类型

            While xr.Read()
                'XmlReader.Read读取流中的下一个节点
                If xr.IsStartElement() = True Then
                    'XmlReader.IsStartElement 测试当前内容节点是否为开始标记或空元素标记。 
                    Dim element As String = xr.LocalName
                    'XmlNode.LocalName 节点的本地名称

                    If element = "user" Then
                        ' Matching uses LocalName, so a prefixed element such as cas:user also
                        ' matches. If several user elements occur, the last one read wins.
                        UserName = xr.ReadString()
                    End If
                End If
            End While
            xr.Close()

            ' With no user element, for example a failure response, a message is written and the
            ' response ends.
            If UserName Is Nothing Then
                Response.Write("CAS returned to this application, but then refused to validate your identity.")
                Response.[End]()
            Else
                ' If this was successful, 
                ' do your login - bypassing passwords ...
                ' 
                UserLoad(UserName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Logs in the CAS-authenticated name without a password. The [login] INI values are stored in
    ''' ClsPub, but the database connection comes from GetSqlDBconn instead. An unknown name falls
    ''' back to the "Anyone" account, and the rest mirrors outSideLogin's session, cookie and
    ''' redirect steps.
    ''' </summary>
    Private Sub UserLoad(ByVal UserName As String)
        Dim sv As String = ClToMod.sGetINI(inifilePath, "login", "ServerName", "")
        Dim db As String = ClToMod.sGetINI(inifilePath, "login", "DataBaseName", "")
        Dim mrolusr As String = ClToMod.sGetINI(inifilePath, "login", "RoleName", "")
        Dim mrolpsw As String = ClToMod.sGetINI(inifilePath, "login", "RolePassword", "")

        '记录初始
        ClsPub.SV = Trim(sv)
        ClsPub.DB = Trim(db)
        ClsPub.curSV = Trim(sv)
        ClsPub.curDB = Trim(db)
        ClsPub.RoleUsr = Trim(mrolusr) '写入角色用户名密码
        ClsPub.RolePwd = Trim(mrolpsw)
        ClsPub.curName = UserName  '写入系统用户名

        Dim clIn As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim clU As New GARRAVEX.UserConn.UserConn
        Dim csql As SqlClient.SqlConnection
        ' Unlike outSideLogin, the lookups here use this connection and not one built from the INI
        ' values read above.
        csql = clU.GetSqlDBconn
        '验证用户，返回用户ID
        clIn.UserName = UserName
        clIn.Password = ""
        ' RPW is set to the MD5 hex of a fixed string, and after IsUserName the stored password
        ' hash is read back from clIn.UPW.
        clIn.RPW = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("RPW_SECRET_PLACEHOLDER", "MD5")
        Dim NameUID As Integer
        Dim NamePass As String

        NameUID = clIn.IsUserName(csql)
        NamePass = clIn.UPW
        ' A user ID of 0 means the name was not found. The login then resolves "Anyone" with the
        ' MD5 of an empty string, while ClsPub.curName keeps the CAS name set at 332.
        If NameUID = 0 Then
            clIn.UserName = "Anyone"
            clIn.Password = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
            NameUID = clIn.IsUserName(csql)
            NamePass = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
        End If


        Try
            ClsPub.sUserVer = ClToMod.sGetINI(inifilePath, "login", "SysVerName", "")
            Dim Dtemp As New DataTable
            ' The menu lookup uses the CAS name again, so MenuUID may differ from NameUID when the
            ' Anyone fallback was taken.
            clIn.UserName = UserName
            clIn.Password = NamePass & ",###LOGIN"
            Dim MenuUID As Integer = clIn.IsUserName(csql)
            Dtemp = clPub.getRightMenu(csql, MenuUID, clIn.Password, "DB,1", 999, False)
            If Not Dtemp Is Nothing AndAlso Dtemp.Rows.Count > 0 Then
                ClsPub.nUserVer = CType(Dtemp.Rows(0)("Sequence"), Int16)
            End If
        Catch
            ' As in outSideLogin, any failure here closes the connection and redirects to err=7,
            ' ending the response.
            csql.Close()
            Response.Redirect("err.aspx?err=7")
        End Try

        '记录变参
        ClsPub.OperationUid = NameUID
        ClsPub.Password = NamePass
        ClsPub.curUID = NameUID '写入系统用户ID
        Dim gTag As New GARRAVEXLibrary.UserConfig
        ClsPub.DolikeTag = gTag.DolikeTag

        ClsPub.nVsNum = clPub.GetVsNumType(csql)

        ' CAS logins always record ActiveX as available, matching the "True" cookie subkey below.
        ClsPub.HasActiveX = True

        Dim clUC As New GARRAVEXLibrary.UserConfig

        csql.Close()

        Dim objCookie As New HttpCookie("login")
        objCookie.Expires = DateTime.Now.AddDays(999)
        objCookie.HttpOnly = True
        objCookie.Secure = Request.IsSecureConnection
        Dim rawUrl As String = Request.RawUrl.ToUpper
        Dim appPath As String = Request.ApplicationPath.ToUpper
        ' The path is built the same way as in outSideLogin. With ApplicationPath "/", the path
        ' becomes "/".
        objCookie.Path = Request.RawUrl.Substring(rawUrl.IndexOf(appPath), appPath.Length)
        objCookie.Values.Add("x1", ClsPub.EncryptDES(UserName, "YOUR_KEY"))
        objCookie.Values.Add("x2", ClsPub.EncryptDES(NamePass, "YOUR_KEY"))
        objCookie.Values.Add("x5", ClsPub.EncryptDES(CStr(NameUID), "YOUR_KEY")) '用户ID
        objCookie.Values.Add("ActiveX", CStr(True))
        Response.AppendCookie(objCookie)

        Dim pgPage As String = "manage.aspx"

        If Request.QueryString("Page") <> "" AndAlso IsLocalPage(Request.QueryString("Page")) Then
            pgPage = Request.QueryString("Page")
        End If

        Response.Redirect(pgPage)
    End Sub

    ''' <summary>
    ''' Accepts only relative targets. Backslashes are first turned into slashes, so "/\host"
    ''' becomes "//host" and is rejected like any protocol-relative URL. Absolute URIs are rejected,
    ''' as is any colon before the first "/", "?" or "#". For example, "manage.aspx?a=1:2" has head
    ''' "manage.aspx" and passes, while "x:y" is rejected.
    ''' </summary>
    Friend Shared Function IsLocalPage(ByVal url As String) As Boolean
        If String.IsNullOrEmpty(url) Then Return False
        Dim s As String = url.Trim().Replace("\", "/")
        If s.StartsWith("//") Then Return False
        Dim u As Uri = Nothing
        If Uri.TryCreate(s, UriKind.Absolute, u) Then Return False
        Dim cut As Integer = s.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
        Dim head As String = If(cut >= 0, s.Substring(0, cut), s)
        Return head.IndexOf(":"c) < 0
    End Function

#End Region

    ''' <summary>
    ''' Uses the first 8 characters of the key as UTF-8 bytes and returns Base64. Any exception,
    ''' such as a key shorter than 8 characters or one whose 8 characters encode to more than 8
    ''' bytes, returns the input unchanged.
    ''' </summary>
    Public Function EncryptDES(ByVal encryptString As String, ByVal encryptKey As String) As String
        Dim retval As String
        Try
            Dim rgbKey As Byte() = Encoding.UTF8.GetBytes(encryptKey.Substring(0, 8))
            Dim rgbIV As Byte() = Keys
            Dim inputByteArray As Byte() = Encoding.UTF8.GetBytes(encryptString)
            Dim dCSP As New DESCryptoServiceProvider()
            Dim mStream As New MemoryStream()
            Dim cStream As New CryptoStream(mStream, dCSP.CreateEncryptor(rgbKey, rgbIV), CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            cStream.FlushFinalBlock()
            retval = Convert.ToBase64String(mStream.ToArray())
        Catch
            retval = encryptString
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Uses the whole key, so it must encode to exactly 8 UTF-8 bytes. Input that is not valid
    ''' Base64, or that fails to decrypt, is returned unchanged.
    ''' </summary>
    Public Function DecryptDES(ByVal decryptString As String, ByVal decryptKey As String) As String
        Dim retval As String
        Try
            Dim rgbKey As Byte() = Encoding.UTF8.GetBytes(decryptKey)
            Dim rgbIV As Byte() = Keys
            Dim inputByteArray As Byte() = Convert.FromBase64String(decryptString)
            Dim DCSP As New DESCryptoServiceProvider()
            Dim mStream As New MemoryStream()
            Dim cStream As New CryptoStream(mStream, DCSP.CreateDecryptor(rgbKey, rgbIV), CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            cStream.FlushFinalBlock()
            retval = Encoding.UTF8.GetString(mStream.ToArray())
        Catch
            retval = decryptString
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Registered at 254. It accepts a server certificate only when no SSL policy error was
    ''' reported.
    ''' </summary>
    Public Function CheckValidationResult(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal errors As System.Net.Security.SslPolicyErrors) As Boolean
        Return errors = System.Net.Security.SslPolicyErrors.None
    End Function

End Class

''' <summary>
''' Implements the older ICertificatePolicy interface and accepts a certificate only when the
''' problem code is 0.
''' </summary>
Public Class MyPolicy
    Implements System.Net.ICertificatePolicy

    Public Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal request As System.Net.WebRequest, ByVal certificateProblem As Integer) As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
        Return certificateProblem = 0
    End Function

End Class
