Imports System.Data.SqlClient
Imports System.Web
Imports ZaltaTro

''' <summary>
''' The site's shared state and helpers. The logged-in user's state lives in the session, under the
''' keys that GARRAVEX.UserConn.UserConn and GARRAVEXLibrary.GARRAVEX_UserConn use (cur_Name, m_sPwd,
''' m_iUId, cur_CName, c_SV, c_DB, Role_usr, Role_pwd, cur_SV, cur_DB); the database work goes
''' through the ZaltaTro classes.
''' </summary>
Public Class ClsPub
    Private m_cn As SqlConnection

    ''' <summary>The ZaltaTro catalogue class the pages set a CID on and read the catalogue with.</summary>
    Public Gca As New ClTo_G.Cls_GetCatalog

#Region "Session state"
    Private Shared Property Item(ByVal key As String) As Object
        Get
            Return HttpContext.Current.Session(key)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Session(key) = value
        End Set
    End Property

    ''' <summary>The user's UID in the working database.</summary>
    Public Shared Property OperationUid() As Integer
        Get
            Return CInt(Item("m_iUId"))
        End Get
        Set(ByVal value As Integer)
            Item("m_iUId") = value
        End Set
    End Property
    ''' <summary>The user's password hash.</summary>
    Public Shared Property Password() As String
        Get
            Return CStr(Item("m_sPwd"))
        End Get
        Set(ByVal value As String)
            Item("m_sPwd") = value
        End Set
    End Property
    ''' <summary>The working server and database.</summary>
    Public Shared Property SV() As String
        Get
            Return CStr(Item("c_SV"))
        End Get
        Set(ByVal value As String)
            Item("c_SV") = value
        End Set
    End Property
    Public Shared Property DB() As String
        Get
            Return CStr(Item("c_DB"))
        End Get
        Set(ByVal value As String)
            Item("c_DB") = value
        End Set
    End Property
    ''' <summary>The server and database the user logged in to.</summary>
    Public Shared Property curSV() As String
        Get
            Return CStr(Item("cur_SV"))
        End Get
        Set(ByVal value As String)
            Item("cur_SV") = value
        End Set
    End Property
    Public Shared Property curDB() As String
        Get
            Return CStr(Item("cur_DB"))
        End Get
        Set(ByVal value As String)
            Item("cur_DB") = value
        End Set
    End Property
    ''' <summary>The user's UID in the database logged in to.</summary>
    Public Shared Property curUID() As Integer
        Get
            Return CInt(Item("cur_UID"))
        End Get
        Set(ByVal value As Integer)
            Item("cur_UID") = value
        End Set
    End Property
    ''' <summary>The login name and the display name.</summary>
    Public Shared Property curName() As String
        Get
            Return CStr(Item("cur_Name"))
        End Get
        Set(ByVal value As String)
            Item("cur_Name") = value
        End Set
    End Property
    Public Shared Property curCName() As String
        Get
            Return CStr(Item("cur_CName"))
        End Get
        Set(ByVal value As String)
            Item("cur_CName") = value
        End Set
    End Property
    ''' <summary>The SQL Server role account the site connects with.</summary>
    Public Shared Property RoleUsr() As String
        Get
            Return CStr(Item("Role_usr"))
        End Get
        Set(ByVal value As String)
            Item("Role_usr") = value
        End Set
    End Property
    Public Shared Property RolePwd() As String
        Get
            Return CStr(Item("Role_pwd"))
        End Get
        Set(ByVal value As String)
            Item("Role_pwd") = value
        End Set
    End Property
    Public Shared Property HasActiveX() As Boolean
        Get
            Return CBool(Item("HasActiveX"))
        End Get
        Set(ByVal value As Boolean)
            Item("HasActiveX") = value
        End Set
    End Property
    Public Shared Property DolikeTag() As Boolean
        Get
            Return CBool(Item("DolikeTag"))
        End Get
        Set(ByVal value As Boolean)
            Item("DolikeTag") = value
        End Set
    End Property
    ''' <summary>The action a page is about to do (UpdateProperty, DeleteDB, ...).</summary>
    Public Shared Property ActionKey() As String
        Get
            Return CStr(Item("ActionKey"))
        End Get
        Set(ByVal value As String)
            Item("ActionKey") = value
        End Set
    End Property
    ''' <summary>The edition of the system (SysVerName of SysInitVal.ini: NETWEB, MYINFOBOX).</summary>
    Public Shared Property sUserVer() As String
        Get
            Return CStr(Item("sUserVer"))
        End Get
        Set(ByVal value As String)
            Item("sUserVer") = value
        End Set
    End Property
    ''' <summary>The highest version (Sequence) among the user's menu rights.</summary>
    Public Shared Property nUserVer() As Short
        Get
            Return CShort(Item("nUserVer"))
        End Get
        Set(ByVal value As Short)
            Item("nUserVer") = value
        End Set
    End Property
    ''' <summary>The major version of the SQL Server (GetVsNumType).</summary>
    Public Shared Property nVsNum() As Integer
        Get
            Return CInt(Item("nVsNum"))
        End Get
        Set(ByVal value As Integer)
            Item("nVsNum") = value
        End Set
    End Property

    ''' <summary>The edition for the current user: the one read at login, else SysInitVal.ini's.</summary>
    Public Shared ReadOnly Property cUserVer() As String
        Get
            If sUserVer <> "" Then Return sUserVer
            Return gIniInfo("login", "SysVerName")
        End Get
    End Property
    ''' <summary>The login name of the current user.</summary>
    Public Shared ReadOnly Property cRegUserName() As String
        Get
            Return curName
        End Get
    End Property
    ''' <summary>The forum's catalogue ID in the working database (system parameter gBbsID), 0 if none.</summary>
    Public Shared ReadOnly Property cUserBBSID() As Long
        Get
            Return SysParaID("gBbsID")
        End Get
    End Property
    ''' <summary>The client files' catalogue ID (system parameter mireMexCMid), 0 if none.</summary>
    Public Shared ReadOnly Property cUserCMID() As Long
        Get
            Return SysParaID("mireMexCMid")
        End Get
    End Property
    Private Shared Function SysParaID(ByVal name As String) As Long
        Dim cn As SqlConnection = New ClsPub().cnQuatatix
        If cn Is Nothing Then Return 0
        Dim v As String = getSysP(cn, name)
        cn.Close()
        Return IIf(IsNumeric(v), Val(v), 0)
    End Function
#End Region

#Region "SysInitVal.ini"
    Private Shared ReadOnly Property IniFile() As String
        Get
            Return HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
        End Get
    End Property
    Public Shared Function gIniInfo(ByVal section As String, ByVal key As String) As String
        Return ClToMod.sGetINI(IniFile, section, key, "")
    End Function
    Public Shared Sub sIniInfo(ByVal section As String, ByVal key As String, ByVal value As String)
        ClToMod.WriteIni(IniFile, section, key, value)
    End Sub
#End Region

#Region "Connections"
    ''' <summary>The connection settings of the working server and database, with the role account.</summary>
    Public ReadOnly Property dbcon() As ClTo_C.Cls_ConnectDb
        Get
            Dim c As New ClTo_C.Cls_ConnectDb
            c.ServerName = SV
            c.DatabaseName = DB
            c.User_uid = RoleUsr
            c.User_Pwd = RolePwd
            Return c
        End Get
    End Property
    ''' <summary>An open connection to the working database; Nothing when it can't be opened or no one is logged in.</summary>
    Public Property cnQuatatix() As SqlConnection
        Get
            If SV Is Nothing Then Return Nothing
            If m_cn Is Nothing OrElse m_cn.State <> ConnectionState.Open Then m_cn = dbcon.Connect()
            Return m_cn
        End Get
        Set(ByVal value As SqlConnection)
            m_cn = value
        End Set
    End Property
    ''' <summary>An open connection to the given server and database, with the role account.</summary>
    Public Function Getcn(ByVal sv As String, ByVal db As String) As SqlConnection
        Dim c As ClTo_C.Cls_ConnectDb = dbcon
        c.ServerName = sv
        c.DatabaseName = db
        Return c.Connect()
    End Function
    ''' <summary>The major version of the SQL Server behind an open connection.</summary>
    Public Function GetVsNumType(ByVal cn As SqlConnection) As Integer
        Return CInt(Val(cn.ServerVersion.Split("."c)(0)))
    End Function
#End Region

#Region "Users, rights, catalogue"
    Public Shared Function getSysP(ByVal cn As SqlConnection, ByVal name As String) As String
        Dim p As New ClTo_G.Cls_GetSysPara
        p.SysPara = name
        Return p.GetSysPara(cn)
    End Function
    ''' <summary>The menu rights of a user; Para "DB,1" with RightCode 999 gives the versions the user may run.</summary>
    Public Function getRightMenu(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal para As String, ByVal rightCode As Integer, Optional ByVal isTreeView As Boolean = False) As DataTable
        Dim m As New ClTo_M.Cls_MenuRight
        m.OperationUid = uid
        m.Password = psw
        ' The callers' password already carries its ",###" mark.
        m.Ver = ""
        m.Para = para
        m.RightCode = rightCode
        m.IsTreeView = isTreeView
        Return m.MenuRight(cn)
    End Function
    ''' <summary>The UID of a user in the database of the connection.</summary>
    Public Function getDBUID(ByVal cn As SqlConnection, ByVal usr As String, ByVal psw As String) As Integer
        Dim u As New ClTo_I.Cls_IsUserName
        u.UserName = usr
        u.Password = psw
        Return u.IsUserName(cn)
    End Function
    ''' <summary>1 when the user is a system administrator, else 0.</summary>
    Public Function IsAdmin(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String) As Integer
        Dim a As New ClTo_I.Cls_IsSysAdmin
        a.OperationUid = uid
        a.Password = psw
        Return a.IsSysAdmin(cn)
    End Function
    ''' <summary>The databases (ServerName, DataBaseName, Description) of a server; db empty gives them all.</summary>
    Public Function getDatabases(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal sv As String, ByVal db As String) As DataTable
        Dim d As New ClTo_G.Cls_GetDbName
        d.OperationUid = uid
        d.Password = psw
        d.ServerName = sv
        d.DatabaseName = db
        Return d.GetDbName(cn)
    End Function
    Public Function getRole(ByVal cn As SqlConnection, ByVal id As Integer) As DataTable
        Dim r As New ClTo_G.Cls_GetRole
        r.ID = id
        Return r.GetRole(cn)
    End Function
    ''' <summary>Adds a role (id 0) or changes role id; the row read back holds its RightID.</summary>
    Public Function AddRole(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal name As String, ByVal rightID As Integer, ByVal id As Integer, ByVal desc As String) As DataTable
        Dim r As New ClTo_A.Cls_AddRole
        r.OperationUid = uid
        r.Password = psw
        r.Name = name
        r.RightID = rightID
        r.ID = id
        r.Description = desc
        Return r.AddRole(cn)
    End Function
    Public Function DelRole(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal id As Integer) As Integer
        Dim r As New ClTo_C.Cls_ClearRole
        r.OperationUid = uid
        r.Password = psw
        r.ID = id
        Return r.ClearRole(cn)
    End Function
    ''' <summary>The network's description: the system parameter gAllNet.</summary>
    Public Function getNetDesc(ByVal cn As SqlConnection) As String
        Return getSysP(cn, "gAllNet")
    End Function
    ''' <summary>The servers (Name, Description) seen from server sv; name empty gives them all.</summary>
    Public Function getServers(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal sv As String, ByVal name As String) As DataTable
        Dim s As New ClTo_G.Cls_GetServers
        s.OperationUid = uid
        s.Password = psw
        s.LocalServerName = sv
        s.Name = name
        Return s.GetServers(cn)
    End Function
    ''' <summary>The users and groups (UID, Name, CName, IsMember ...) that GetUsers gives for mode (0 by login or display name, 2 all) and name.</summary>
    Public Function getUser(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal mode As Integer, ByVal name As String) As DataTable
        Dim u As New ClTo_G.Cls_GetUsers
        u.OperationUid = uid
        u.Password = psw
        u.Mode = mode
        u.Name = name
        Return u.GetUsers(cn)
    End Function
    ''' <summary>The path (\subject\...) of catalogue entry cid, for the user of the session.</summary>
    Public Function getPath(ByVal cn As SqlConnection, ByVal cid As Long) As String
        Dim p As New ClTo_G.Cls_GetAllPath
        p.OperationUid = OperationUid
        p.Password = Password
        p.CID = cid
        Return p.GetAllPath(cn)
    End Function
    ''' <summary>The Suffix of catalogue entry cid (#Tpls, #RecycleBin, ... for a folder).</summary>
    Public Function getSuffix(ByVal cn As SqlConnection, ByVal cid As Long) As String
        Gca.OperationUid = OperationUid
        Gca.Password = Password
        Gca.CID = cid
        Return Gca.GetCatalog(cn).Rows(0)("Suffix").ToString()
    End Function
    ''' <summary>The entries of a catalogue; fromSeq -888 lists every ID under it.</summary>
    Public Function getCategory(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal cid As Long, ByVal fromSeq As Short) As DataTable
        Dim c As New ClTo_O.Cls_OpenCategory
        c.OperationUid = uid
        c.Password = psw
        c.CID = cid
        c.FromSeq = fromSeq
        Return c.OpenCategory(cn)
    End Function
    ''' <summary>The stored content (column ConTent) of a file of a table.</summary>
    Public Function getFileInfo(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal tableName As String, ByVal cid As Long, ByVal id As Integer) As DataTable
        Dim f As New ClTo_G.Cls_GetFileContent
        f.OperationUid = uid
        f.Password = psw
        f.TableName = tableName
        f.CID = cid
        f.ID = id
        Return f.GetFileContent(cn)
    End Function
    ''' <summary>The stored content (column ConTent) of a file itself (table Files, ID 0), as getFileInfo gives it.</summary>
    Public Function getFileContent(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal cid As Long) As DataTable
        Return getFileInfo(cn, uid, psw, "Files", cid, 0)
    End Function
    ''' <summary>System parameter name set to value by the user of the session (067 setstate: the default boxes).</summary>
    Public Function UpdateSysinfo(ByVal cn As SqlConnection, ByVal name As String, ByVal value As String) As Integer
        Dim s As New ClTo_U.Cls_UpdateQuatatix_Sys
        s.OperationUid = OperationUid
        s.Password = Password
        s.InfoName = name
        s.InfoValue = value
        s.RightCode = 4096
        Return s.UpdateQuatatix_Sys(cn)
    End Function
    ''' <summary>The State of catalogue entry cid (067 setstate).</summary>
    Public Function UpdateState(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal state As Short, ByVal cid As Long) As Integer
        Dim s As New ClTo_U.Cls_UpdateState
        s.OperationUid = uid
        s.Password = psw
        s.CID = cid
        s.State = state
        Return s.UpdateState(cn)
    End Function
    ''' <summary>The security levels (Mjid, name).</summary>
    Public Function getMj(ByVal cn As SqlConnection) As DataTable
        Return New ClTo_G.Cls_GetMj().GetMj(cn)
    End Function
    ''' <summary>The users and groups with rights on entry cid (UID, Name, CName, Rid the right bits, MJid the security level).</summary>
    Public Function getCIDRight(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal cid As Long) As DataTable
        Dim r As New ClTo_G.Cls_GetCIDRight
        r.OperationUid = uid
        r.Password = psw
        r.CID = cid
        Return r.GetCIDRight(cn)
    End Function
    ''' <summary>User or group usrId given the rights rightCode with security level secClass on entry cid.</summary>
    Public Function addCIDright(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal usrId As Integer, ByVal rightCode As Integer, ByVal secClass As Short, ByVal cid As Long) As Integer
        Dim r As New ClTo_A.Cls_AddUserRight
        r.OperationUid = uid
        r.Password = psw
        r.Uid = usrId
        r.ID = cid
        r.Slrole = rightCode
        r.SlMj = secClass
        Return r.AddUserRight(cn)
    End Function
    ''' <summary>The rights of user or group usrId on entry cid taken away.</summary>
    Public Function delCIDright(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal usrId As Integer, ByVal cid As Long) As Integer
        Dim r As New ClTo_C.Cls_ClearUserRight
        r.OperationUid = uid
        r.Password = psw
        r.Uid = usrId
        r.CID = cid
        Return r.ClearUserRight(cn)
    End Function
    ''' <summary>The urgencies (Emergency) (006 archiveEnter).</summary>
    Public Function getHj(ByVal cn As SqlConnection) As DataTable
        Return New ClTo_G.Cls_GetEmergency().GetEmergency(cn)
    End Function
    ''' <summary>Catalogue entry cid itself (006 archiveEnter).</summary>
    Public Function getSingleCategory(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal cid As Long) As DataTable
        Dim c As New ClTo_G.Cls_GetCatalog
        c.OperationUid = uid
        c.Password = psw
        c.CID = cid
        Return c.GetCatalog(cn)
    End Function
    ''' <summary>Server sv taken off the network (021 File_edit).</summary>
    Public Function delServer(ByVal cn As SqlConnection, ByVal sv As String) As Integer
        Dim d As New Cls_DropServer
        d.OperationUid = OperationUid
        d.Password = Password
        d.Name = sv
        Return d.DropServer(cn)
    End Function
    ''' <summary>Database db of server sv taken off its server (021 File_edit).</summary>
    Public Function delDatabase(ByVal cn As SqlConnection, ByVal sv As String, ByVal db As String) As Integer
        Dim d As New Cls_DropDbName
        d.OperationUid = OperationUid
        d.Password = Password
        d.ServerName = sv
        d.DatabaseName = db
        Return d.DropDbName(cn)
    End Function
    ''' <summary>Entry cid back out of the recycle bin; the row's first column is the entry it is back under (051 RcyBinOP).</summary>
    Public Function RestoreRB(ByVal cn As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal cid As Integer) As DataTable
        Dim u As New ClTo_U.Cls_UnDeleteCatalog
        u.OperationUid = uid
        u.Password = psw
        u.ID = cid
        Return u.UnDeleteCatalog(cn)
    End Function
#End Region

#Region "Values"
    ''' <summary>ob2 where ob1 is Nothing, DBNull or empty; else ob1.</summary>
    Public Function TrimNullEmpty(ByVal ob1 As Object, ByVal ob2 As Object) As Object
        If ob1 Is Nothing OrElse IsDBNull(ob1) OrElse ob1.ToString() = String.Empty Then Return ob2
        Return ob1
    End Function
    ''' <summary>"" where ob1 is Nothing, DBNull or empty; else ob1 between before and after.</summary>
    Public Function TrimNullEmpty(ByVal ob1 As Object, ByVal before As String, ByVal after As String) As String
        If ob1 Is Nothing OrElse IsDBNull(ob1) OrElse ob1.ToString() = String.Empty Then Return ""
        Return before & ob1.ToString() & after
    End Function
    ''' <summary>DES with the given 8-character key (DES.vb); a value that can't be coded comes back as it was.</summary>
    Public Shared Function EncryptDES(ByVal encryptString As String, ByVal encryptKey As String) As String
        Try
            Return Global.DES.EncryptDES(encryptString, encryptKey)
        Catch
            Return encryptString
        End Try
    End Function
    Public Shared Function DecryptDES(ByVal decryptString As String, ByVal decryptKey As String) As String
        Try
            Return Global.DES.DecryptDES(decryptString, decryptKey)
        Catch
            Return decryptString
        End Try
    End Function
#End Region

#Region "Skin login"
    ''' <summary>
    ''' The login of an html skin's form (198 web/Default.aspx, posted with PageName=login): the posted
    ''' UserName and UserPsw, checked as 036's password login checks them; a wrong pair is refused with its alert,
    ''' a right one logs the user in and goes on to the main frame.
    ''' </summary>
    Public Shared Sub Qy12345Login(ByVal page As System.Web.UI.Page)
        SV = gIniInfo("login", "ServerName")
        DB = gIniInfo("login", "DataBaseName")
        RoleUsr = gIniInfo("login", "RoleName")
        RolePwd = gIniInfo("login", "RolePassword")
        sUserVer = gIniInfo("login", "SysVerName")
        curSV = SV
        curDB = DB
        Dim name As String = Trim(page.Request.Form("UserName"))
        Dim psw As String = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(page.Request.Form("UserPsw") & "", "MD5")
        Dim pub As New ClsPub
        Dim cn As SqlConnection = pub.cnQuatatix
        Dim isName As New ClTo_I.Cls_IsUserName
        isName.UserName = name
        isName.Password = psw & ",###LOGIN"
        Dim uid As Integer = isName.IsUserName(cn)
        Dim isUser As New ClTo_I.Cls_IsUser
        isUser.OperationUid = uid
        isUser.Password = psw
        If isUser.IsUser(cn) = 0 Then
            cn.Close()
            page.Response.Write("<script>alert(""用户名或密码错误"");history.back();</script>")
            page.Response.End()
        End If
        Dim menu As DataTable = pub.getRightMenu(cn, uid, isName.Password, "DB,1", 999, False)
        If Not menu Is Nothing AndAlso menu.Rows.Count > 0 Then nUserVer = CShort(menu.Rows(0).Item("Sequence"))
        cn.Close()
        curName = name
        curCName = name
        OperationUid = uid
        curUID = uid
        Password = psw
        page.Response.Redirect(page.ResolveUrl("~/MisFrame/manage.aspx"))
    End Sub
#End Region
End Class
