Imports System.Web
Imports System.Web.Security
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_I

Partial Public Class MisFrame_loginbox
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Resolves the application's physical folder when the control is constructed, so
    ''' HttpContext.Current must exist at that point; DPath and inifilePath are built from it in
    ''' field-initializer order.
    ''' </summary>
    Private DirInfo As New System.IO.DirectoryInfo(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
    Dim DPath As String = DirInfo.FullName '取当前虚拟目录的物理路径
    ''' <summary>
    ''' Settings file that Login_B_Click reads for the server, database, role and version values.
    ''' </summary>
    Dim inifilePath As String = DPath & "\SysInitVal.ini"

    Dim clPub As New ClsPub()
    public pslwd As string 
    ''' <summary>
    ''' Login_B_Click declares its own local connection with the same name, so this field is the
    ''' only one Page_Unload closes.
    ''' </summary>
    Private cnn As SqlClient.SqlConnection
    Dim GARRAVEX As New GARRAVEXLibrary.UserConfig
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '2011.3.10.在该Page_Load事件中添加以下四句 解决firefox下退出时用退格键返回上一页面 能  够取到cookie值的问题，
        '具体见问题单 5月27日－＞停留在BOX窗口的情况
        Response.Buffer = True
        ' The absolute expiry in the past and the No-Cache headers together keep the browser from
        ' showing a cached copy of the box.
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        Dim zUserName As String
        ' Prefilling from the "login" cookie runs only on the first request. x1 is decrypted and
        ' then URL-decoded with GB2312, which reverses the UrlEncode-then-EncryptDES order used
        ' when Login_B_Click writes the cookie.
        If Not Page.IsPostBack Then
            ' Any failure while reading the cookie, such as CBool on a value that is not "True" or
            ' "False", is swallowed and leaves the fields unfilled.
            Try
                '判断是否在cookie中已经保存过用户名信息
                If Request.Cookies("login") IsNot Nothing Then
                    '取登陆名
                    zUserName = Request.Cookies("login")("x1")
                    zUserName = ClsPub.DecryptDES(zUserName, "YOUR_KEY")
                    User_Name.Text = HttpUtility.UrlDecode(zUserName, System.Text.Encoding.GetEncoding("GB2312"))
                    If Request.Cookies("login")("RemPwdC") IsNot Nothing Then
                        rpCheck.Checked = CBool(Request.Cookies("login")("RemPwdC"))
                        If rpCheck.Checked Then
                            ' Ten asterisks are placed in the password box. Login_B_Click compares
                            ' against this exact string to reuse the stored x2 value instead of
                            ' hashing the box text.
                            User_Psw.Attributes("Value") = "**********"
                        End If
                    End If

                    If Request.Cookies("login")("ActiveX") IsNot Nothing Then
                        AdCheck.Checked = CBool(Request.Cookies("login")("ActiveX"))
                    End If
                End If

                AdCheck.Attributes.Add("onclick", "javascript:userActive(this.checked)")

            Catch                                                   '2006/02/22增加
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Appends random characters to strpsw and keeps them in Session("strRandom"). Below 20
    ''' characters the result is padded to exactly 20: "abc" gets 17 characters. At 20 or more the
    ''' count equals the input length, so a 32-character string gets 32 and becomes 64 characters
    ''' long.
    ''' </summary>
    Public Function RndString(ByVal strpsw As String) As String
        Dim A_VI_Str As String                 'VI码字串
        Dim A_VI_Lenth As Integer              'VI码长度
        Dim A_Char_Arry() As String            'VI码分解字串
        Dim A_String As String                 'VI码分割符串
        Dim A_Random As Random                 'VI码实例
        Dim A_StrpswWithVi As String           'VI码密码字串
        Dim A_VI As String                     'VI码

        'VI码分割符串
        A_String = ","
        Dim A_Char() As Char = A_String.ToCharArray()
        '0OIiJ1lj不加，因为载入时没有
        '数字0或字母I$等不加一起，容易混淆 
        '加J是为了让主要是字母和数字
        A_VI_Str = "2,3,4,5,6,7,8,9,a,b,c,d,e,f,g,h,j,k,m,n,p,q,r,s,t,u,v,w,x,y,z,A,B,C,D,E,F,G,H,J,K,L,M,N,P,Q,R,S,T,U,W,X,Y,Z"
        ' Splitting on commas gives one single-character string per allowed symbol; the count
        ' argument is large enough never to limit the split.
        A_Char_Arry = A_VI_Str.Split(A_Char, A_VI_Str.Length)
        A_VI = String.Empty
        ' The seed is taken from the current ticks reduced below Integer.MaxValue, so CInt cannot
        ' overflow.
        A_Random = New Random(CInt(DateTime.Now.Ticks Mod Integer.MaxValue))

        '计算VI码的长度
        A_VI_Lenth = strpsw.Length
        If A_VI_Lenth < 20 Then
            A_VI_Lenth = 20 - A_VI_Lenth
        End If

        '拼接VI码
        For A_Index As Integer = 0 To A_VI_Lenth - 1
            ' Random.Next(n) returns 0 to n-1, so every index stays inside A_Char_Arry.
            A_VI = A_VI & A_Char_Arry(A_Random.Next(A_Char_Arry.Length))
        Next
        Session("strRandom") = A_VI
        '把随机VI码拼接到密码上
        A_StrpswWithVi = strpsw & A_VI

        Return A_StrpswWithVi
    End Function
    ''' <summary>
    ''' Returns ob2 when ob1 is Nothing or is the String.Empty reference (Is compares references),
    ''' otherwise ob1. For a missing "RemPwdC" key, trimNullEmpty(Nothing, False) gives False.
    ''' </summary>
    Public Function trimNullEmpty(ByVal ob1, ByVal ob2) As Object
        If ob1 Is Nothing Then
            Return ob2
        ElseIf ob1 Is String.Empty Then
            Return ob2
        Else
            Return ob1
        End If
    End Function
    ''' <summary>
    ''' Runs the login in this order: check the verification code, load the INI settings into
    ''' ClsPub, derive the password value, resolve the user id and version, verify the user, record
    ''' the login, write the cookie and redirect.
    ''' </summary>
    Private Sub Login_B_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Login_B.Click
        '先对验证码进行校对
        Dim tempstr As String
        ' The typed code is upper-cased before it is compared with Session("numcode"). A missing
        ' session value also leads to err=9.
        tempstr = UCase(Numcode.Value)
        Dim cnn As SqlClient.SqlConnection
        '登录密码通过Md5加密后保存Session去登录。
        '在VB中加密代码为：        FormsAuthentication.HashPasswordForStoringInConfigFile(Password,"MD5")
        Dim cnIsUser As Cls_IsUser                              'is.aspx #IsUser#
        Dim cIsUser As Cls_IsUserName                           'is.aspx #GetUserName#
        Dim i As Integer
        Dim nUserUid As Integer
        Dim Pswstr As String
        Dim UserCName As String
        Dim strpsw As String
        If Session("numcode") Is Nothing OrElse StrComp(tempstr, Session("numcode")) <> 0 Then
            Response.Redirect("err.aspx?err=9")
        Else
            cIsUser = New Cls_IsUserName
            cnn = clPub.cnQuatatix

            Dim UserName As String = User_Name.Text

            Pswstr = User_Psw.Text

            ' Each sGetINI call falls back to "" when the key is absent. The values go into
            ' members accessed through the ClsPub type name.
            ClsPub.SV = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "ServerName", "")   '2006/02/21重写3行
            ClsPub.DB = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "DataBaseName", "")
            ClsPub.RoleUsr = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "RoleName", "")
            ClsPub.RolePwd = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "RolePassword", "")
            ClsPub.sUserVer = ZaltaTro.ClToMod.sGetINI(inifilePath, "login", "SysVerName", "")
            ClsPub.curSV = ClsPub.SV
            ClsPub.curDB = ClsPub.DB
            ClsPub.HasActiveX = AdCheck.Checked
            ClsPub.DolikeTag = GARRAVEX.DolikeTag
            ClsPub.nVsNum = clPub.GetVsNumType(cnn)   '获得客户端版本号
            ' If the cookie says the password was remembered and the box still holds the
            ' placeholder, x2 is decrypted and used unchanged, because it already holds the value
            ' written at login. Otherwise the typed text is MD5-hashed.
            If Request.Cookies("login") IsNot Nothing Then
                Dim BremPwdC As Boolean = trimNullEmpty(Request.Cookies("login")("RemPwdC"), False)
                If BremPwdC And Pswstr = "**********" Then
                    Dim Epsw As String = trimNullEmpty(Request.Cookies("login")("x2"), "")
                    Pswstr = ClsPub.DecryptDES(Epsw, "YOUR_KEY")
                    strpsw = Pswstr
                Else
                    strpsw = FormsAuthentication.HashPasswordForStoringInConfigFile(Pswstr, "MD5")
                End If
            Else
                strpsw = FormsAuthentication.HashPasswordForStoringInConfigFile(Pswstr, "MD5")
            End If

            Try
                Dim dt As New DataTable

                cIsUser.UserName = UserName 'userid
                ' The ",###LOGIN" suffix goes only to IsUserName and getRightMenu; IsUser below
                ' receives the bare strpsw.
                cIsUser.Password = strpsw & ",###LOGIN"             '2008.8.3标识“后台登陆”请求(LowVer.aspx中已处理)

                nUserUid = cIsUser.IsUserName(cnn)

                '判断用户版本号 2007.12.12
                dt = clPub.getRightMenu(cnn, nUserUid, cIsUser.Password, "DB,1", 999, False)                      '获取用户权限中最高的版本号
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ClsPub.nUserVer = CShort(dt.Rows(0)("Sequence"))
                End If
            Catch
                Response.Redirect("err.aspx?err=7") '请给该用户设置对账套的权限，请联系管理员
            End Try

            cnIsUser = New Cls_IsUser
            cnIsUser.OperationUid = nUserUid
            cnIsUser.Password = strpsw               '2007.7.11
            i = cnIsUser.IsUser(cnn)
            ' IsUser returning 0 means the id and password did not match, which redirects to
            ' err=8.
            If i = 0 Then
                Response.Redirect("err.aspx?err=8")
            Else
                Dim cGetUserName As New Cls_GetUserName             'is.aspx #GetUserName#

                cGetUserName.OperationUid = nUserUid
                cGetUserName.GetUserName(cnn)
                UserCName = cGetUserName.UserCName
                If UserCName = "" Then
                    UserCName = UserName
                End If
                If InStr(1, UserCName, "\") > 0 Then
                    ClsPub.curCName = Mid(UserCName, InStr(1, UserCName, "\") + 1)
                Else
                    ClsPub.curCName = UserCName
                End If
                ClsPub.curName = Trim(UserName)
                ClsPub.OperationUid = nUserUid
                ClsPub.curUID = nUserUid
                ClsPub.Password = strpsw          '2007.7.11
                '=========================================
                '记录登录日志表
                Dim LoginU As LoginUser = New LoginUser     '实体模型类LoginUser
                Dim LoginUInfo As LoginInfo = New LoginInfo '逻辑类LoginInfo  定义在App_SubCode_vb_Code\clsLoginInfo.vb
                LoginU.Uid = nUserUid
                LoginU.StartTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                LoginU.OnlineStatus = 1
                ' Lid is set only when LogIn returns at least one row with a "lid" column.
                Dim dt As DataTable = LoginUInfo.LogIn(LoginU)      '执行登录
                If (Not dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                    LoginU.Lid = CInt(dt.Rows(0)("lid"))  '返回主键ID赋值到LoginU.Lid
                End If

                '=========================================
                UserName = HttpUtility.UrlEncode(UserName, System.Text.Encoding.GetEncoding("GB2312"))
                '密钥内容可变
                Dim rawUrl As String = Request.RawUrl.ToUpper
                Dim appPath As String = Request.ApplicationPath.ToUpper
                Dim ck As New HttpCookie("login")
                ' The cookie lasts 999 days, so the remembered name and password survive browser
                ' restarts.
                ck.Expires = DateTime.Now.AddDays(999)
                ck.HttpOnly = True
                ck.Secure = Request.IsSecureConnection
                ' Takes the application path from the original RawUrl so its casing is kept. For
                ' "/Mis/login.aspx" with app path "/MIS", the index is 0 and the length is 4,
                ' giving "/Mis". If the app path is not found, IndexOf returns -1 and Substring
                ' throws.
                ck.Path = Request.RawUrl.Substring(rawUrl.IndexOf(appPath), appPath.Length)
                ck.Values.Add("x1", ClsPub.EncryptDES(UserName, "YOUR_KEY"))
                ' x2 stores the hashed or previously stored value, not the typed text, and the
                ' next login's placeholder branch relies on that.
                ck.Values.Add("x2", ClsPub.EncryptDES(strpsw, "YOUR_KEY"))

                ck.Values.Add("x5", ClsPub.EncryptDES(CStr(nUserUid), "YOUR_KEY"))
                ck.Values.Add("ActiveX", CStr(AdCheck.Checked))
                ck.Values.Add("RemPwdC", CStr(rpCheck.Checked))
                Response.AppendCookie(ck)



                ' The connection is closed before Response.Redirect, which ends the request.
                If cnn IsNot Nothing Then
                    cnn.Close()
                End If
                Dim u As String = "manage.aspx"
                ' The Page query value is used only when MisFrame_login.IsLocalPage accepts it;
                ' otherwise the user goes to manage.aspx.
                If Request.QueryString("Page") <> "" AndAlso MisFrame_login.IsLocalPage(Request.QueryString("Page")) Then
                    u = Request.QueryString("Page")
                End If
                Response.Redirect(u)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears only the two text boxes; the checkboxes and the cookie are left unchanged.
    ''' </summary>
    Private Sub ReSet_B_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ReSet_B.Click
        User_Name.Text = ""
        User_Psw.Text = ""
    End Sub

    ''' <summary>
    ''' Only acts if the cnn field was ever assigned.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not (cnn Is Nothing) Then
            cnn.Close()
            cnn.Dispose()
        End If
    End Sub
End Class
