Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ZaltaTroWeb.ClTo_Sys
Imports ZaltaTroWeb.ClTo_U
Imports ZaltaTro
Imports ZaltaTro.ClToMod
Imports GARRAVEX

''' <summary>
''' Login bar user control that, on the first request of a page, makes sure a login session exists
''' and shows who is signed in. When the connection object reports a UID of 0, it either restores a
''' remembered login from the "login" cookie or signs in as the "AnyOne" guest. In both cases it
''' takes the server, database and role settings from the [login] section of SysInitVal.ini.
''' BindPage then fills the name label, login link and mail box visibility from that state, and a
''' boolean system parameter can hide the mail box afterwards. Helpers read and write system
''' parameters and cache the display names of the server and database in session.
''' </summary>
Public Class Search_LoginBar
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Shared by the login routines and BindPage; its UserUID decides in Page_Load which login path
    ''' runs.
    ''' </summary>
    Dim LoginCon As New UserConn.UserConn
    Protected WithEvents SvName As Label
    Protected WithEvents DbName As Label
    Protected WithEvents CName As Label
    Protected WithEvents Welcome As Label
    Protected WithEvents LoginLink As HtmlAnchor
    Protected WithEvents MailBox As HyperLink
    Protected Overloads ReadOnly Property Profile() As Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected Overloads ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    'sys.ini文件的路径
    Public Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
     ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, _
     ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    ''' <summary>
    ''' Computed once, from the request that is active when the class is first used; GetIni reads
    ''' this file.
    ''' </summary>
    Private Shared IniPath As String = HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"

    ''' <summary>
    ''' Everything runs only on the first request; postbacks keep whatever the controls and session
    ''' already hold.
    ''' </summary>
    Protected Overloads Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'IsPostBack
        If Page.IsPostBack = True Then
        Else
            '在Ajax中注册此UserControl
            Ajax.Utility.RegisterTypeForAjax(GetType(Search_LoginBar))

            '获取登录账号信息，若保留密码，自动登录
            '若是第一次登陆,user.uid=0
            With LoginCon
                ' A UID of 0 means no one is signed in yet; a user with a non-zero UID is left as
                ' is.
                If (.UserUID = 0) And (IsAutoLogin()) Then
                    AutoLogin()
                ElseIf (.UserUID = 0) And (Not IsAutoLogin()) Then
                    AnyOneLogin()
                Else
                End If
            End With

            '绑定页面
            BindPage()


            '邮箱是否显示,此处已改为用Ajax
            Dim MailBoxShow As Boolean = gDbInfo("MisMailBox")


            ' Runs after BindPage, so a false "MisMailBox" parameter hides the mail box even when
            ' MailBoxDisplay returned an empty style.
            If MailBoxShow = False Then
                MailBox.Style.Add("display", "None")
            End If
        End If
    End Sub
    '该用户使用自动登录吗
    Function IsAutoLogin() As Boolean
        ' The cookie and its "RemPwdC" value must both exist before the value is converted to
        ' Boolean.
        If Request.Cookies("login") IsNot Nothing AndAlso (Request.Cookies("login")("RemPwdC") IsNot Nothing) Then
            Return CType(Request.Cookies("login")("RemPwdC"), Boolean)
        Else
            Return False
        End If
    End Function
    '自动登入
    Sub AutoLogin()

        If Request.Cookies("login") IsNot Nothing Then

            With LoginCon
                'curDB, curSerDB
                .curDB = GetIni("DataBaseName")
                .curSV = GetIni("ServerName")
                .SerDBName = .curDB
                .SerRoleName = GetIni("RoleName")
                .SerRolePsw = GetIni("RolePassword")
                .SerSVName = .curSV
                ' The password comes from cookie value "x2" and the user name from "x1", both
                ' DES-decrypted. The UID and display name are fetched only after every connection
                ' and credential property is set.
                .UserPsw = ClsPub.DecryptDES(Request.Cookies("login")("x2").ToString, "YOUR_KEY")
                .UserName = ClsPub.DecryptDES(Request.Cookies("login")("x1").ToString, "YOUR_KEY")
                .UserUID = .Get_UID
                .UserCName = .Get_CName
            End With
            ' Also restores the ActiveX flag kept in the same cookie.
            ClsPub.HasActiveX = CType(Request.Cookies("login")("ActiveX"), Boolean)

        End If

    End Sub
    '绑定页面
    Sub BindPage()
        CName.Text = LoginCon.UserCName
        ' The current URL is passed encoded so that the login page can return to it.
        LoginLink.Attributes.Add("href", "../misframe/login.aspx?Page=" & HttpUtility.UrlEncode(Request.Url.ToString))
        If LoginCon.UserName <> "AnyOne" Then
            LoginLink.InnerHtml = "[重新登录]"
        End If
        MailBox.Style.Add("display", MailBoxDisplay())
    End Sub
    ''' <summary>
    ''' Exposed to client script through the Ajax registration in Page_Load. Returns "" (shown) only
    ''' when the user is not "AnyOne" and the user version, compared in lower case, is not
    ''' "myinfobox"; otherwise it returns "none".
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function MailBoxDisplay() As String
        Dim LoginConTmp As New UserConn.UserConn
        If LoginConTmp.UserName <> "AnyOne" And ClsPub.cUserVer.ToLower <> "myinfobox" Then
            Return ""
        Else
            Return "none"
        End If
    End Function
    '获取服务中心的中文名
    Function GetSerCName() As String
        ' Cached per session, so the server list is queried only once. For example, a row whose
        ' Name equals SerSVName supplies its Description. With no such row, or an empty
        ' description, the server name itself is stored.
        If Session("SearchPage_SerCName") IsNot Nothing Then
            Return Session("SearchPage_SerCName").ToString

        Else
            Dim SvDb As New GARRAVEX.System.SvDb
            Dim KeyRows() As Data.DataRow
            Dim sTab As Data.DataTable
            sTab = SvDb.GetSvList()
            KeyRows = sTab.Select("Name='" & LoginCon.SerSVName & "'")

            If KeyRows.Length > 0 Then
                Session("SearchPage_SerCName") = KeyRows(0).Item("Description").ToString()
            End If

            If Session("SearchPage_SerCName") = "" Then
                Session("SearchPage_SerCName") = LoginCon.SerSVName
            End If

            Return Session("SearchPage_SerCName")
        End If
    End Function
    '获取数据库的中文名
    Function GetGarraVexName() As String
        ' Same caching as GetSerCName, but it looks up curDB in the database list of the current
        ' server and falls back to SerDBName.
        If Session("SearchPage_GarraVexName") IsNot Nothing Then
            Return Session("SearchPage_GarraVexName").ToString
        Else

            Dim SvDb As New GARRAVEX.System.SvDb
            Dim KeyRows() As Data.DataRow
            Dim DBTab As Data.DataTable
            DBTab = SvDb.GetDbList(LoginCon.SerSVName)
            KeyRows = DBTab.Select("DataBaseName='" & LoginCon.curDB & "'")

            If KeyRows.Length > 0 Then
                Session("SearchPage_GarraVexName") = KeyRows(0).Item("Description").ToString()
            End If

            If Session("SearchPage_GarraVexName") = "" Then
                Session("SearchPage_GarraVexName") = LoginCon.SerDBName
            End If

            Return Session("SearchPage_GarraVexName")
        End If
    End Function
    '匿名登录
    Sub AnyOneLogin()

        With LoginCon
            'curDB, curSerDB
            .curDB = GetIni("DataBaseName")
            .curSV = GetIni("ServerName")
            .SerDBName = .curDB
            .SerRoleName = GetIni("RoleName")
            .SerRolePsw = GetIni("RolePassword")
            .SerSVName = .curSV

            .UserCName = "游客"
            ' Guest credentials are fixed, and Get_UID is called only after they are set.
            .UserPsw = "D41D8CD98F00B204E9800998ECF8427E"
            .UserName = "AnyOne"
            .UserUID = .Get_UID

        End With
    End Sub

    Public Function GetIni(ByVal ValueName As String) As String
        Dim Result As String
        Dim Size As Short
        ' A buffer of 255 spaces for the API to fill; the returned count of copied characters
        ' trims it, so a missing key (default "") yields an empty string.
        Result = New String(Chr(32), 255)
        Size = CType(GetPrivateProfileString("login", ValueName, "", Result, 255, IniPath), _
     Short)

        Result = Result.Substring(0, Size)
        Return Result
    End Function
    '更新系统参数表
    Sub sDbInfo(ByVal InfoName As String, ByVal Value As String)
        Dim LoginConTmp As New UserConn.UserConn
        Dim MSSqlConn As SqlClient.SqlConnection = LoginConTmp.GetSqlDBconn()

        ' Writes one system parameter using the temporary connection's UID and password; the
        ' connection is closed after the update.
        Dim UpdateQuatatixSys As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys()
        UpdateQuatatixSys.InfoName = InfoName
        UpdateQuatatixSys.InfoValue = Value
        UpdateQuatatixSys.OperationUid = LoginConTmp.UserUID
        UpdateQuatatixSys.Password = LoginConTmp.UserPsw
        UpdateQuatatixSys.RightCode = 4096

        UpdateQuatatixSys.UpdateQuatatix_Sys(MSSqlConn)
        MSSqlConn.Close()
    End Sub
    '获取系统参数
    Function gDbInfo(ByVal InfoName As String) As Boolean
        Dim QuatatixSys As New GARRAVEX.System.GetQuatatix_Sys
        Dim tmpStr As String = QuatatixSys.GetSysPara(InfoName)
        ' The comparison ignores case. Any other value matches no case, and the function returns
        ' the Boolean default, False.
        Select Case tmpStr.ToUpper
            Case "", "0", "OFF", "FALSE"
                Return False
            Case "1", "ON", "TRUE"
                Return True
        End Select
    End Function

End Class
