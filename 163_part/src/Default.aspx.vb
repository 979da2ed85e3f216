Imports Ajax
Imports System.Data.SqlClient
Imports GARRAVEXLibrary
Imports GARRAVEX.ICO
Imports ZaltaTro


Partial Class PublicFile_Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first load and postback alike. It checks the login, registers the
    ''' page's Ajax methods, emits the connection variables the client scripts use, and reads
    ''' Set.ini from the page's own folder. It then stores the catalog scope in Session and
    ''' configures the tree control.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CheckLogin is called with two empty strings and only on the first load, so a postback
        ' keeps whatever login the session already holds.
        If Not Page.IsPostBack Then
            Dim LoginAny As New LoginAnyone
            LoginAny.CheckLogin(String.Empty, String.Empty)
        End If

        Dim User As New GARRAVEX.UserConn.UserConn

        ' Registering this page type exposes every method marked with AjaxMethod below to client
        ' script. Each of those methods asks for read/write session access, so they can read and
        ' change the same Session keys this handler sets.
        Utility.RegisterTypeForAjax(GetType(PublicFile_Default))

        Dim oUserConn As New GARRAVEX.UserConn.UserConn

        ' Each call wraps one statement in its own script block, and the three blocks are appended
        ' in order. The first defines uid as a bare number, while Sv and Db are quoted strings
        ' holding the current server and database names.
        js.Text &= AddJavaScript("var uid=" & ClsPub.OperationUid & ";")
        js.Text &= AddJavaScript("Sv='" & oUserConn.SerSVName & "';")
        js.Text &= AddJavaScript("Db='" & oUserConn.SerDBName & "'")

        ' The comparison is case-insensitive, so "Anyone" or "ANYONE" also gets the clickable
        ' login link instead of the welcome text.
        If User.UserName.ToLower <> "anyone" Then
            LoginMeg.Text = User.UserCName & ",欢迎!"
        Else
            LoginMeg.Text = "<a onclick=""LoginPage();"" style=""color:White;cursor:hand;"">登录</a>"
        End If

        '根据系统配置文件，初始化Session
        Const strClassName As String = "Default"
        ' The request's physical path points at the .aspx file itself. Removing its Name leaves
        ' the folder. For example, C:\site\Pub\Default.aspx becomes C:\site\Pub\, and "\Set.ini"
        ' is appended to that. Every setting is read from the "Default" section of that file.
        Dim Dir_D As New IO.DirectoryInfo(System.Web.HttpContext.Current.Request.PhysicalPath)
        Dim path As String = Dir_D.FullName.Replace(Dir_D.Name, "")
        Dim StrCatalog As String = ClToMod.sGetINI(path & "\Set.ini", strClassName, "Catalog", String.Empty) ''获取默认值的类型
        Dim StrCID As String = ClToMod.sGetINI(path & "\Set.ini", strClassName, "Cid", "0")
        Dim Title As String = ClToMod.sGetINI(path & "\Set.ini", strClassName, "Title", String.Empty)

        Dim TitleImg As String = ClToMod.sGetINI(path & "\Set.ini", strClassName, "TitleImg", String.Empty)


        Dim boolNoArchive As Boolean = False
        Dim boolArchive As Boolean = False
        Dim strExceptLike As String = String.Empty
        ' The Catalog setting picks the scope. "" or "0" sets no restriction. "1" sets the
        ' archive-only flag and the mode=50/51 filter. "2" sets the non-archive flag and a filter
        ' on mode<50 that also excludes the #Tpls and #RecycleBin suffixes. Any other value
        ' matches no Case, so the False/empty defaults above stay in force.
        Select Case StrCatalog
            Case "", "0"
                boolNoArchive = False
                boolArchive = False
                strExceptLike = String.Empty
            Case "1"
                '案卷
                boolNoArchive = False
                boolArchive = True
                strExceptLike = "mode=50 or mode=51"
            Case "2"
                '文件夹
                boolNoArchive = True
                boolArchive = False
                strExceptLike = "mode<50 and suffix<>'#Tpls' and suffix<>'#RecycleBin'"
        End Select

        ' These three Session keys carry the scope to later Ajax calls. GetCatalogList, SheachWd
        ' and AllFind read them back, so they must be set here before the client calls those
        ' methods.
        Session("OnlyNoArchive") = boolNoArchive
        Session("OnlyArchive") = boolArchive
        Session("IniCid") = StrCID
        '初始化树
        MisTreeView1.InitSV = User.SerSVName
        MisTreeView1.InitDB = User.SerDBName
        MisTreeView1.OrgNum = 2
        ' The tree is rooted at the configured Cid, which defaults to "0" when the key is missing.
        MisTreeView1.TopId = StrCID
        ' The string Cid is compared numerically with 0. "0" hides the tree header, and any other
        ' number, such as "15", shows it.
        MisTreeView1.ShowHead = IIf(StrCID = 0, False, True)
        ' Clicking a node runs AllLoad_1 with the node's element id and then hides the element
        ' with id TreeView.
        MisTreeView1.JavaScript = "AllLoad_1(el.id);getElById('TreeView').style.display='none';"
        MisTreeView1.JavaScript_oncontextmenu = ""

        ' The filter chosen from the Catalog setting goes to the tree as its _NotShowLi
        ' expression. It is empty when no scope is configured.
        MisTreeView1._NotShowLi = strExceptLike
        TitleDiv.Style("background") = "url(images/header.jpg)"
        Me.Title = Title
    End Sub

    ''' <summary>
    ''' Returns the script wrapped in an opening and closing script tag, each part ending with a
    ''' carriage return. The script text is inserted as given, with no escaping.
    ''' </summary>
    Function AddJavaScript(ByVal Script As String) As String
        Dim Js As String = "<script language=""javascript"">" & vbCr
        Js &= Script & vbCr
        Js &= "</script>" & vbCr
        Return Js
    End Function

    ''' <summary>
    ''' The server and database names come from a new UserConn instance, the same source Page_Load
    ''' used for Sv and Db.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetSv() As String
        Dim user As New GARRAVEX.UserConn.UserConn
        Return user.SerSVName
    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDb() As String
        Dim user As New GARRAVEX.UserConn.UserConn
        Return user.SerDBName
    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDate(ByVal CId As Int64) As DataTable
        Dim OpenCat As New GARRAVEX.Catalog.CatalogBase
        Dim Table As DataTable = OpenCat.OpenCategory(CId, 0, "")
        Return Table
    End Function

    ''' <summary>
    ''' Switches the current connection to the given server and database through UserConn.ReSet. It
    ''' then returns the UserUID read after the switch, so the client gets the user id for the new
    ''' database.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function ReSetSession(ByVal sv As String, ByVal db As String) As Integer
        Dim user As New GARRAVEX.UserConn.UserConn
        user.ReSet(sv, db)

        Return user.UserUID
    End Function

    ''' <summary>
    ''' An empty string is passed to GetDbList as its only argument.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDbList() As DataTable
        Dim sd As New GARRAVEX.System.SvDb
        Return sd.GetDbList("")
    End Function

    ''' <summary>
    ''' Reads SV and DB from the query string. It calls U_ReSet only when both are non-empty and at
    ''' least one differs from the current connection. Since VB's And/Or evaluate both sides, every
    ''' comparison runs even when the first one decides the result.
    ''' </summary>
    Public Sub ChSession()
        Dim U As New GARRAVEXLibrary.GARRAVEX_UserConn
        If Request.QueryString("SV") <> "" And Request.QueryString("DB") <> "" Then
            If Request.QueryString("SV") <> U.SerSVName Or Request.QueryString("DB") <> U.SerDBName Then
                U.U_ReSet(Request.QueryString("SV"), Request.QueryString("DB"))
            End If
        End If
    End Sub

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUid() As Integer
        Dim user As New GARRAVEX.Catalog.CatalogBase

        Return user.UserUID
    End Function

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetPath(ByVal type As String, ByVal Cid As String) As String

        Dim search As New GARRAVEX.Catalog.CatalogBase

        ' Search and SearchSP results have no catalog location, so those types, and an empty Cid,
        ' return an empty path. Any other type with a Cid returns the catalog's path from
        ' CatalogBase.
        If type <> "Search" And Cid <> "" And type <> "SearchSP" Then
            Return search.GetPath(Cid)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The search is scoped by the starting Cid and the two archive flags that Page_Load stored in
    ''' Session. A Session value that was never set converts to 0 or False.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetCatalogList(ByVal CID As Long, ByVal TopNum As Integer) As DataTable
        Dim Se As New GARRAVEX.Catalog.Search_Super
        Dim StrCid As Long = Session("IniCid") '获取IniCid
        Dim OnlyNo As Boolean = Session("OnlyNoArchive")
        Dim OnlyAr As Boolean = Session("OnlyArchive")

        ' The remaining positional arguments are fixed: an empty keyword, the flag set False,
        ' False, True, False, then 10, an empty string and -777.
        Dim DT As DataTable = Se.SuperSearch(StrCid, String.Empty, OnlyAr, OnlyNo, False, False, True, False, 10, String.Empty, -777)
        Return DT
    End Function

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function SheachWd(ByVal CID As Long, ByVal KeyWord As String) As DataTable
        Dim SearchValue As New GARRAVEX.Catalog.SearchValue
        Dim StrCid As Long = Session("IniCid") '获取IniCid
        Dim OnlyArchive As Boolean
        Dim OnlyNoArchive As Boolean
        OnlyNoArchive = Session("OnlyNoArchive")
        OnlyArchive = Session("OnlyArchive")
        SearchValue.CID = StrCid
        ' The client sends the keyword URL-encoded, so it is decoded here before being stored on
        ' SearchValue.
        SearchValue.SearKey = System.Web.HttpUtility.UrlDecode(KeyWord)
        SearchValue.OnlyArchive = OnlyArchive
        SearchValue.OnlyNOArchive = OnlyNoArchive

        SearchValue.OrderBy = String.Empty
        SearchValue.CateGory = True
        SearchValue.Entry = True
        SearchValue.FullText = True
        SearchValue.OtherField = True
        ' The time window runs from 100 years before now up to now.
        SearchValue.T1 = Now.AddYears(-100)
        SearchValue.T2 = Now

        Dim DT As DataTable = Search(String.Empty)

        Return DT
    End Function

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetXml(ByVal CId As Int64, ByVal Kind As Integer) As DataTable
        Dim Request As System.Web.HttpRequest = System.Web.HttpContext.Current.Request
        Dim DataSet As New DataSet

        ' Columns.xml is read from DigitalArchives/XML under the application root, and its first
        ' table is returned. The CId and Kind arguments do not affect the result.
        DataSet.ReadXml(Request.PhysicalApplicationPath & "/DigitalArchives/XML/Columns.xml")

        Return DataSet.Tables(0)

    End Function
    ''' <summary>
    ''' Opens one catalog's contents with the given sort order. The -888 argument is passed through
    ''' unchanged.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function openCatlog(ByVal Id As Int64, ByVal OrderBy As String) As DataTable
        Dim OpenCat As New GARRAVEX.Catalog.CatalogBase

        Dim Table As DataTable = OpenCat.OpenCategory(Id, -888, OrderBy)

        Return Table

    End Function
    ''' <summary>
    ''' 基于findcatagor()方法用于搜索数据之后的 返回分类
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function openSearchCatlog(ByVal Id As Int64, ByVal OrderBy As String) As DataTable
        Dim OpenCat As New GARRAVEX.Catalog.CatalogBase

        ' Same call as openCatlog plus a fourth argument of 1.
        Dim Table As DataTable = OpenCat.OpenCategory(Id, -888, OrderBy, 1)

        Return Table

    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function openOrgCatlog() As DataTable
        Dim open As New GARRAVEX.Catalog.CatalogBase

        Dim orgCat As DataTable = open.GetOrgCatalog
        Return orgCat
    End Function
    ''' <summary>
    ''' A fresh SearchValue is created here, and its properties are passed in order to SuperSearch
    ''' along with the caller's OrderBy and -888.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function Search(ByVal OrderBy As String) As DataTable
        Dim SearchValue As New GARRAVEX.Catalog.SearchValue
        Dim superSearch As New GARRAVEX.Catalog.Search_Super

        Dim tb As DataTable = superSearch.SuperSearch(SearchValue.CID, SearchValue.SearKey, SearchValue.OnlyArchive, SearchValue.OnlyNOArchive, SearchValue.OtherField, _
                        SearchValue.CateGory, SearchValue.Entry, SearchValue.FullText, SearchValue.T1, SearchValue.T2, OrderBy, -888)

        Return tb
    End Function

    ''' <summary>
    ''' Works like Search, but uses ProcessStatesValue and passes its properties in order to
    ''' Search_processStates.ProcessStates.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
       Public Function SearchSP() As DataTable
        Dim state As New GARRAVEX.Catalog.Search_processStates
        Dim StateValue As New GARRAVEX.Catalog.ProcessStatesValue

        Dim tb As DataTable = state.ProcessStates(StateValue.CID, StateValue.Jyed, StateValue.Jying, StateValue.CateGory, StateValue.Entry, _
                        StateValue.Pzed, StateValue.Pzing, StateValue.CName, StateValue.StartDate, StateValue.EndDate)
        Return tb

    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetPageSize(ByVal Size As Integer) As Integer
        Dim dir As New System.IO.DirectoryInfo(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
        Dim Path As String = dir.FullName

        Dim NumStr As String = ClToMod.sGetINI(Path & "\DigitalArchives\Set.ini", "Default", "Rows", String.Empty)
        Dim Num As Integer = 0
        ' The default is an empty string, so a missing key fails CInt and falls back to 25, as
        ' does any non-numeric value. For example, "40" gives 40 and "abc" gives 25.
        Try
            Num = CInt(NumStr)
        Catch ex As Exception
            Num = 25
        End Try
        Return Num
    End Function

    ''' <summary>
    ''' 将系统中的F5,ctrl+r 刷新与页面刷新统一，放置出现切换视图时，刷新时，刷新的列不改变
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetCatlog(ByVal Cids As String, ByVal XmlCol() As String) As DataTable
        Dim ds As New DataSet
        Dim catBase As New GARRAVEX.Catalog.CatalogBase
        Dim Where As String = String.Empty

        Dim CID As New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID
        Dim obj As New GARRAVEX.UserConn.UserConn
        ' This connection is handed to GetCatalogFromCID. It is closed in the Finally block, so it
        ' is released even when the query throws.
        Dim SqlConn As SqlConnection = obj.GetSqlDBconn

        CID.CIDs = Cids
        CID.OperationUid = obj.UserUID
        CID.Password = obj.UserPsw

        Dim dt As DataTable = Nothing
        ' CIDs, OperationUid and Password must all be set before this call. The query runs with
        ' the current user's UID and password.
        Try
            dt = CID.GetCatalogFromCID(SqlConn)  '获取到的基础数据
        Finally
            SqlConn.Close()
        End Try

        ' The raw rows are turned into the display shape: the fixed columns plus the client's
        ' XmlCol names.
        Dim table As DataTable = HtmlDt(dt, XmlCol)  '获取多添加一列的 DT

        Return table

    End Function
    ''' <summary>
    ''' 获取table的Html显示数据字段
    ''' </summary>
    ''' <param name="Dtt">基础数据</param>
    Public Function HtmlDt(ByVal Dtt As DataTable, ByVal Col() As String) As DataTable
        ' Builds a table of string columns in a fixed order, then copies into it each source row
        ' that has matching names. The derived SV, DB, HtmlDate, HtmlSubject, Des, SuffImg and
        ' Style fields are filled from the source row.
        Dim tb As New DataTable
        ''''''添加字段
        tb.Columns.Add(New DataColumn("HtmlDate", Type.GetType("System.String")))   '添加时间列
        tb.Columns.Add(New DataColumn("SuffImg", Type.GetType("System.String"))) '附件类型 列
        tb.Columns.Add(New DataColumn("SV", Type.GetType("System.String"))) '获取SV
        tb.Columns.Add(New DataColumn("DB", Type.GetType("System.String"))) '获取DB
        tb.Columns.Add(New DataColumn("Style", Type.GetType("System.String"))) '获取标题的Style属性
        tb.Columns.Add(New DataColumn("ID", Type.GetType("System.String"))) '获取ID
        tb.Columns.Add(New DataColumn("Kind", Type.GetType("System.String"))) '获取Kind
        tb.Columns.Add(New DataColumn("Suffix", Type.GetType("System.String"))) '获取Suffix

        tb.Columns.Add(New DataColumn("HtmlSubject", Type.GetType("System.String"))) '最新类型 列
        tb.Columns.Add(New DataColumn("Subject", Type.GetType("System.String"))) '题名
        tb.Columns.Add(New DataColumn("Des", Type.GetType("System.String")))

        tb.Columns.Add(New DataColumn("GDBH", Type.GetType("System.String"))) '全宗号

        ' Column names requested by the client are added only if not already present. For example,
        ' asking for "Subject" and "Title" adds just "Title", because "Subject" is already a fixed
        ' column.
        For Each Column As String In Col
            If Not tb.Columns.Contains(Column) Then
                tb.Columns.Add(New DataColumn(Column, Type.GetType("System.String")))
            End If
        Next

        Dim GetImg As New GetCreat

        Dim user As New GARRAVEX.UserConn.UserConn
        Dim row As DataRow
        Dim r As DataRow
        ' Each source row must contain FileDate, Suffix, Mode, Children, Kind, GDBH and State,
        ' because they are read by name below. Tag and Author are also read when FileDate is not
        ' null.
        For Each r In Dtt.Rows
            row = tb.NewRow  '获取一新行
            ' Only columns that exist in both tables are copied. Other target columns stay empty
            ' unless they are set below.
            For Each Column As DataColumn In tb.Columns  '循环TB的字段 将基本数据传入原有字段
                If Dtt.Columns.Contains(Column.ColumnName) Then
                    row.Item(Column.ColumnName) = r.Item(Column.ColumnName)
                End If
            Next
            ' Every row carries the current server and database names, so the client can build
            ' links per row.
            row.Item("SV") = user.SerSVName  '将SV保存到表中
            row.Item("DB") = user.SerDBName   '将db保存到表中

            ' The date, the new marker and the whole Des tooltip are built only when FileDate has
            ' a value. Rows without a date keep Des as whatever was copied from the source.
            If Not IsDBNull(r.Item("FileDate")) Then
                Dim Date_d As Date = CDate(r.Item("FileDate"))
                row.Item("HtmlDate") = Date_d.ToShortDateString
                ' HtmlSubject holds the new-item image tag for dates within the last day, or an
                ' empty string otherwise.
                row.Item("HtmlSubject") = IsNew(Date_d)
                ' Des is built as one gray div. Tag is added as "-tag", Author as "/author", the
                ' short date as ".-date" and GDBH as "【GDBH】", and each empty part is skipped. For
                ' example, Tag "x" and Author "y" give "-x/y" before the date.
                row.Item("Des") += "<div style='color:Gray;'>"  '消息提示工具条样式
                row.Item("Des") += IIf(r.Item("Tag").ToString = "", "", "-" & System.Web.HttpUtility.HtmlEncode(r.Item("Tag").ToString))  'tag 信息
                row.Item("Des") += IIf(r.Item("Author").ToString = "", "", "/" & System.Web.HttpUtility.HtmlEncode(r.Item("Author").ToString))  '创建者信息
                row.Item("Des") += IIf(row.Item("HtmlDate").ToString = "", "", ".-" & row.Item("HtmlDate").ToString)  '时间
                row.Item("Des") += IIf(row.Item("GDBH").ToString = "", "", "【" & System.Web.HttpUtility.HtmlEncode(row.Item("GDBH").ToString) & "】")

                '获取显示字段
                Dim request As System.Web.HttpRequest = System.Web.HttpContext.Current.Request
                Dim ds_2 As New DataSet
                ' DesColumns.xml lists extra fields by their DataField value. Each non-empty value
                ' is HTML-encoded and appended with a "-" prefix. The file is read again for every
                ' dated row.
                ds_2.ReadXml(request.PhysicalApplicationPath & "/Search/XML/DesColumns.xml")
                For Each rr As DataRow In ds_2.Tables(0).Rows
                    row.Item("Des") += IIf(r.Item(rr.Item("DataField").ToString).ToString = "", "", "-" & System.Web.HttpUtility.HtmlEncode(r.Item(rr.Item("DataField").ToString).ToString))
                Next
                row.Item("Des") += "</div>" '消息提示工具条样式

            End If
            ' The 32-pixel icon path is computed for every row, dated or not, from Suffix, Mode,
            ' Children, Kind and GDBH.
            row.Item("SuffImg") = GetImg.GetSufImgPath(r.Item("Suffix"), r.Item("Mode").ToString, r.Item("Children").ToString, r.Item("Kind").ToString, r.Item("GDBH").ToString, "32", False)  '获取文件类型
            ' Both styles are concatenated, so the state color comes last. For example, Suffix
            ' "#x" with Rela "1a" and State 91 gives "color:#990000;color:#ff0000;", and CSS
            ' applies the later red.
            row.Item("Style") = GetRelaStyle(r) & GetStateStyle(r)
            tb.Rows.Add(row)
        Next
        Return tb

    End Function

    ''' <summary>
    ''' 计算是否是最新的文件
    ''' </summary>
    Private Function IsNew(ByVal [Date] As Date) As String
        '24小时内算新
        If [Date].AddDays(1) > Now Then
            ' Adding one day and comparing with Now marks anything from the last 24 hours,
            ' including any future date, as new.
            Return "<img border='0' src='images/new.gif'>"  '获取形式1
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Colors apply only when Suffix starts with "#" and Rela is longer than one character. The
    ''' first character of Rela then picks the color: "1" gives dark red and "2" gives dark blue.
    ''' Any other character, or a Rela of one character or less, gives "".
    ''' </summary>
    Function GetRelaStyle(ByVal Row As DataRow) As String
        If Row.Item("Suffix").Substring(0, 1) = "#" And Row.Item("Rela").ToString.Length > 1 Then
            Select Case Row.Item("Rela").ToString.Substring(0, 1)
                Case "1"
                    Return "color:#990000;"
                Case "2" '还不确定  设置字体颜色
                    Return "color:#000099;"
            End Select
        End If
        Return ""
    End Function

    Function GetStateStyle(ByVal Row As DataRow) As String
        ' An empty State counts as 0. The value is converted to Integer, and only 91 gives the red
        ' color.
        Dim State As Integer = IIf(Row.Item("State").ToString = "", 0, Row.Item("State").ToString)
        If State = 91 Then Return "color:#ff0000;"
        Return ""
    End Function

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetCatName(ByVal type As String, ByVal CID As String) As String
        Dim cat As New GARRAVEXLibrary.GARRAVEX_File
        ' Search and SearchSP get a fixed results caption. A real Cid gets its Subject, and the
        ' recycle bin gets the user's name plus the recycle-bin label. An empty Cid or "0" falls
        ' through to the database description.
        If type = "Search" Or type = "SearchSP" Then
            Return "查找结果"
        ElseIf CID <> "" And CID <> "0" Then
            Dim DT As DataTable = cat.P_GetCatalog(CID)
            ' Only the first row returned by P_GetCatalog is used.
            If DT.Rows(0).Item("Suffix").ToString = "#RecycleBin" Then
                Return cat.UserCName + "的回收站"
            Else
                Return DT.Rows(0).Item("Subject")
            End If
        Else
            ' The lookup is configured with the current user's credentials, server and database.
            ' The connection is closed in Finally even if GetDbName throws.
            Dim GetDB As New ZaltaTro.ClTo_G.Cls_GetDbName
            Dim sqlConn As SqlClient.SqlConnection = cat.U_GetSqlDBconn
            GetDB.OperationUid = cat.UserUID
            GetDB.Password = cat.UserPsw
            GetDB.ServerName = cat.SerSVName
            GetDB.DatabaseName = cat.SerDBName
            Dim table As DataTable = Nothing
            Try
                table = GetDB.GetDbName(sqlConn)
            Finally
                sqlConn.Close()
            End Try
            Dim strDesc As String = ""
            ' The description is used only when a row came back and its Description is not null.
            ' Otherwise the database name itself is returned.
            If Not table Is Nothing AndAlso table.Rows.Count > 0 AndAlso Not IsDBNull(table.Rows(0).Item("Description")) Then
                strDesc = table.Rows(0).Item("Description")
            End If
            Return IIf(strDesc = String.Empty, cat.SerDBName, strDesc)
        End If
    End Function

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function AllFind(ByVal Key As String) As Boolean
        Dim SearchValue As New GARRAVEX.Catalog.SearchValue
        Dim StrCid As Long = Session("IniCid") '获取IniCid
        Dim OnlyArchive As Boolean
        Dim OnlyNoArchive As Boolean
        OnlyNoArchive = Session("OnlyNoArchive")
        OnlyArchive = Session("OnlyArchive")
        SearchValue.CateGory = True
        SearchValue.OrderBy = String.Empty
        SearchValue.CID = StrCid
        SearchValue.Entry = True
        SearchValue.FullText = True
        SearchValue.OnlyArchive = OnlyArchive
        SearchValue.OnlyNOArchive = OnlyNoArchive
        SearchValue.OtherField = True
        SearchValue.SearKey = Key

        Dim Adate As New Date(1990, 1, 1) '获取Adte
        SearchValue.T1 = Adate
        SearchValue.T2 = Now

        Return True
    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function Goback(ByVal CId As Long, ByVal type As String) As String
        ' A Cid of 0 means the top level, so the URL leads to the database page. The database
        ' description is passed as DbDesc, found the same way as in GetCatName.
        If CId = 0 Then
            Dim user As New GARRAVEXLibrary.GARRAVEX_UserConn

            Dim GetDB As New ZaltaTro.ClTo_G.Cls_GetDbName
            Dim sqlConn As SqlConnection = user.U_GetSqlDBconn
            GetDB.OperationUid = user.UserUID
            GetDB.Password = user.UserPsw
            GetDB.ServerName = user.SerSVName
            GetDB.DatabaseName = user.SerDBName
            Dim Table As DataTable = Nothing
            Try
                Table = GetDB.GetDbName(sqlConn)
            Finally
                sqlConn.Close()
            End Try
            Dim strDesc As String = ""

            If Not Table Is Nothing AndAlso Table.Rows.Count > 0 AndAlso Not IsDBNull(Table.Rows(0).Item("Description")) Then
                strDesc = Table.Rows(0).Item("Description")
            End If

            ' The description is URL-encoded as GB2312 bytes, not UTF-8, so the receiving page
            ' must decode it with that encoding.
            strDesc = System.Web.HttpUtility.UrlEncode(strDesc, System.Text.Encoding.GetEncoding("gb2312"))
            Dim strUrl As String = "../MisFrame/misDataBase.aspx?DbDesc=" & strDesc & "&SV=" & user.SerSVName & "&Db=" & user.SerDBName

            Return strUrl
        End If
        ' For search results, going back returns to the same Cid, with no SV or DB parameters.
        If type = "Search" Then
            Return "FileList.aspx?CID=" & CId
        Else
            Dim com As New GARRAVEXLibrary.GARRAVEX_File
            Dim ta As DataTable = com.P_GetCatalog(CId)
            ' When the catalog has a parent, the parent row is loaded a second time to read its
            ' Kind. That Kind and the caller's type go into the parent's URL.
            If Not IsDBNull(ta.Rows(0).Item("pid")) Then
                Dim pid As Long = CLng(ta.Rows(0).Item("pid"))
                ta = com.P_GetCatalog(pid)
                Return "FileList.aspx?SV=" & com.SerSVName & "&DB=" & com.SerDBName & "&CID=" & pid & "&Type=" & type & "&Kind=" & ta.Rows(0).Item("Kind").ToString
            Else
                ' A catalog with no parent returns to the root list, CID=0.
                Return "FileList.aspx?SV=" & com.SerSVName & "&DB=" & com.SerDBName & "&CID=0"
            End If
        End If
    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetMeg(ByVal Id As Int64) As String
        ' Any exception while loading or rendering returns an empty string, so the client shows no
        ' panel instead of an error.
        Try
            Dim Base As New GARRAVEX.Catalog.CatalogBase
            Dim dt As DataTable = Base.GetCatalog(Id)
            Dim F_list As DataTable = Base.GetFile_List(Id)

            Dim Path As String = Base.GetPath(Id)
            ' Suffixes starting with "#" are rendered by GetFileMegStr. Other rows go by Kind: 0
            ' also uses GetFileMegStr, 1 to 4 use their own panels, and any other Kind gives "".
            If dt.Rows(0).Item("Suffix").ToString.Substring(0, 1) = "#" Then
                Return GetFileMegStr(Id, dt, Path)
            Else
                Dim sufix As String = dt.Rows(0).Item("Suffix").ToString
                Dim KindM As Integer = dt.Rows(0).Item("Kind")
                If sufix.ToUpper = "#CATEGORY" Then Return ""
                Select Case KindM
                    Case 0
                        Return GetFileMegStr(Id, dt, Path)
                    Case 1
                        Return Kind1Str(Id, dt, Path)
                    Case 2
                        Return Kind2Str(Id, dt, Path)
                    Case 3
                        Return Kind3Str(Id, dt, Path)
                    Case 4
                        Return Kind4Str(Id, dt, Path)
                    Case Else
                        Return ""
                End Select
            End If
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' The Kind1 to Kind4 renderers share one layout. It is a FileMeg div holding a head div with a
    ''' title span, a body div of labeled lines separated by br tags, and an empty trailing
    ''' FileMeg_body div. Each AddAttribute applies to the next RenderBeginTag, and each
    ''' RenderEndTag closes the most recently opened tag.
    ''' </summary>
    Function Kind1Str(ByVal Id As Int64, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim Base As New GARRAVEX.Catalog.CatalogBase

        Dim sr As New System.IO.StringWriter '时间输出流
        Dim ht As New Web.UI.HtmlTextWriter(sr)   '输出到客户端

        ht.AddAttribute("class", "FileMeg")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg框
        ht.AddAttribute("class", "FileMeg_head")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_head框
        ht.AddAttribute("class", "FileMeg_Title")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Span)   '创建FileMeg_Title框
        ' The title is labeled as a person. Below, Author is shown as employer, GeogID as address
        ' and FLH as mobile phone.
        ht.Write("人员：" & CatDt.Rows(0).Item("Subject").ToString)
        ht.RenderEndTag()  '关闭FileMeg_Title框
        ht.RenderEndTag()  '关闭FileMeg_head框
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        '获取SubInfo
        ht.Write("工作单位：" & CatDt.Rows(0).Item("Author").ToString & "<br />")
        ht.Write("单位地址：" & CatDt.Rows(0).Item("GeogID").ToString & "<br />")
        ht.Write("移动电话：" & CatDt.Rows(0).Item("FLH").ToString & "<br />")
        ht.RenderEndTag() '关闭FileMeg_body 
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        ht.RenderEndTag() '关闭FileMeg_body  
        ht.RenderEndTag()  '关闭FileMeg框
        Return sr.ToString
    End Function

    ''' <summary>
    ''' Same layout labeled for an organization. ZTC is shown as address and FLH as phone.
    ''' </summary>
    Function Kind2Str(ByVal Id As Int64, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim Base As New GARRAVEX.Catalog.CatalogBase

        Dim sr As New System.IO.StringWriter '时间输出流
        Dim ht As New Web.UI.HtmlTextWriter(sr)   '输出到客户端

        ht.AddAttribute("class", "FileMeg")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg框
        ht.AddAttribute("class", "FileMeg_head")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_head框
        ht.AddAttribute("class", "FileMeg_Title")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Span)   '创建FileMeg_Title框
        ht.Write("单位：" & CatDt.Rows(0).Item("Subject").ToString)
        ht.RenderEndTag()  '关闭FileMeg_Title框
        ht.RenderEndTag()  '关闭FileMeg_head框
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        '获取SubInfo
        ht.Write("单位地址：" & CatDt.Rows(0).Item("ZTC").ToString & "<br />")
        ht.Write("联系电话：" & CatDt.Rows(0).Item("FLH").ToString & "<br />")
        ht.RenderEndTag() '关闭FileMeg_body 
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        ht.RenderEndTag() '关闭FileMeg_body  
        ht.RenderEndTag()  '关闭FileMeg框
        Return sr.ToString
    End Function

    ''' <summary>
    ''' Same layout labeled for an asset. ZTC is shown as model, Author as manufacturer and Quantity
    ''' as quantity.
    ''' </summary>
    Function Kind3Str(ByVal Id As Int64, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim Base As New GARRAVEX.Catalog.CatalogBase

        Dim sr As New System.IO.StringWriter '时间输出流
        Dim ht As New Web.UI.HtmlTextWriter(sr)   '输出到客户端

        ht.AddAttribute("class", "FileMeg")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg框
        ht.AddAttribute("class", "FileMeg_head")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_head框
        ht.AddAttribute("class", "FileMeg_Title")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Span)   '创建FileMeg_Title框
        ht.Write("资产：" & CatDt.Rows(0).Item("Subject").ToString)
        ht.RenderEndTag()  '关闭FileMeg_Title框
        ht.RenderEndTag()  '关闭FileMeg_head框
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        '获取SubInfo
        ht.Write("型号规格：" & CatDt.Rows(0).Item("ZTC").ToString & "<br />")
        ht.Write("生产厂家：" & CatDt.Rows(0).Item("Author").ToString & "<br />")
        ht.Write("数量：" & CatDt.Rows(0).Item("Quantity").ToString & "<br />")
        ht.RenderEndTag() '关闭FileMeg_body 
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        ht.RenderEndTag() '关闭FileMeg_body  
        ht.RenderEndTag()  '关闭FileMeg框
        Return sr.ToString
    End Function

    ''' <summary>
    ''' Same layout labeled for an item. ZTC, Author and Quantity are shown with a stock-level label
    ''' for the quantity.
    ''' </summary>
    Function Kind4Str(ByVal Id As Int64, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim Base As New GARRAVEX.Catalog.CatalogBase

        Dim sr As New System.IO.StringWriter '时间输出流
        Dim ht As New Web.UI.HtmlTextWriter(sr)   '输出到客户端

        ht.AddAttribute("class", "FileMeg")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg框
        ht.AddAttribute("class", "FileMeg_head")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_head框
        ht.AddAttribute("class", "FileMeg_Title")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Span)   '创建FileMeg_Title框
        ht.Write("物品：" & CatDt.Rows(0).Item("Subject").ToString)
        ht.RenderEndTag()  '关闭FileMeg_Title框
        ht.RenderEndTag()  '关闭FileMeg_head框
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        '获取SubInfo
        ht.Write("型号规格：" & CatDt.Rows(0).Item("ZTC").ToString & "<br />")
        ht.Write("生产厂家：" & CatDt.Rows(0).Item("Author").ToString & "<br />")
        ht.Write("存量：" & CatDt.Rows(0).Item("Quantity").ToString & "<br />")
        ht.RenderEndTag() '关闭FileMeg_body 
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框
        ht.RenderEndTag() '关闭FileMeg_body  
        ht.RenderEndTag()  '关闭FileMeg框
        Return sr.ToString
    End Function

    ''' <summary>
    ''' Renders the panel for "#" suffixes and Kind 0. Non-"." suffixes get a typed title. Suffixes
    ''' starting with "." get an attachment list with an icon and a download link for each file
    ''' returned by GetFile_List.
    ''' </summary>
    Function GetFileMegStr(ByVal Id As Int64, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim Base As New GARRAVEX.Catalog.CatalogBase

        Dim sr As New System.IO.StringWriter '时间输出流
        Dim ht As New Web.UI.HtmlTextWriter(sr)   '输出到客户端

        ht.AddAttribute("class", "FileMeg")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg框
        ht.AddAttribute("class", "FileMeg_head")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_head框
        ht.AddAttribute("class", "FileMeg_Title")
        ' A title label is chosen from the lowercased Suffix first. An unknown suffix keeps the
        ' default "类型".
        If CatDt.Rows(0).Item("Suffix").ToString.Substring(0, 1) <> "." Then
            Dim strState As String = "类型"
            Select Case CatDt.Rows(0).Item("Suffix").ToString.ToLower
                Case "#archive"
                    strState = "案卷"
                Case "#orgcategory"
                    strState = "大类"
                Case "#category"
                    strState = "类型"
                Case "#folder"
                    strState = "文件夹"
                Case "#tpls"
                    strState = "模板类型"
                Case "#otherfieldtpls"
                    strState = "附加属性模板类型"
                Case "#filetpls"
                    strState = "正文模板类型"
                Case "#categorytpls"
                    strState = "分类模板类型"
                Case "#rpttpls"
                    strState = "打印格式模板类型"
                Case "#recyclebin"
                    strState = "回收站"
                Case "#OTHERFIELDTEMPLATE".ToLower
                    strState = "附加属性模板"
            End Select
            '类型只考虑常用的----内部资料

            Dim gdbh As String = CatDt.Rows(0).Item("GDBH").ToString.ToLower
            ' A matching GDBH, compared in lowercase, overrides the suffix label, because this
            ' Select runs second. A GDBH with no match leaves the suffix label unchanged.
            Select Case gdbh
                Case "mireMexMyArt".ToLower
                    strState = "我的文章类"
                Case "mireMexMyPhoto".ToLower
                    strState = "我的照片类"
                Case "mireMexMyTab".ToLower
                    strState = "我的文摘类"
                Case "mireMexDiary".ToLower
                    strState = "我的日记类"
                Case "mireMexMyComm".ToLower
                    strState = "互动空间类"
                Case "mireMexSearch".ToLower
                    strState = "搜索类"
                Case "mireMexOrg".ToLower
                    strState = "组织"
                Case "mireMexCM".ToLower
                    strState = "客户"
                Case "mireMexOrgComm".ToLower
                    strState = "组织论坛"
                Case "mireMexOrgNews".ToLower
                    strState = "组织咨讯"
                Case Else

            End Select
            ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Span)   '创建FileMeg_Title框

            '系统核定类----仿照3HmisZTC/mireMexClOutbasketB/七个类9个类
            ht.Write(strState & "：" & CatDt.Rows(0).Item("Subject").ToString)
        Else
            ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Span)   '创建FileMeg_Title框
            ht.Write("正文与附件:")
        End If
        ht.RenderEndTag()  '关闭FileMeg_Title框

        ht.RenderEndTag()  '关闭FileMeg_head框

        '添加附件链接
        If CatDt.Rows(0).Item("Suffix").ToString.Substring(0, 1) = "." Then
            ' The attachment list is nested in a padded div inside a FileMeg_body div. Both are
            ' closed after the loop, so the tag stack balances even when there are no files.
            ht.AddAttribute("class", "FileMeg_body")
            ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框   
            ht.AddStyleAttribute("padding-left", "10px")
            ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)


            Dim Img As New GARRAVEX.ICO.GetCreat
            Dim user As New GARRAVEX.UserConn.UserConn
            Dim f_list As DataTable = Base.GetFile_List(Id)
            For Each row As DataRow In f_list.Rows
                ht.AddStyleAttribute("height", "20px")
                ht.AddAttribute("class", "FileMeg_Ext")
                ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)  '创建div

                ' The 16-pixel icon is looked up from the file's suffix alone, with the other
                ' inputs fixed at 0 and "".
                ht.AddAttribute("src", Img.GetSufImgPath(row.Item("Suffix"), 0, 0, 0, "", "16", False))
                ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Img)     '创建Img
                ht.RenderEndTag()    '关闭Img

                ht.Write("&nbsp;&nbsp;")

                ' The link passes the server, database, "Id|Sequence" and the suffix to the
                ' client's openfile function. The suffix goes through JsStr, so quotes or
                ' backslashes in it cannot break the single-quoted JavaScript string.
                ht.AddAttribute("href", "javascript:void(openfile('" & user.SerSVName & "','" & user.SerDBName & "','" & Id & "|" & row.Item("Sequence").ToString & "','" & JsStr(row.Item("Suffix").ToString) & "',window))")

                ' The tooltip shows subject, suffix and a readable size. HtmlTextWriter encodes
                ' attribute values, while the visible text below is encoded explicitly with
                ' HtmlEncode.
                ht.AddAttribute("Title", row.Item("Subject").ToString & row.Item("Suffix").ToString & "(Size:" & SizeToString(row.Item("Size")) & ")")
                ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.A)      '创建a 标签

                ht.Write(System.Web.HttpUtility.HtmlEncode(row.Item("Subject").ToString & (row.Item("Suffix").ToString)))
                ht.Write("&nbsp;&nbsp;(Size:" & SizeToString(row.Item("Size")) & ")")

                ht.RenderEndTag()   '关闭a 标签
                ht.RenderEndTag()   '关闭Div
            Next
            ht.RenderEndTag()   '关闭Div
            ht.RenderEndTag()   '关闭Div
        End If
        ' Every panel ends with an empty FileMeg_body div before the outer FileMeg div closes.
        ht.AddAttribute("class", "FileMeg_body")
        ht.RenderBeginTag(Web.UI.HtmlTextWriterTag.Div)   '创建FileMeg_body框   
        ht.RenderEndTag() '关闭FileMeg_body  
        ht.RenderEndTag()  '关闭FileMeg框
        Return sr.ToString
    End Function

    ''' <summary>
    ''' An empty State counts as 0. States 1 through 98, inclusive, give bold text, and every other
    ''' value gives "".
    ''' </summary>
    Function GetStateStyle_meg(ByVal Row As DataRow) As String
        Dim State As Integer = IIf(Row.Item("State").ToString = "", 0, Row.Item("State").ToString)
        If State >= 1 And State <= 98 Then Return "font-weight:bold;"
        Return ""
    End Function
    ''' <summary>
    ''' Escapes a value for use inside a single-quoted JavaScript string. Backslash is doubled first
    ''' so later escapes aren't doubled again. The quote and double quote, percent, and angle
    ''' brackets become escapes. For example, a'b becomes a\'b and &lt;x&gt; becomes \x3cx\x3e.
    ''' </summary>
    Private Function JsStr(ByVal Value As String) As String
        Return Value.Replace("\", "\\").Replace("'", "\'").Replace("""", "\x22").Replace("%", "\x25").Replace("<", "\x3c").Replace(">", "\x3e")
    End Function

    ''' <summary>
    ''' Sizes below 1024 are shown in bytes, sizes below 1048576 in KB, and anything larger in MB.
    ''' </summary>
    Function SizeToString(ByVal Size As Long) As String
        If Size < 1024 Then
            Return Size.ToString & " Byte"
        ElseIf Size < 1024 * 1024 Then
            ' Convert.ToInt32 rounds halves to even. So 1536 bytes (1.5) shows as 2 KB, while 2560
            ' bytes (2.5) also shows as 2 KB.
            Size = Convert.ToInt32(Size / 1024)
            Return Size.ToString & " KB"
        Else
            Size = Convert.ToInt32(Size / (1024 * 1024))
            Return Size.ToString & " MB"
        End If
    End Function
End Class
