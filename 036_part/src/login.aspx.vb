Imports ZaltaTro.ClTo_I
Imports ZaltaTro.ClToMod
Imports System.Data.SqlClient
Imports GARRAVEXLibrary
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Imports System.Web
Imports System.Web.Profile

Imports System.Web.Security.FormsAuthentication

Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for a login form whose Button1 handler checks a captcha, verifies the user against
''' the database, fills the shared ClsPub fields and writes a long-lived "login" cookie; on the next
''' GET, Page_Load reads that cookie back to prefill the form.
''' </summary>
Public Class PublicFile_login
    Inherits System.Web.UI.Page

    Protected WithEvents User_Name As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents User_Psw As System.Web.UI.WebControls.TextBox
    Protected WithEvents Numcode As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents rpCheck As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents JavaScriptText As System.Web.UI.WebControls.Label
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' The settings file path is built from the application's physical root, so SysInitVal.ini must
    ''' sit beside the site's top folder.
    ''' </summary>
    Dim DirInfo As New DirectoryInfo(HttpContext.Current.Request.PhysicalApplicationPath)
    Dim DPath As String = DirInfo.FullName
    Dim inifilePath As String = DPath & "\SysInitVal.ini"
    Dim clPub As New ClsPub

    Public pslwd As String
    Dim cnn As SqlConnection
    Dim GARRAVEX As New GARRAVEXLibrary.UserConfig

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Page.IsPostBack = False Then
            ' Any failure while reading or decrypting the cookie is swallowed here, leaving the
            ' form fields at their defaults.
            Try
                If Not (Request.Cookies("login") Is Nothing) Then
                    Dim LoginName As String = Request.Cookies("login").Item("x1")
                    LoginName = ClsPub.DecryptDES(LoginName, "KEY_HERE")
                    ' Reverses the save order in Button1_ServerClick: decrypt first, then
                    ' URL-decode with GB2312, the encoding used when the name was stored.
                    User_Name.Value = HttpUtility.UrlDecode(LoginName, System.Text.Encoding.GetEncoding("GB2312"))
                    If Not (Request.Cookies("login").Item("RemPwdC") Is Nothing) Then
                        rpCheck.Checked = CBool(Request.Cookies("login").Item("RemPwdC"))
                        If rpCheck.Checked Then
                            ' Ten asterisks stand in for a remembered password;
                            ' Button1_ServerClick looks for this exact text to use the stored
                            ' value instead.
                            User_Psw.Attributes("Value") = "**********"
                        End If
                    End If
                    If Not (Request.Cookies("login").Item("ActiveX") Is Nothing) Then
                    End If
                End If
                ' The postback call is emitted before the button disables itself, so one click
                ' still submits while a second click is blocked.
                Button1.Attributes.Add("onclick", Page.ClientScript.GetPostBackEventReference(Button1, "Click") & ";this.disabled=true; ;")
            Catch ex As Exception
            End Try
        End If
    End Sub

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick

        ' StrComp returns 0 only on an exact match, so any nonzero result means a mismatch. Typed
        ' input is uppercased first, so "ab3k" only matches a stored "AB3K".
        If Session("numcode") Is Nothing OrElse StrComp(UCase(Numcode.Value), Session("numcode")) Then
            JavaScriptText.Text = AddJavaScript("alert(""验证码错误"");")
            Exit Sub
        End If

        Dim conn As SqlConnection
        Dim res As Integer
        Dim UserCName, txtPsw As String
        Dim o_Cls_IsUserName As New Cls_IsUserName
        Dim fpsw As String

        Dim uName As String = User_Name.Value

        txtPsw = User_Psw.Text

        ' Connection settings are reloaded from the INI file on every login attempt and kept in
        ' shared ClsPub fields.
        ClsPub.SV = sGetINI(inifilePath, "login", "ServerName", "") '取出SV默认值
        ClsPub.DB = sGetINI(inifilePath, "login", "DataBaseName", "")
        ClsPub.RoleUsr = sGetINI(inifilePath, "login", "RoleName", "")
        ClsPub.RolePwd = sGetINI(inifilePath, "login", "RolePassword", "")
        ClsPub.sUserVer = sGetINI(inifilePath, "login", "SysVerName", "")

        ClsPub.curSV = ClsPub.SV
        ClsPub.curDB = ClsPub.DB
        ClsPub.HasActiveX = False
        ClsPub.DolikeTag = GARRAVEX.DolikeTag

        conn = clPub.cnQuatatix
        If conn Is Nothing Then
            JavaScriptText.Text = AddJavaScript("alert(""数据库连接错误"");")
            Exit Sub
        End If

        '注意取得了Sql Version
        ClsPub.nVsNum = clPub.GetVsNumType(conn)

        If Not (Request.Cookies("login") Is Nothing) Then
            Dim RemPwdC As Boolean = CBool(trimNullEmpty(Request.Cookies("login").Item("RemPwdC"), False))
            ' In this branch the cookie's x2 holds the already hashed value saved below, so after
            ' decrypting it is used as fpsw without hashing again; a newly typed password is
            ' MD5-hashed instead.
            If RemPwdC And txtPsw = "**********" Then
                Dim Password As String = CStr(trimNullEmpty(Request.Cookies("login").Item("x2"), ""))
                txtPsw = ClsPub.DecryptDES(Password, "KEY_HERE")
                fpsw = txtPsw
            Else
                fpsw = HashPasswordForStoringInConfigFile(txtPsw, "MD5")
            End If
        Else
            fpsw = HashPasswordForStoringInConfigFile(txtPsw, "MD5")
        End If

        Dim UserIDTp As Integer
        '先取UserUid
        Try
            With o_Cls_IsUserName
                Dim TbUserTp As New DataTable
                .UserName = uName
                ' The ",###LOGIN" suffix goes only to IsUserName and getRightMenu; IsUser below
                ' receives the plain fpsw.
                .Password = fpsw & ",###LOGIN"
                UserIDTp = .IsUserName(conn)
                TbUserTp = clPub.getRightMenu(conn, UserIDTp, .Password, "DB,1", 999, False)
                If Not (TbUserTp Is Nothing) AndAlso TbUserTp.Rows.Count > 0 Then
                    ' If no rows come back, nUserVer keeps whatever value it held before.
                    ClsPub.nUserVer = CShort(TbUserTp.Rows(0).Item("Sequence"))
                End If
            End With

        Catch ex As Exception
            JavaScriptText.Text = AddJavaScript("alert(""数据库设置错误"");")
            If Not conn Is Nothing Then conn.Close()
            Exit Sub
        End Try

        Dim login As New Cls_IsUser
        With login
            .OperationUid = UserIDTp
            .Password = fpsw
            res = .IsUser(conn)
        End With
        ' IsUser returning 0 is treated as a wrong name or password.
        If res = 0 Then
            JavaScriptText.Text = AddJavaScript("alert(""用户名或密码错误"");")
            If Not conn Is Nothing Then conn.Close()
            Exit Sub
        End If

        Dim i_Cls_GetUserName As New ZaltaTro.ClTo_G.Cls_GetUserName
        With i_Cls_GetUserName
            .OperationUid = UserIDTp
            .GetUserName(conn)
            UserCName = .UserCName
        End With

        If UserCName = "" Then UserCName = uName
        ' Keeps only the text after the first backslash, so "ABC\xyz" becomes "xyz".
        If InStr(1, UserCName, "\") > 0 Then
            ClsPub.curCName = Mid(UserCName, InStr(1, UserCName, "\") + 1)
        Else
            ClsPub.curCName = UserCName
        End If

        ClsPub.curName = Trim(uName)
        ClsPub.OperationUid = UserIDTp
        ClsPub.curUID = UserIDTp
        ClsPub.Password = fpsw

        ' The name is URL-encoded before encryption, matching the decrypt-then-decode order in
        ' Page_Load.
        uName = HttpUtility.UrlEncode(uName, System.Text.Encoding.GetEncoding("GB2312"))
        Dim RawUrl As String = Request.RawUrl.ToUpper
        Dim StrApp As String = Request.ApplicationPath.ToUpper

        Dim hksCookie As New HttpCookie("login")
        hksCookie.Expires = Date.Now.AddDays(999)
        hksCookie.HttpOnly = True
        hksCookie.Secure = Request.IsSecureConnection
        ' Locates the application path inside the uppercased URL but copies it from the original,
        ' keeping the request's casing. With RawUrl "/MyApp/login.aspx" and app path "/MyApp",
        ' this gives index 0, length 6, path "/MyApp". If the path is not found, IndexOf gives -1
        ' and Substring throws.
        hksCookie.Path = Request.RawUrl.Substring(RawUrl.IndexOf(StrApp), StrApp.Length)
        '****记录登录信息(Start)****
        hksCookie.Values.Add("x1", ClsPub.EncryptDES(uName, "KEY_HERE"))
        ' x2 stores the hashed value, which is the form the remembered-password branch above
        ' expects.
        hksCookie.Values.Add("x2", ClsPub.EncryptDES(fpsw, "KEY_HERE"))
        hksCookie.Values.Add("x5", ClsPub.EncryptDES(CStr(UserIDTp), "KEY_HERE"))
        hksCookie.Values.Add("ActiveX", CStr(False))
        hksCookie.Values.Add("RemPwdC", CStr(rpCheck.Checked))
        hksCookie.Values.Add("LoginType", "UserPsw")
        Response.AppendCookie(hksCookie)
        '****记录登录信息(End)****

        If Not conn Is Nothing Then conn.Close()
        ' Reloads the parent page and then calls its closeWin, so this page is expected to run
        ' inside a frame or dialog of that parent.
        JavaScriptText.Text = AddJavaScript("parent.location=parent.location;")
        JavaScriptText.Text += AddJavaScript("parent.closeWin();")

    End Sub

    ''' <summary>
    ''' The result is assigned to a Label's Text, which is written out as-is, so the browser runs
    ''' the script on the next render.
    ''' </summary>
    Public Function AddJavaScript(ByVal Script As String) As String
        Dim JavaScript As String
        JavaScript = "<script language=""javascript"">" & Chr(13)
        JavaScript += Script & Chr(13)
        JavaScript += "</script>"
        AddJavaScript = JavaScript
    End Function

    ''' <summary>
    ''' Clears only the two fields; the "login" cookie stays in place.
    ''' </summary>
    Protected Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        User_Name.Value = ""
        User_Psw.Text = ""
    End Sub

    ''' <summary>
    ''' The character list has 54 entries. If strpsw is shorter than 20 characters, 20 minus its
    ''' length random characters are appended; otherwise as many as its length. So 6 characters gain
    ''' 14 for a total of 20, while 25 characters gain 25. The random suffix alone is kept in
    ''' Session("strRandom").
    ''' </summary>
    Public Function RndString(ByVal strpsw As String) As String
        Dim iLen As Integer
        Dim iIndex As Integer
        Dim sBase() As Char
        Dim sLoop As String
        Dim sBaseChar As String
        Dim sRandomPass As String
        Dim objRan As RandomNumberGenerator
        Dim RanBytes(3) As Byte
        Dim strData As String
        Dim CodeArry() As String
        Dim CodeStr As String = ","
        strData = CodeStr
        sBase = strData.ToCharArray
        sBaseChar = "2,3,4,5,6,7,8,9,a,b,c,d,e,f,g,h,j,k,m,n,p,q,r,s,t,u,v,w,x,y,z,A,B,C,D,E,F,G,H,J,K,L,M,N,P,Q,R,S,T,U,W,X,Y,Z"
        CodeArry = sBaseChar.Split(sBase, sBaseChar.Length)
        sLoop = String.Empty
        objRan = RandomNumberGenerator.Create()
        iLen = strpsw.Length
        If iLen < 20 Then
            iLen = 20 - iLen
        End If
        For i As Integer = 0 To iLen - 1
            objRan.GetBytes(RanBytes)
            ' Four cryptographic random bytes form a UInt32, reduced modulo the list length to
            ' pick one character.
            iIndex = CInt(BitConverter.ToUInt32(RanBytes, 0) Mod CUInt(CodeArry.Length))
            sLoop += CodeArry(iIndex)
        Next
        Session("strRandom") = sLoop

        sRandomPass = strpsw + sLoop
        RndString = sRandomPass
    End Function

    ''' <summary>
    ''' Returns ob2 when ob1 is Nothing or is the String.Empty instance itself; otherwise returns
    ''' ob1 unchanged.
    ''' </summary>
    Public Function trimNullEmpty(ByVal ob1 As Object, ByVal ob2 As Object) As Object
        If ob1 Is Nothing Then
            trimNullEmpty = ob2
        Else
            If ob1 Is String.Empty Then
                trimNullEmpty = ob2
            Else
                trimNullEmpty = ob1
            End If
        End If
    End Function
End Class
