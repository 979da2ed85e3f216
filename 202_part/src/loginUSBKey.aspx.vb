Imports System.Data.SqlClient
Imports GARRAVEX.UserConn.UserConn
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports ZaltaTro.ClTo_I
Imports GARRAVEXLibrary.UserConfig
''' <summary>
''' Logs a user in with a USB key: a client-side PIN check reports its outcome in PinStr, and on
''' success the key number in UsbkeyNo, not a typed password, is turned into the password hash. The
''' user is then looked up, application-wide ClsPub settings are filled, a "login" cookie is written
''' and the browser is redirected.
''' </summary>
Public Class MisFrame_USBKeyLogin
    Inherits System.Web.UI.Page

    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text4 As System.Web.UI.HtmlControls.HtmlInputPassword
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents rpCheck As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Login As System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Read by Button1_ServerClick, where "none", "false" or "true" selects the branch; any other
    ''' value, including empty, matches no Case and the postback does nothing.
    ''' </summary>
    Protected WithEvents PinStr As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Source of the credential: EncryptDES and then an MD5 hash of this value form the password
    ''' that is checked against the database.
    ''' </summary>
    Protected WithEvents UsbkeyNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents JavaScriptText As System.Web.UI.WebControls.Label
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Instance field initializers run for each page object and read the current request, so the
    ''' INI path always points at SysInitVal.ini in the application's physical root.
    ''' </summary>
    Dim DirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
    Dim DPath As String = DirInfo.FullName
    Dim inifilePath As String = DPath + "\SysInitVal.ini"

    ''' <summary>
    ''' Eight bytes because DES needs an 8-byte initialization vector; EncryptDES uses it for every
    ''' call.
    ''' </summary>
    Private Shared Keys() As Byte = New Byte() {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}

    Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
        ' Only on the first GET, so values the user typed are not overwritten on postback.
        If Page.IsPostBack = False Then
            CookieLoad()
        End If
    End Sub
    ''' <summary>
    ''' Restores the remembered user name and the ActiveX choice from the "login" cookie. Any
    ''' exception, such as an undecryptable value or a flag that won't convert to Boolean, is
    ''' swallowed and the rest of the restore is skipped, but the client-side handlers below are
    ''' still attached. Button2 also calls this.
    ''' </summary>
    Public Sub CookieLoad()
        Try
            If Not Request.Cookies("login") Is Nothing Then
                If Not Request.Cookies("login")("RemUser") Is Nothing Then
                    Dim tmpStr As String
                    tmpStr = Request.Cookies("login")("x1")
                    tmpStr = ClsPub.DecryptDES(tmpStr, "<WEBKEY>")
                    ' Reverses the write order used at login: the name was GB2312 URL-encoded and
                    ' then encrypted, so here it is decrypted first and then URL-decoded.
                    Text1.Value = System.Web.HttpUtility.UrlDecode(tmpStr, System.Text.Encoding.GetEncoding("GB2312"))
                    rpCheck.Checked = Request.Cookies("login")("RemUser")
                End If
                If Not Request.Cookies("login")("ActiveX") Is Nothing Then
                    CheckBox1.Checked = Request.Cookies("login")("ActiveX")
                End If
            End If
        Catch
        End Try
        CheckBox1.Attributes.Add("onclick", "javascript:AxThridLoad()")
        ' The click first runs ChPin(), then posts back as a Click on Button1, then disables the
        ' button so a second click can't post again.
        Button1.Attributes.Add("onclick", "ChPin();" & ClientScript.GetPostBackEventReference(Button1, "Click") & ";this.disabled=true; ;")
    End Sub

    ''' <summary>
    ''' The returned block is assigned to the JavaScriptText label, so the script runs when the
    ''' response page loads.
    ''' </summary>
    Function AddJavaScript(ByVal Script As String) As String
        Dim haveScript As String
        haveScript = "<script language=""javascript"">" & vbCr
        haveScript &= Script & vbCr
        haveScript &= "</script>"
        Return haveScript
    End Function

    ''' <summary>
    ''' The key is the UTF-8 bytes of the first 8 characters of encryptKey. A shorter key makes
    ''' Substring throw, and non-ASCII characters give more than 8 bytes, which DES rejects. Either
    ''' way the Catch returns the input unencrypted. Output is Base64 of the PKCS7-padded
    ''' ciphertext: a 5-byte input pads to 8 bytes, giving 12 characters, and an 8-byte input pads
    ''' to 16 bytes, giving 24.
    ''' </summary>
    Function EncryptDES(ByVal encryptString As String, ByVal encryptKey As String) As String
        Try
            Dim rgbKey() As Byte = System.Text.Encoding.UTF8.GetBytes(encryptKey.Substring(0, 8))
            Dim rgbIV() As Byte = Keys
            Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(encryptString)
            Dim dCSP As New DESCryptoServiceProvider()
            Dim mStream As New System.IO.MemoryStream()
            Dim cStream As New CryptoStream(mStream, dCSP.CreateEncryptor(rgbKey, rgbIV), CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            cStream.FlushFinalBlock()
            Return Convert.ToBase64String(mStream.ToArray())
        Catch
            Return encryptString
        End Try
    End Function

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Select Case PinStr.Value
            Case "none"
                JavaScriptText.Text = AddJavaScript("alert(""加载控件失败!"");")
            Case "false"
                ' GetUserpinInfo() is inside the script text, so the browser evaluates it when the
                ' alert is built.
                JavaScriptText.Text = AddJavaScript("alert(""Pin码错误!连续输入""+GetUserpinInfo()+""次错误的Pin码后加密锁锁死!"");")
            Case "true"
                Dim strCode As String
                strCode = UCase(Text2.Value)
                ' The input is uppercased and compared binary, so it matches only a session code
                ' stored in uppercase. An expired session, where numcode is Nothing, always fails.
                If Session("numcode") Is Nothing OrElse StrComp(strCode, Session("numcode")) <> 0 Then
                    JavaScriptText.Text = AddJavaScript("alert(""验证码错误"");")
                    Exit Sub
                End If
                Dim UserName As New ZaltaTro.ClTo_I.Cls_IsUserName
                Dim clsuserconn As New GARRAVEX.UserConn.UserConn
                Dim Config As New GARRAVEXLibrary.UserConfig
                Dim psw As String
                Dim uid As Integer
                Dim UserNamestr As String
                UserNamestr = Text1.Value
                psw = EncryptDES(UsbkeyNo.Value, "<USBKEY>")
                Dim PassWord As String = ""
                ' These are set through the type name, so they are shared by every request in the
                ' application, not per session. They are filled before GetSqlDBconn is called, and
                ' a missing INI key yields "".
                ClsPub.SV = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "ServerName", "")
                ClsPub.DB = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "DataBaseName", "")
                ClsPub.RoleUsr = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "RoleName", "")
                ClsPub.RolePwd = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "RolePassword", "")
                ClsPub.sUserVer = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "SysVerName", "")
                ClsPub.curSV = ClsPub.SV
                ClsPub.curDB = ClsPub.DB
                ClsPub.HasActiveX = CheckBox1.Checked
                ClsPub.DolikeTag = Config.DolikeTag
                Dim pubObj As New ClsPub
                Dim MyCnn As SqlClient.SqlConnection
                MyCnn = clsuserconn.GetSqlDBconn
                ClsPub.nVsNum = pubObj.GetVsNumType(MyCnn)
                ' HashPasswordForStoringInConfigFile returns the MD5 digest as uppercase hex. The
                ' stored password is therefore the hash of the DES-encrypted key number.
                PassWord = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(psw, "MD5")
                Try
                    Dim lDt As New DataTable
                    UserName.UserName = UserNamestr
                    ' Only IsUserName and getRightMenu receive the ",###LOGIN" suffix; Cls_IsUser
                    ' below is given the bare hash.
                    UserName.Password = PassWord & ",###LOGIN"
                    uid = UserName.IsUserName(MyCnn)
                    lDt = pubObj.getRightMenu(MyCnn, uid, UserName.Password, "DB,1", 999, False)
                    If Not lDt Is Nothing AndAlso lDt.Rows.Count > 0 Then
                        ' The version number comes from the Sequence column of the first row; with
                        ' no rows it keeps its previous value.
                        ClsPub.nUserVer = lDt.Rows(0).Item("Sequence")
                    End If
                Catch
                    JavaScriptText.Text = AddJavaScript("alert(""数据库设置错误"");")
                    If Not MyCnn Is Nothing Then
                        MyCnn.Close()
                    End If
                    Exit Sub
                End Try
                Dim ClUserIs As New ZaltaTro.ClTo_I.Cls_IsUser
                Dim userFound As Integer
                Dim userCName As String
                ClUserIs.OperationUid = uid
                ClUserIs.Password = PassWord
                userFound = ClUserIs.IsUser(MyCnn)
                ' Zero means no matching user for this uid and hash.
                If userFound = 0 Then
                    JavaScriptText.Text = AddJavaScript("alert(""用户名或密码错误"");")
                    If Not MyCnn Is Nothing Then
                        MyCnn.Close()
                    End If
                    Exit Sub
                End If
                Dim clgetusername As New ZaltaTro.ClTo_G.Cls_GetUserName
                clgetusername.OperationUid = uid
                clgetusername.GetUserName(MyCnn)
                userCName = clgetusername.UserCName
                If userCName = "" Then
                    userCName = UserNamestr
                End If
                ' Keeps the text after the first backslash, so "DOMAIN\alice" becomes "alice".
                If InStr(1, userCName, "\") > 0 Then
                    ClsPub.curCName = Mid(userCName, InStr(1, userCName, "\") + 1)
                Else
                    ClsPub.curCName = userCName
                End If
                ClsPub.curName = Trim(UserNamestr)
                ClsPub.OperationUid = uid
                ClsPub.curUID = uid
                ClsPub.Password = PassWord
                Session.Item("USBKEYLOGIN") = "true"
                UserNamestr = System.Web.HttpUtility.UrlEncode(UserNamestr, System.Text.Encoding.GetEncoding("GB2312"))
                Dim oPath As String, nPath As String
                Dim WeCo As System.Web.HttpCookie
                Dim myValues As System.Collections.Specialized.NameValueCollection
                oPath = Request.RawUrl.ToUpper
                nPath = Request.ApplicationPath.ToUpper
                WeCo = New System.Web.HttpCookie("login")
                WeCo.Expires = Date.Now.AddDays(999)
                WeCo.HttpOnly = True
                WeCo.Secure = Request.IsSecureConnection
                ' The search is case-insensitive, but the slice is taken from the original URL so
                ' its casing is kept. With RawUrl "/App/loginUSBKey.aspx" and ApplicationPath
                ' "/app", the index is 0, the length is 4 and the Path is "/App". This relies on
                ' RawUrl containing the application path.
                WeCo.Path = Request.RawUrl.Substring(oPath.IndexOf(nPath), nPath.Length)
                myValues = WeCo.Values
                ' x1 holds the name, x2 the password hash and x5 the uid, which is implicitly
                ' converted to a string. CookieLoad reads back x1, RemUser and ActiveX.
                myValues.Add("x1", ClsPub.EncryptDES(UserNamestr, "<WEBKEY>"))
                myValues.Add("x2", ClsPub.EncryptDES(PassWord, "<WEBKEY>"))
                myValues.Add("x5", ClsPub.EncryptDES(uid, "<WEBKEY>"))
                myValues.Add("ActiveX", CheckBox1.Checked)
                myValues.Add("RemPwdC", False)
                myValues.Add("RemUser", rpCheck.Checked)
                myValues.Add("LoginType", "UsbKey")
                Response.AppendCookie(WeCo)
                If Not MyCnn Is Nothing Then
                    MyCnn.Close()
                End If
                Dim tmpPage As String
                tmpPage = "../Misframe/manage.aspx"
                ' The target from the query string is used only if IsLocalPage accepts it;
                ' otherwise the user goes to manage.aspx.
                If Request.QueryString("Page") <> "" AndAlso IsLocalPage(Request.QueryString("Page")) Then
                    tmpPage = Request.QueryString("Page")
                End If
                ' The connection is closed before this call because this overload of Redirect ends
                ' the response.
                Response.Redirect(tmpPage)
        End Select
    End Sub

    Private Function IsLocalPage(ByVal url As String) As Boolean
        If String.IsNullOrEmpty(url) Then Return False
        If url.StartsWith("//") OrElse url.IndexOf("\") >= 0 Then Return False
        Return Uri.IsWellFormedUriString(url, UriKind.Relative)
    End Function

    ''' <summary>
    ''' Resets the form to its cookie-restored state and clears the captcha and any pending alert.
    ''' </summary>
    Protected Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        CookieLoad()
        Text2.Value = ""
        JavaScriptText.Text = ""
    End Sub
End Class
