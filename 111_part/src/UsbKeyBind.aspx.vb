Imports System
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Web.Security
Imports System.Security
Imports System.Security.Cryptography
Imports ZaltaTro
Imports System.Web.HttpRequest

''' <summary>
''' Binds a USB key to a user account: the page first checks a captcha and the user's name and
''' password, then stores a hash derived from the key's number as that user's new password.
''' </summary>
Public Class UsbKey_UsbKeyBind
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text4 As System.Web.UI.HtmlControls.HtmlInputPassword
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Password1 As System.Web.UI.HtmlControls.HtmlInputPassword
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Login As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PinStr As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents UsbkeyNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents JavaScriptText As System.Web.UI.WebControls.Label
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' These paths are built once per page instance from the physical root of the current request,
    ''' so the settings file is always looked for in the application's root folder.
    ''' </summary>
    Dim DirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
    Dim DPath As String = DirInfo.FullName
    Dim inifilePath As String = DPath & "\SysInitVal.ini"
    ''' <summary>
    ''' Wraps the given script text in a script block; the result is placed in the JavaScriptText
    ''' label so that alerts run when the page is sent back to the browser.
    ''' </summary>
    Public Function AddJavaScript(ByVal Script As String) As String 'AddJavaScript 合成script脚本
        Dim strhtml As String = "<script language=""javascript"">" & vbCr
        strhtml = strhtml & Script & vbCr
        strhtml = strhtml & "</script>"
        AddJavaScript = strhtml

    End Function
    ''' <summary>
    ''' Used as the IV for every call to EncryptDES; because it is Shared, all page instances use
    ''' the same bytes.
    ''' </summary>
    Private Shared Keys() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    ''' <summary>
    ''' Returns the Base64 ciphertext of the UTF-8 bytes of the input, using only the first 8
    ''' characters of the key as the DES key.
    ''' </summary>
    Function EncryptDES(ByVal encryptString As String, ByVal encryptKey As String) As String
        Try

            ' A key shorter than 8 characters makes Substring throw; the Catch then returns the
            ' input unchanged, not encrypted.
            Dim RgbKey() As Byte = System.Text.Encoding.UTF8.GetBytes(encryptKey.Substring(0, 8))
            Dim RgbIV() As Byte = Keys
            Dim InputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(encryptString)
            Dim Des As DESCryptoServiceProvider = New DESCryptoServiceProvider

            'Des.CreateEncryptor() 创建对称数据的加密器对象。
            'CreateEncryptor(Byte(),Byte())使用指定的 密钥 和 初始化向量(IV)，创建对称数据的加密器对象

            '创建流，该流将使用某一特殊的转换其中数据可以被链接起来
            '设置流的读写
            Dim MStream As New MemoryStream()
            Dim StreamWriter As CryptoStream = New CryptoStream(MStream, Des.CreateEncryptor(RgbKey, RgbIV), System.Security.Cryptography.CryptoStreamMode.Write)

            '通过将流传送到 CryptoStream 对象中
            '更新当前 CryptoStream.
            StreamWriter.Write(InputByteArray, 0, InputByteArray.Length)
            '不能再将数据写入当前 CryptoStream.
            StreamWriter.FlushFinalBlock()
            ' ToArray is read only after FlushFinalBlock, so the padded last block is included in
            ' the output.
            EncryptDES = Convert.ToBase64String(MStream.ToArray)


        Catch
            EncryptDES = encryptString

        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the captcha, the user lookup and the password check all pass; on
    ''' success it also fills the ClsPub fields, logs the login and writes the "login" cookie.
    ''' </summary>
    Function CheckUser() As Boolean
        Dim uName As String
        Dim CheckCodeText As String
        Dim ps As String
        Dim UName2 As String
        Dim userid As Integer
        ' The input is upper-cased before a binary StrComp, so a lower-case entry still matches a
        ' code stored in upper case in the session.
        CheckCodeText = UCase(Text2.Value)
        If Session("numcode") Is Nothing OrElse StrComp(CheckCodeText, Session("numcode")) <> 0 Then
            JavaScriptText.Text = AddJavaScript("alert(""验证码错误"");")
            CheckUser = False
            Exit Function
        End If
        '验证码校验完成
        Dim UserLoginit2 As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        '登陆验证
        uName = Text1.Value
        ps = Text4.Value
        UName2 = ""
        Dim UserLoginit As ZaltaTro.ClTo_I.Cls_IsUser
        ' Connection and role settings are read from the [login] section of SysInitVal.ini into
        ' ClsPub before any database call is made.
        ClsPub.SV = ClToMod.sGetINI(inifilePath, "login", "ServerName", "") 'USBCHECK
        ClsPub.DB = ClToMod.sGetINI(inifilePath, "login", "DataBaseName", "")
        ClsPub.RoleUsr = ClToMod.sGetINI(inifilePath, "login", "RoleName", "")
        ClsPub.RolePwd = ClToMod.sGetINI(inifilePath, "login", "RolePassword", "")
        ClsPub.sUserVer = ClToMod.sGetINI(inifilePath, "login", "SysVerName", "") '是否离线标识
        ClsPub.curSV = ClsPub.SV 'USBCHECK
        ClsPub.curDB = ClsPub.DB
        ClsPub.HasActiveX = False ' USBCHECK
        Dim SetCfg As GARRAVEXLibrary.UserConfig
        Dim bql As ClsPub
        Dim SqlConn As SqlClient.SqlConnection
        SetCfg = New GARRAVEXLibrary.UserConfig
        bql = New ClsPub()
        SqlConn = UserConn.GetSqlDBconn()
        ClsPub.DolikeTag = SetCfg.DolikeTag
        ClsPub.nVsNum = bql.GetVsNumType(SqlConn)

        ' The plain password is reduced to its MD5 hex string; this value, not the typed text, is
        ' what is checked, kept in ClsPub and put in the cookie.
        UName2 = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(ps, "MD5")
        Try
            Dim RightData As New DataTable
            UserLoginit2.UserName = uName
            ' For the name lookup, the hash is sent with ",###LOGIN" appended; the later IsUser
            ' check gets the bare hash.
            UserLoginit2.Password = UName2 & ",###LOGIN"
            userid = UserLoginit2.IsUserName(SqlConn)
            '取系统最高权限
            RightData = bql.getRightMenu(SqlConn, userid, UserLoginit2.Password, "DB,1", 999, False)
            If Not (RightData Is Nothing) And RightData.Rows.Count > 0 Then
                ClsPub.nUserVer = RightData.Rows(0)("Sequence")
            End If
        Catch
            ' An exception here only shows an alert; execution goes on to IsUser, with userid left
            ' at whatever it held when the exception was thrown (0 if IsUserName never returned).
            JavaScriptText.Text = AddJavaScript("alert(""数据库设置错误"");")
        End Try
        UserLoginit = New ZaltaTro.ClTo_I.Cls_IsUser
        UserLoginit.OperationUid = userid
        UserLoginit.Password = UName2
        Dim LoginFlag As Integer
        LoginFlag = UserLoginit.IsUser(SqlConn)
        ' A flag of 0 means the user was rejected; the connection is closed before leaving,
        ' because the success path closes it only at the end.
        If LoginFlag = 0 Then
            JavaScriptText.Text = AddJavaScript("alert(""用户名或密码错误"");")
            CheckUser = False
            If Not (SqlConn Is Nothing) Then
                SqlConn.Close()
            End If
            Exit Function
        End If

        Dim UserLoginName As New ZaltaTro.ClTo_G.Cls_GetUserName
        Dim CName As String
        UserLoginName.OperationUid = userid
        UserLoginName.GetUserName(SqlConn)
        CName = UserLoginName.UserCName  '取用户中文名
        If CName = "" Then
            CName = uName
        End If
        ' Keeps only the text after the first backslash, so a name such as "A\B" is shown as "B".
        If InStr(1, CName, "\") > 0 Then
            ClsPub.curCName = Mid(CName, InStr(1, CName, "\") + 1)
        Else
            ClsPub.curCName = CName
        End If

        ClsPub.curName = Trim(uName)
        ClsPub.OperationUid = userid '全局变量
        ClsPub.curUID = userid
        ClsPub.Password = UName2
        Dim LoginUserInfo As New LoginUser
        LoginUserInfo.Uid = userid
        LoginUserInfo.StartTime = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
        LoginUserInfo.OnlineStatus = 1
        Dim LoginTable As DataTable
        Dim LoginLog As New LoginInfo
        LoginTable = LoginLog.LogIn(LoginUserInfo)
        If LoginTable IsNot Nothing AndAlso LoginTable.Rows.Count > 0 Then
            LoginUserInfo.Lid = CInt(LoginTable.Rows(0)("lid"))
        End If
        ' The name is URL-encoded as GB2312 before it is encrypted into the cookie; CookieLoad
        ' reverses this by decrypting and then URL-decoding with the same encoding.
        uName = HttpUtility.UrlEncode(uName, System.Text.Encoding.GetEncoding("GB2312"))


        Dim xcurUrl As String
        Dim xcurRoot As String
        Dim xcurCookie As HttpCookie
        xcurUrl = Me.Request.RawUrl.ToUpper
        xcurRoot = Me.Request.ApplicationPath.ToUpper
        xcurCookie = New HttpCookie("login")
        xcurCookie.Expires = System.DateTime.Now.AddDays(999)
        xcurCookie.HttpOnly = True
        xcurCookie.Secure = Me.Request.IsSecureConnection
        ' Cuts the application root out of the raw URL while keeping its original letter case; for
        ' RawUrl "/App/UsbKey/UsbKeyBind.aspx" and root "/APP" the path becomes "/App". If the
        ' root is not found, IndexOf returns -1 and Substring throws.
        xcurCookie.Path = Me.Request.RawUrl.Substring(xcurUrl.IndexOf(xcurRoot), xcurRoot.Length)
        ' The values use ClsPub.EncryptDES with the "WEBKEY01" key, which CookieLoad must decrypt
        ' with the same key, not this page's own EncryptDES.
        xcurCookie.Values.Add("x1", ClsPub.EncryptDES(uName, "WEBKEY01"))
        xcurCookie.Values.Add("x2", ClsPub.EncryptDES(UName2, "WEBKEY01"))
        xcurCookie.Values.Add("x5", ClsPub.EncryptDES(CStr(userid), "WEBKEY01"))
        xcurCookie.Values.Add("ActiveX", False)
        xcurCookie.Values.Add("RemPwdC", False)
        xcurCookie.Values.Add("RemUser", True)
        Response.AppendCookie(xcurCookie)
        If Not (SqlConn Is Nothing) Then
            SqlConn.Close()
        End If
        CheckUser = True


    End Function
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Button2.Attributes.Add("onclick", "ChPin(); " + ClientScript.GetPostBackEventReference(Button2, "Click") + ";this.disabled=true;")
        If Not (Page.IsPostBack) Then
            '根据用户登录信息加载默认的用户名
            CookieLoad()
        End If
    End Sub
    ''' <summary>
    ''' Fills the user name box from the x1 value of the "login" cookie; any decode or decrypt error
    ''' is swallowed and the box is left empty.
    ''' </summary>
    Public Sub CookieLoad()
        Dim Rusr As String
        Try
            If Not Request.Cookies("login") Is Nothing Then
                Rusr = Request.Cookies("login")("x1")
                Rusr = ClsPub.DecryptDES(Rusr, "WEBKEY01")
                Text1.Value = HttpUtility.UrlDecode(Rusr, System.Text.Encoding.GetEncoding("GB2312")) 'USBCHECK
            End If

        Catch
        End Try
    End Sub

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' PinStr is filled by the browser script; only "true" goes on to the user check, and every
        ' other value, known or unknown, ends the handler with no change.
        If PinStr.Value = "none" Then
            JavaScriptText.Text = AddJavaScript("alert(""加载控件失败!"");")
            Exit Sub
        ElseIf PinStr.Value = "false" Then
            ' GetUserpinInfo() is a browser-side function, so the number of allowed attempts is
            ' put into the alert on the client.
            JavaScriptText.Text = AddJavaScript("alert(""Pin码错误!连续输入""+GetUserpinInfo()+""次错误的Pin码后3Hmis加密锁锁死!"");")
            Exit Sub
        ElseIf PinStr.Value = "true" Then
            ' CheckUser shows its own alert on failure, so this branch only has to stop the
            ' handler.
            If CheckUser() Then
                '校验通过才能绑定
            Else
                '校验失败不能绑定
                Exit Sub
            End If
        ElseIf PinStr.Value = "VALMENIXKEY" Then
            JavaScriptText.Text = AddJavaScript("alert(""只能绑定3Hmis专用的加密锁!!"");")
            Exit Sub
        Else
            Exit Sub
        End If
        '如果密码过了的话进行绑定
        Dim UserNameAES As String
        Dim UserNameMD5 As String
        Dim UserpasswordMD5 As String

        ' The key number from the hidden field is encrypted with "USBKEY01" and then MD5-hashed;
        ' this hash becomes the account's new stored password.
        UserNameAES = EncryptDES(UsbkeyNo.Value, "USBKEY01")
        UserNameMD5 = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(UserNameAES, "MD5")
        UserpasswordMD5 = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Text4.Value, "MD5")

        Dim UpdatePassword As New ZaltaTro.ClTo_U.Cls_UpdatePassword
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection
        SqlConn = UserConn.GetSqlDBconn()
        '编号是16个字节的，使用秘钥认证
        UpdatePassword.NewPassword = UserNameMD5
        ' Finally closes the connection even if the update throws; that exception still leaves the
        ' handler, so ClsPub.Password and the success alert are set only after a successful
        ' update.
        Try
            UpdatePassword.UpdatePassword(SqlConn)
        Finally
            SqlConn.Close()
        End Try
        ClsPub.Password = UserNameMD5
        ' After the alert is closed, the script clicks the element with id LoginPage through the
        ' page's $ helper to go back to the login view.
        JavaScriptText.Text = AddJavaScript("alert(""绑定成功!按确定回到登录界面!"");$(""LoginPage"").click();")
    End Sub
End Class
