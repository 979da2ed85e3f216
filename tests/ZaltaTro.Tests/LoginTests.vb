Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.SessionState
Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_I
Imports ZaltaTro.ClTo_L
Imports ZaltaTro.ClTo_M
Imports ZaltaTro.ClTo_U
Imports System.Web.Security.FormsAuthentication

''' <summary>
''' The login path and the main frame's reads, through ZaltaTro's classes over a real SqlConnection
''' to the SQL Server stand-in that test.sh starts (stubs/SqlServer, port from its settings).
''' </summary>
<TestFixture>
Public Class LoginTests
    Private AdminUid As Integer
    Private Shared ReadOnly AdminHash As String = HashPasswordForStoringInConfigFile("admin", "MD5")
    Private cn As SqlConnection

    <SetUp>
    Public Sub Connect()
        ' ClsAcNew keeps the operator in the ASP.NET session, as it does on a page.
        Dim ctx As New HttpContext(New HttpRequest("login.aspx", "http://127.0.0.1/MisFrame/login.aspx", ""), New HttpResponse(New IO.StringWriter()))
        SessionStateUtility.AddHttpSessionStateToContext(ctx, New HttpSessionStateContainer("test", New SessionStateItemCollection(),
            New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = ctx
        Dim root As String = IO.Path.GetFullPath(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../.."))
        Dim settings As String = IO.File.ReadAllText(IO.Path.Combine(root, "stubs/SqlServer/appsettings.json"))
        Dim port As String = Text.RegularExpressions.Regex.Match(settings, """Port""\s*:\s*(\d+)").Groups(1).Value
        cn = New SqlConnection("packet size=4096;user id=sa;pwd=""sa"";data source=127.0.0.1," & port & ";persist security info=False;initial catalog=quatatix")
        cn.Open()
        ' The administrator of the first start (Seed.sql), found as the login finds it.
        AdminUid = IsUserName("admin", AdminHash)
    End Sub

    <TearDown>
    Public Sub Close()
        cn.Dispose()
        HttpContext.Current = Nothing
    End Sub

    Private Function IsUserName(name As String, hash As String) As Integer
        Dim c As New Cls_IsUserName
        c.UserName = name
        c.Password = hash & ",###LOGIN"
        Return c.IsUserName(cn)
    End Function

    Private Function IsUser(uid As Integer, hash As String) As Integer
        Dim c As New Cls_IsUser
        c.OperationUid = uid
        c.Password = hash
        Return c.IsUser(cn)
    End Function

    ''' <summary>Adds a user as the administrator, with a name of its own.</summary>
    Private Function AddUser(name As String, password As String) As DataTable
        Dim add As New Cls_AddUser
        add.OperationUid = AdminUid
        add.Password = AdminHash
        add.UidMode = 0
        add.Name = name
        add.CName = "测试" & name
        add.Tel = "12345"
        add.UserPassword = HashPasswordForStoringInConfigFile(password, "MD5")
        Return add.AddUser(cn)
    End Function

    <Test>
    Public Sub Login_Administrator_GetsUidIsUserAndName()
        Dim uid As Integer = IsUserName("admin", AdminHash)
        Assert.Greater(uid, 0)
        Assert.AreEqual(1, IsUser(uid, AdminHash))
        Dim names As New Cls_GetUserName
        names.OperationUid = uid
        Assert.AreNotEqual(0, names.GetUserName(cn))
        Assert.AreEqual("admin", names.UserName)
        Assert.AreEqual("系统管理员", names.UserCName)
    End Sub

    <Test>
    Public Sub Login_WrongPasswordOrUnknownUser_IsRefused()
        Dim wrong As String = HashPasswordForStoringInConfigFile("not the password", "MD5")
        Assert.AreEqual(-2, IsUserName("admin", wrong))
        Assert.AreEqual(-1, IsUserName("nobody_" & Guid.NewGuid().ToString("N"), AdminHash))
        ' The login page then asks IsUser with the uid it got, and refuses on 0 (err=8).
        Assert.AreEqual(0, IsUser(-2, wrong))
        Assert.AreEqual(0, IsUser(AdminUid, wrong))
    End Sub

    <Test>
    Public Sub AddUser_ReadBackByGetUsersAndLogsIn()
        Dim name As String = "u" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim added As DataTable = AddUser(name, "secret")
        Assert.AreEqual(1, added.Rows.Count)
        Dim uid As Integer = added.Rows(0)("Uid")
        Assert.AreEqual("测试" & name, added.Rows(0)("CName"))

        Dim users As New Cls_GetUsers
        users.OperationUid = AdminUid
        users.Password = AdminHash
        users.Mode = 0
        users.Name = name
        Dim found As DataTable = users.GetUsers(cn)
        Assert.AreEqual(1, found.Rows.Count)
        Assert.AreEqual(uid, found.Rows(0)("UID"))
        Assert.AreEqual(0, found.Rows(0)("IsMember"))
        Assert.AreEqual("12345", found.Rows(0)("Tel"))
        users.Mode = uid
        users.Name = ""
        Assert.AreEqual(name, users.GetUsers(cn).Rows(0)("Name"))

        Assert.AreEqual(uid, IsUserName(name, HashPasswordForStoringInConfigFile("secret", "MD5")))
        ' A taken login name is refused: the SqlException ends in cmmEnd's Catch.
        Assert.IsNull(AddUser(name, "other"))
    End Sub

    <Test>
    Public Sub GetUsers_WithWrongOperatorPassword_GivesNothing()
        Dim users As New Cls_GetUsers
        users.OperationUid = AdminUid
        users.Password = HashPasswordForStoringInConfigFile("wrong", "MD5")
        users.Mode = 1
        users.Name = ""
        Assert.IsNull(users.GetUsers(cn))
    End Sub

    <Test>
    Public Sub UpdatePassword_NewPasswordLogsIn_OldIsRefused()
        Dim name As String = "p" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim uid As Integer = AddUser(name, "old").Rows(0)("Uid")
        Dim up As New Cls_UpdatePassword
        up.OperationUid = uid
        up.Password = HashPasswordForStoringInConfigFile("old", "MD5")
        up.NewPassword = HashPasswordForStoringInConfigFile("new", "MD5")
        Assert.AreEqual(1, up.UpdatePassword(cn))
        Assert.AreEqual(uid, IsUserName(name, HashPasswordForStoringInConfigFile("new", "MD5")))
        Assert.AreEqual(-2, IsUserName(name, HashPasswordForStoringInConfigFile("old", "MD5")))
    End Sub

    <Test>
    Public Sub GetSysPara_MainFrameSwitch_SetAndUnset()
        Dim para As New Cls_GetSysPara
        para.SysPara = "MisAllCtrl"
        Assert.AreEqual("1", para.GetSysPara(cn))
        para.SysPara = "NoSuchPara"
        Assert.AreEqual("", para.GetSysPara(cn))
    End Sub

    <Test>
    Public Sub MenuRight_VersionRowForTheLogin_NoRowsForAWrongPassword()
        ' With a version (Ver), MenuRight sends the session's password (m_sPwd), which the login keeps.
        HttpContext.Current.Session("m_sPwd") = AdminHash
        Dim menu As New Cls_MenuRight
        menu.OperationUid = AdminUid
        menu.Para = "DB,1"
        menu.RightCode = 999
        menu.IsTreeView = False
        Dim dt As DataTable = menu.MenuRight(cn)
        Assert.AreEqual(1, dt.Rows.Count)
        Assert.AreEqual(999, dt.Rows(0)("No"))
        Assert.AreEqual(1, CShort(dt.Rows(0)("Sequence")))

        HttpContext.Current.Session("m_sPwd") = HashPasswordForStoringInConfigFile("wrong", "MD5")
        Dim other As New Cls_MenuRight
        other.OperationUid = AdminUid
        other.Para = "DB,1"
        other.RightCode = 999
        Assert.AreEqual(0, other.MenuRight(cn).Rows.Count)
    End Sub

    <Test>
    Public Sub LoginInfo_LoginIsOnlineUntilExit()
        Dim name As String = "l" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim uid As Integer = AddUser(name, "x").Rows(0)("Uid")
        Dim log As New Cls_LoginInfo
        log.Action = "Login"
        log.UID = uid
        log.StartTime = Now.ToString("yyyy-MM-dd HH:mm:ss")
        log.LPurpose = 9
        Dim lid As Integer = CInt(log.LoginInfo(cn).Rows(0)("lid"))

        Dim getLog As New Cls_LoginInfo
        getLog.Action = "Get"
        getLog.UID = uid
        Assert.AreEqual(1, getLog.LoginInfo(cn).Rows.Count)

        Dim out As New Cls_LoginInfo
        out.Action = "Exit"
        out.LID = lid
        out.EndTime = Now.ToString("yyyy-MM-dd HH:mm:ss")
        out.LEffect = 4
        Assert.AreEqual(0, CInt(out.LoginInfo(cn).Rows(0)("OnlineStatus")))
        Assert.AreEqual(0, getLog.LoginInfo(cn).Rows.Count)
    End Sub
End Class
