Imports ZaltaTro.Db
Imports GARRAVEX.System
Imports System.Drawing
Imports GARRAVEX
Imports System.Configuration
Imports System.Web.UI
Imports Ajax

Imports System.Data.SqlClient
Imports System.Data
Imports GARRAVEXLibrary.GARRAVEX_UserConn

''' <summary>
''' Code-behind for the top banner frame. Page_Load fills the hidden server and database fields, the
''' title, the greeting and the date. It then shows or hides each navigation link from system
''' parameters read through gDbInfo, and from HasRight for the client records link. Last it builds
''' an optional keep-alive script and an optional ActiveX login call.
''' </summary>
Public Class MisFrame_Top
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Feature switches set in Page_Load from system parameters; they are public, so the page
    ''' markup can read them.
    ''' </summary>
    Public MisMailBox As Boolean
    Public MisForum As Boolean
    Public MisClientManage As Boolean
    Public MisCommune As Boolean
    ''' <summary>
    ''' True only when the gAllNet parameter equals one fixed text; see gIsQUATATIX.
    ''' </summary>
    Public IsQUATATIX As Boolean

    Public navigatorWidth As Integer = 250


    ''2009-5-7 允许自动刷新
    Public AplicationPath As String

    ''' <summary>
    ''' PhysicalApplicationPath normally ends with a separator, so DirectoryName gives the
    ''' application folder itself: "D:\web\mis\" becomes "D:\web\mis", and the ini file sits in that
    ''' folder.
    ''' </summary>
    Dim MyFileInfo As New System.IO.FileInfo(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
    Dim DPath As String = MyFileInfo.DirectoryName
    ''' <summary>
    ''' Read by IniCAS under the CAS section.
    ''' </summary>
    Dim inifilePath As String = DPath & "\SysInitVal.ini"

    ''' <summary>
    ''' Filled only when the RefreshAble setting is "1"; otherwise it stays Nothing.
    ''' </summary>
    Public RefreshTimeScript As String


#Region " Web 窗体设计器生成的代码 "

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。

    Protected WithEvents SYS_NAME As System.Web.UI.WebControls.Label
    Protected WithEvents _Date As System.Web.UI.WebControls.Label
    Protected WithEvents UserCName As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents InfoSearch As System.Web.UI.WebControls.HyperLink
    Protected WithEvents PMail_mireMex As System.Web.UI.WebControls.HyperLink
    Protected WithEvents _Forum As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Commune As System.Web.UI.WebControls.HyperLink
    Protected WithEvents ClientManager As System.Web.UI.WebControls.HyperLink
    Protected WithEvents BankCard As System.Web.UI.WebControls.HyperLink
    Protected WithEvents GDBJ As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Help As System.Web.UI.WebControls.HyperLink
    Protected WithEvents _Exit As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SV As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents CID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents CIDs As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents DB As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents nsv As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents ndb As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents ipcid As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents JavaScript As System.Web.UI.WebControls.Label
    Protected WithEvents TopForm As System.Web.UI.HtmlControls.HtmlForm
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Lets the Ajax library emit client-side proxies for this page type on each load.
        Utility.RegisterTypeForAjax(GetType(MisFrame_Top))
        ' '规定是System.Web.HttpContext.Current.Request!
        'EN:Please note you must use "System.Web.HttpContext.Current.Request"

        Try
            Dim UserConn As New GARRAVEX.UserConn.UserConn

            ' nsv/ndb take the names from the user connection object, while SV/DB below take the
            ' current ones from ClsPub.
            Me.nsv.Value = UserConn.SerSVName
            Me.ndb.Value = UserConn.SerDBName

            Dim tem_rawurl As String = System.Web.HttpContext.Current.Request.RawUrl.ToUpper
            Dim tem_aplicationpath As String = System.Web.HttpContext.Current.Request.ApplicationPath.ToUpper

            ' Finds the application path case-insensitively but cuts it from the original URL, so
            ' its casing is kept: "/Mis/MisFrame/top.aspx" with "/MIS" gives index 0, length 4,
            ' "/Mis". If it is not found, IndexOf returns -1, Substring throws, and the empty
            ' Catch skips the rest of the setup.
            AplicationPath = System.Web.HttpContext.Current.Request.RawUrl.Substring(tem_rawurl.IndexOf(tem_aplicationpath), tem_aplicationpath.Length)
            Dim tType As String = System.Web.HttpContext.Current.Request.QueryString("tType") '2011-10-28:用于判断是否是personalList.aspx调用的top.aspx(personalList.aspx无流程欢迎、客户资料等)

            Dim tempCls As New ClsPub

            Me.SV.Value = ClsPub.curSV
            Me.DB.Value = ClsPub.curDB
            Me.ipcid.Value = ClsPub.curUID
            Me.SYS_NAME.Text = ClsPub.gIniInfo("login", "SysTitle")

            Me.UserCName.Value = GetRegUserName()
            ' Long date text followed by the Chinese weekday from WeekDayOfCN.
            Me._Date.Text = Now.ToLongDateString() + " " + WeekDayOfCN(Now())
            Me._Forum.Attributes.Add("onClick", "openForum();")
            Me.Commune.Attributes.Add("onClick", "openCommune();")

            Me.PMail_mireMex.Attributes.Add("onClick", "popWin(this);")
            Me.InfoSearch.Attributes.Add("onClick", "popWin(this);")
            Me.ClientManager.Attributes.Add("onClick", "popWin(this);")

            ' Each switch goes through gDbInfo, so an empty or "0" parameter turns the feature
            ' off.
            Me.MisMailBox = gDbInfo("MisMailBox")
            Me.MisForum = gDbInfo("MisForum")
            Me.MisClientManage = gDbInfo("MisClientManage")
            Me.MisCommune = gDbInfo("MisCommune")
            Me.IsQUATATIX = gIsQUATATIX("gAllNet")

            ' HasRight returns 1 or 2. The client records link needs 1, the MisClientManage switch
            ' and a positive cUserCMID; every other case hides it.
            Dim CanRead As Byte = Me.HasRight
            ''【无用】客户管理
            If CanRead = 1 Then
                If Me.MisClientManage Then
                    If ClsPub.cUserCMID > 0 Then
                        Me.ClientManager.Text = "&nbsp;\ &nbsp;客户资料"
                        Me.ClientManager.Style("DisPlay") = ""
                    Else
                        Me.ClientManager.Style("DisPlay") = "None"
                    End If
                Else
                    Me.ClientManager.Style("DisPlay") = "None"
                End If
            Else
                Me.ClientManager.Style("DisPlay") = "None"
            End If

            ''银行卡
            Dim Infos As String = gDbInfo("MisBankCard")
            ' gDbInfo returns a Boolean, and storing it in a String gives "True" or "False", which
            ' is why the lowercased text is compared with "true".
            If Infos.ToLower = "true" Then
                Me.BankCard.Text = "&nbsp;\ &nbsp;银行卡"
                Me.BankCard.Style("DisPlay") = ""
                Me.BankCard.Target = "_blank"
                Me.BankCard.NavigateUrl = "../bankCard/CardManagement.aspx"
            Else
                Me.BankCard.Style("DisPlay") = "None"
            End If

            ''归档编辑
            Dim KInfos As String = gDbInfo("MisArcEdit")
            If KInfos.ToLower = "true" Then
                Me.GDBJ.Text = "&nbsp;\ &nbsp;归档编辑"
                Me.GDBJ.Style("DisPlay") = ""
                Me.GDBJ.Target = "_blank"
                Me.GDBJ.NavigateUrl = "../Archive/GDBJ.aspx"

            Else
                Me.GDBJ.Style("DisPlay") = "None"
            End If

            ' A NETWEB user gets the mail link shown and a MYINFOBOX user gets it hidden. Any
            ' other version leaves its style unchanged. Its text is overwritten again in the
            ' info-search block below.
            If Me.MisMailBox = True Then
                If ClsPub.cUserVer.ToUpper = "NETWEB" Then
                    Me.PMail_mireMex.Text = "&nbsp;\ &nbsp;流程邮局"
                    Me.PMail_mireMex.Style("DisPlay") = ""
                Else
                    If ClsPub.cUserVer.ToUpper = "MYINFOBOX" Then
                        Me.PMail_mireMex.Style("DisPlay") = "None"
                    End If
                End If
            Else
                Me.PMail_mireMex.Style("DisPlay") = "None"
            End If

            ' The forum link needs both the MisForum switch and a positive forum id for the user.
            If Me.MisForum = True Then
                ''论坛
                If ClsPub.cUserBBSID > 0 Then
                    Me._Forum.Text = "&nbsp;\ &nbsp;论坛中心"
                    Me._Forum.Style("DisPlay") = ""
                Else
                    Me._Forum.Style("DisPlay") = "None"
                End If
            Else
                Me._Forum.Style("DisPlay") = "None"
            End If

            ''同事录
            If Me.MisCommune = True Then
                ' With Visible False the link is not rendered at all, so the style only matters
                ' when it is shown.
                Me.Commune.Visible = True
                Me.Commune.Style("DisPlay") = ""
            Else
                Me.Commune.Visible = False
                Me.Commune.Style("DisPlay") = "None"
            End If

            ''帮助Help
            Me.Help.Attributes.Add("onClick", "window.open('Help.aspx');")
            Me.Help.Text = "&nbsp;\ &nbsp;帮助"

            Dim Str As String = ""
            ''退出 2010-7-15
            If IniCAS("OPen", "False") = False Then
                Str += "top.location.href=""../MisFrame/login.aspx?lgt=EE"""
            Else
                Str += "top.window.close();"
            End If
            ''退出
            Me._Exit.Attributes.Add("onclick", Str)

            ''信息检索
            Dim tem_bool As Boolean = gDbInfo("MisInfoSearch")
            ' With info search hidden, the mail link text drops its leading separator.
            If tem_bool = False Then
                Me.InfoSearch.Style.Add("display", "none")
                Me.PMail_mireMex.Text = "流程邮局"
            Else
                Me.InfoSearch.Style.Add("display", "")
                Me.PMail_mireMex.Text = "&nbsp;\ &nbsp;流程邮局"
            End If

            ' Launching from the desktop tool removes the exit link completely.
            If Request.QueryString("LoginType") = "DesktopTool" Then
                Me._Exit.Visible = False
            End If

            ''----------------------------------------------------------------------start---2009-5-8
            ''允许自动刷新
            Dim RefreshUrl As String = ConfigurationManager.AppSettings("RefreshUrl").ToString() & "?SessionID=" & Session.SessionID
            ' Read as seconds: the script appends "000" to make milliseconds, so 60 becomes
            ' setTimeout(...,60000).
            Dim RefreshTime As Integer = ConfigurationManager.AppSettings("RefreshTime")
            Dim RefreshAble As Boolean = ConfigurationManager.AppSettings("RefreshAble") = "1"
            ''生成对应客户端谁的自动刷新脚本
            If RefreshAble Then
                ''refreshstr是刷新方法，其属性确定是否刷新，等于"0"时不刷新，等于"1"时刷新
                RefreshTimeScript = " <script language=""JavaScript"">" & vbLf & vbCr
                ' Each script name is prefixed with the page ClientID to keep it distinct.
                ' attachEvent and ActiveXObject tie this script to Internet Explorer.
                RefreshTimeScript += " window.attachEvent(""onload"", " & Me.ClientID & "_postRefresh);" & vbLf & vbCr
                RefreshTimeScript += " var " & Me.ClientID & "_xmlhttp=null;" & vbLf & vbCr
                RefreshTimeScript += " function " & Me.ClientID & "_postRefresh(){" & vbLf & vbCr
                RefreshTimeScript += " var " & Me.ClientID & "_xmlhttp = new ActiveXObject(""Msxml2.XMLHTTP"");" & vbLf & vbCr
                ' A synchronous POST. Math.random() is added after "&" so each request URL differs
                ' and is not served from cache, e.g. "...?SessionID=abc&0.42".
                RefreshTimeScript += " " & Me.ClientID & "_xmlhttp.Open(""POST"", """ & RefreshUrl & "&""+Math.random(), false);" & vbLf & vbCr
                RefreshTimeScript += " " & Me.ClientID & "_xmlhttp.Send();" & vbLf & vbCr
                RefreshTimeScript += " var refreshStr= " & Me.ClientID & "_xmlhttp.responseText;" & vbLf & vbCr

                RefreshTimeScript += " try {" & vbLf & vbCr
                RefreshTimeScript += " var refreshStr2=refreshStr;" & vbLf & vbCr
                RefreshTimeScript += " }" & vbLf & vbCr
                RefreshTimeScript += " catch(e) {}" & vbLf & vbCr

                ' Re-arms the timer after each request, so the POST repeats for as long as the
                ' page stays open.
                RefreshTimeScript += " setTimeout(""" & Me.ClientID & "_postRefresh()""," & RefreshTime & "000);" & vbLf & vbCr
                RefreshTimeScript += " }" & vbLf & vbCr
                RefreshTimeScript += "<" & "/" & "script>"
            End If
            ''----------------------------------------------------------------------end---2009-5-8


            If ClsPub.HasActiveX = True Then
                ' Each value is passed through JsEncode before it goes inside a single-quoted
                ' script literal, so quotes or backslashes in it cannot end the literal.
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Ax", "fso=new ActiveXObject('VeldeLix.ThridHandler');fso.SetSerConnect(document.location.href,1);fso.SetLogin('" & JsEncode(ClsPub.OperationUid) & "','" & JsEncode(ClsPub.Password) & "','" & JsEncode(ClsPub.curCName) & "');", True)
            End If




        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' DayOfWeek counts from Sunday as 0 and indexes the array: a Wednesday (3) gives "星期三".
    ''' </summary>
    Function WeekDayOfCN(ByVal dt As DateTime) As String
        Dim weekday() As String = {"日", "一", "二", "三", "四", "五", "六"}
        Return "星期" & weekday(dt.DayOfWeek)
    End Function

    ''' <summary>
    ''' Reads the mireMexCMid system parameter. An empty value returns 2 at once; otherwise the
    ''' current user's read right on that id decides between 1 and 2. The connection is closed
    ''' before either return.
    ''' </summary>
    Function HasRight() As Byte
        ''1：具有读档权限，显示其档案资料选项   2:不显示其档案资料选项
        Dim tmpGARRAVEX As GARRAVEXLibrary.GARRAVEX_UserConn = New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim CN As SqlClient.SqlConnection
        CN = tmpGARRAVEX.U_GetSqlDBconn

        Dim GetPara As New ZaltaTro.ClTo_G.Cls_GetSysPara

        GetPara.SysPara = "mireMexCMid"

        Dim CMid As Object = GetPara.GetSysPara(CN)
        ' CMid is an Object, so this comparison with "" is late-bound.
        If CMid = "" Then
            ''无客户资料
            CN.Close()
            Return 2
        End If

        Dim GetRight As New ZaltaTro.ClTo_G.Cls_GetRight
        GetRight.ID = CMid
        GetRight.OperationUid = tmpGARRAVEX.UserUID
        GetRight.Password = tmpGARRAVEX.UserPsw
        GetRight.GetRight(CN)
        CN.Close()
        If GetRight.CanReadFile = True Then
            Return 1
        Else
            Return 2
        End If
    End Function

    ''' <summary>
    ''' Starts from curCName. When the table has rows, the name becomes UserCName plus DRZW (empty
    ''' when DBNull) plus the greeting. A Nothing table appends the greeting to curCName. An empty
    ''' table returns curCName unchanged, without the greeting.
    ''' </summary>
    Function GetRegUserName() As String

        Dim GetCmd As New ZaltaTro.ClTo_G.Cls_GetRegUser
        Dim ReDt As DataTable
        Dim CN As SqlClient.SqlConnection

        GetCmd.OperationUid = ClsPub.curUID
        GetCmd.UID = ClsPub.curUID
        Dim UserConn As New GARRAVEX.UserConn.UserConn

        CN = UserConn.GetSqlDBconn(ClsPub.curSV, ClsPub.curDB)


        Dim UserName As String = ClsPub.curCName
        ReDt = GetCmd.GetRegUser(CN)
        If ReDt IsNot Nothing Then
            If ReDt.Rows.Count > 0 Then
                UserName = ReDt.Rows(0)("UserCName") & IIf(IsDBNull(ReDt.Rows(0)("DRZW")), "", ReDt.Rows(0)("DRZW").ToString) & ",您好"
            End If
        Else
            UserName = UserName & ",您好"
        End If

        CN.Close()
        Return UserName
    End Function


#Region "信息检索 2009-9-3"
    ''' <summary>
    ''' Maps "" and "0" to False and "1" to True. Any other text goes through CBool: "True"/"false"
    ''' parse, nonzero numeric text gives True, and other text throws InvalidCastException, which
    ''' Page_Load's Catch absorbs.
    ''' </summary>
    Function gDbInfo(ByVal InfoName As String) As Boolean
        ''2009-9-3
        '系统配置信息检索

        Dim ReTrue As Boolean
        Dim MydbInfo As New GetQuatatix_Sys
        Dim fInfo As String = MydbInfo.GetSysPara(InfoName)
        If fInfo = "" Then
            ReTrue = False
        ElseIf fInfo = "0" Then
            ReTrue = False
        ElseIf fInfo = "1" Then
            ReTrue = True
        Else
            ReTrue = CBool(fInfo)
        End If
        Return ReTrue
    End Function

    ''' <summary>
    ''' True only on an exact, case-sensitive match with one fixed text; any other value, including
    ''' empty, gives False.
    ''' </summary>
    Function gIsQUATATIX(ByVal InfoName As String) As Boolean
        ''2009-9-3
        '系统配置信息检索

        Dim MydbInfo As New GetQuatatix_Sys
        Dim rback As Boolean = False
        Dim fInfo As String = MydbInfo.GetSysPara(InfoName)
        If fInfo = "绍林科技" Then
            rback = True
        Else
            rback = False
        End If
        Return rback
    End Function
#End Region

    Private Shared Function JsEncode(ByVal value As Object) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In Convert.ToString(value)
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Caches the ini value in Application state under sName. The ini file is read only on the
    ''' first call; later calls return the cached text, so edits to the file take effect only after
    ''' the application restarts. Any other Application entry with the same key is shared.
    ''' </summary>
    Private Function IniCAS(ByVal sName As String, ByVal sDefault As String) As String
        If System.Web.HttpContext.Current.Application(sName) Is Nothing Then
            System.Web.HttpContext.Current.Application(sName) = ZaltaTro.ClToMod.sGetINI(inifilePath, "CAS", sName, sDefault)
        End If
        IniCAS = System.Web.HttpContext.Current.Application(sName).ToString
    End Function

End Class
