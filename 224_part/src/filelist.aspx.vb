Imports System.Web.SessionState
Imports System.Web
Imports System.Web.UI.WebControls
Imports GARRAVEXLibrary

Public Class FileBox_Filelist
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Label for the catalog name. No code on this page writes to it.
    ''' </summary>
    Protected WithEvents CatalogName As System.Web.UI.WebControls.Label
    Protected WithEvents CatalogMber As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Tree control set up in Page_Load. Its node-click script hands the clicked node id to client
    ''' code, which then calls the Ajax methods below.
    ''' </summary>
    Protected WithEvents MisTreeView1 As Control_MisTree_MisTreeView
    Protected WithEvents AjaxFileList As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Public copy of the tree's row filter, so the filter chosen from PageMode can be read from
    ''' the page. openCatlog takes a filter expression of this same form as a parameter.
    ''' </summary>
    Public FileList_NotShowLi As String

    ''' <summary>
    ''' Typed view of the request's profile, cast to DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Typed view of the running application object, cast to the global_asax class.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Buffer the response. Set an absolute expiry one second in the past, a relative expiry of
        ' zero, and no-cache headers, so browsers and proxies fetch a fresh page every time.
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        '执行Ajax属性
        Ajax.Utility.RegisterTypeForAjax(GetType(FileBox_Filelist))


        ' Each UserConn created here and below supplies the current user's server name, database
        ' name, UID and password. Those values feed the tree and every component call.
        Dim user As New GARRAVEX.UserConn.UserConn

        MisTreeView1.InitSV = user.SerSVName
        MisTreeView1.InitDB = user.SerDBName
        MisTreeView1.OrgNum = 2 '一级目录可排序，可加节点，加卷
        MisTreeView1.TopId = 0
        MisTreeView1.ShowHead = 0

        ' PageMode=File shows the low-mode nodes and hides the '#Tpls' and '#RecycleBin' suffixes.
        ' Any other value, including a missing one, shows only mode 50 and 51 nodes.
        If Request.QueryString("PageMode") = "File" Then '4路经树 1目录树2文件树4档案树
            MisTreeView1._NotShowLi = "mode<50 and suffix<>'#Tpls' and suffix<>'#RecycleBin'"
        Else
            MisTreeView1._NotShowLi = "mode=50 or mode=51"
        End If
        FileList_NotShowLi = MisTreeView1._NotShowLi

        '设置节点事件
        MisTreeView1.JavaScript = "AllLoad_1(el.id);getElById('TreeView').style.display='none';" '设置节点事件回调
        ' An empty string here leaves the tree with no context-menu script.
        MisTreeView1.JavaScript_oncontextmenu = ""

    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetCatalog(ByVal Id As Long) As DataTable
        Dim catalog As New GARRAVEX.Catalog.CatalogBase
        Dim Dt As DataTable = catalog.GetCatalog(Id)
        Dt.Columns.Add(New DataColumn("Ico", Type.GetType("System.String")))
        Dim ico As GARRAVEX.ICO.GetCreat
        ico = New GARRAVEX.ICO.GetCreat
        Dim Row As DataRow
        For Each Row In Dt.Rows
            Row.Item("Ico") = ico.GetSufImgPath(Row.Item("Suffix").ToString, _
                                   CShort(Row.Item("Mode")), CShort(Row.Item("children")), CShort(Row.Item("Kind")), Row.Item("GDBH").ToString, "16", False)
        Next
        Return Dt
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetXml() As DataTable


        Dim fileName As String = "Filelist.xml"
        Dim req As HttpRequest = Web.HttpContext.Current.Request
        Dim reader As New DataSet

        reader.ReadXml(req.PhysicalApplicationPath & "/Archive/" & fileName)

        Dim usr = New GARRAVEX.UserConn.UserConn
        Dim garravexConn As SqlClient.SqlConnection = usr.GetSqlDBconn
        garravexConn.Close()
        Dim Dt As DataTable = reader.Tables(0)


        Return Dt

    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetPageSize(ByVal Size As Integer) As Integer

        Session.Item("HeightPixel") = Size

        Dim UserConfig As New GARRAVEXLibrary.UserConfig
        Dim PageSize As Integer
        ' 220 pixels are reserved for the page frame, and 80 more when CategoryPic is on. The rest
        ' is split into 20-pixel rows.
        PageSize = Size - 220
        If UserConfig.CategoryPic Then PageSize = PageSize - 80

        ' The Double quotient is rounded to even when stored in an Integer. Example: Size 810 with
        ' CategoryPic gives 510/20 = 25.5, which becomes 26. Size 830 without CategoryPic gives
        ' 610/20 = 30.5, which becomes 30. The result is then clamped to the user's limits.
        Dim FileNum As Integer = PageSize / 20
        If FileNum > UserConfig.FileMax Then FileNum = UserConfig.FileMax
        If FileNum < UserConfig.FileMix Then FileNum = UserConfig.FileMix


        Return FileNum
    End Function

    '得到目录BillName 发生时间 档号
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetCatlog(ByVal Cids As String, ByVal XmlCol As String()) As DataTable

        Dim CatlogDs As New DataSet
        Dim Catlog As New GARRAVEX.Catalog.CatalogBase
        Dim xmlFile As String = String.Empty

        '调取组件返回目录编码
        Dim Cls_GetCatalogFromCID As New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim garravexConn As SqlClient.SqlConnection = user.GetSqlDBconn
        Cls_GetCatalogFromCID.CIDs = Cids
        Cls_GetCatalogFromCID.OperationUid = user.UserUID
        Cls_GetCatalogFromCID.Password = user.UserPsw
        Dim dt As DataTable
        ' The Finally closes the connection even when the component throws. The exception still
        ' reaches the Ajax caller.
        Try
            dt = Cls_GetCatalogFromCID.GetCatalogFromCID(garravexConn)
        Finally
            garravexConn.Close()
        End Try

        '-------------转化成html所需数据表（添加几行对应关系）
        Return Me.HtmlDt(dt, XmlCol)

    End Function

    ''' <summary>
    ''' Builds a display table with 15 fixed string columns, plus any XmlCol names not already among
    ''' them. Columns whose names also exist in the source are copied row by row; the rest are
    ''' filled in below. The source must have FileDate, Suffix, Mode, Children, Kind, GDBH, Rela,
    ''' State and Size columns, or a row lookup throws.
    ''' </summary>
    Public Function HtmlDt(ByVal Dtt As DataTable, ByVal Col As String()) As DataTable

        Dim FullIco As Boolean = False

        Dim Dt As New DataTable
        Dt.Columns.Add(New DataColumn("HtmlDate", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("SuffImg", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("SV", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("DB", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Style", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Kind", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Suffix", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("HtmlSubject", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Des", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("GDBH", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("SizeStr", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Size", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Mode", Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("ArchiveNo", Type.GetType("System.String")))

        ' Duplicate names in Col, and names equal to a fixed column, are skipped, so Columns.Add
        ' never sees a repeat.
        For Each Col1 As String In Col
            If Dt.Columns.Contains(Col1) = False Then
                Dt.Columns.Add(New DataColumn(Col1, Type.GetType("System.String")))
            End If
        Next

        Dim ico As New GARRAVEX.ICO.GetCreat
        Dim user As New GARRAVEX.UserConn.UserConn

        ' FullIco is False on every pass, so each row gets the 16-pixel icon rather than the
        ' 32-pixel one.
        FullIco = False


        For Each DtRow As DataRow In Dtt.Rows


            Dim DrRow As DataRow = Dt.NewRow

            ' Copying goes by name only. Extra XmlCol columns with no match in the source stay
            ' DBNull.
            For Each Dtc As DataColumn In Dt.Columns
                If Dtt.Columns.Contains(Dtc.ColumnName) = True Then
                    DrRow(Dtc.ColumnName) = DtRow(Dtc.ColumnName)
                End If
            Next

            ' SV and DB always come from the current user, overwriting any same-named source
            ' values.
            DrRow("SV") = user.SerSVName
            DrRow("DB") = user.SerDBName

            ' When FileDate is DBNull, both HtmlDate and HtmlSubject stay empty, so no date and no
            ' new-item image appear.
            If IsDBNull(DtRow("FileDate")) = False Then
                Dim FileDate As Date = DtRow("FileDate")
                DrRow("HtmlDate") = FileDate.ToShortDateString
                DrRow("HtmlSubject") = IsNew(FileDate)
            End If

            If FullIco Then
                DrRow("SuffImg") = ico.GetSufImgPath(DtRow.Item("Suffix"), CShort(DtRow.Item("Mode").ToString), CShort(DtRow.Item("Children").ToString), CShort(DtRow.Item("Kind").ToString), DtRow.Item("GDBH").ToString, "32", False)
            Else
                DrRow("SuffImg") = ico.GetSufImgPath(DtRow.Item("Suffix"), CShort(DtRow.Item("Mode").ToString), CShort(DtRow.Item("Children").ToString), CShort(DtRow.Item("Kind").ToString), DtRow.Item("GDBH").ToString, "16", False)
            End If

            ' The relation colour comes first and the state colour second. Both are appended into
            ' one inline CSS string, which can be empty.
            DrRow("Style") = GetRelaStyle(DtRow) & GetStateStyle(DtRow)

            ' A DBNull size counts as 0, so the row shows "0 Byte" instead of failing.
            Dim SizeL As Long = 0
            If IsDBNull(DtRow("Size")) = False Then
                SizeL = DtRow("Size")
            End If
            DrRow("Size") = SizeL
            DrRow("SizeStr") = SizeToString(CType(SizeL, Double))

            Dt.Rows.Add(DrRow)
        Next

        Return Dt

    End Function
    ''' <summary>
    ''' Returns the new-item image tag when Date plus one day is still later than now. That covers
    ''' anything dated within the last 24 hours, as well as any future date. Otherwise it returns an
    ''' empty string.
    ''' </summary>
    Private Function IsNew(ByVal [Date] As Date) As String
        If [Date].AddDays(1).CompareTo(System.DateTime.Now) > 0 Then
            Return " <img border='0' src='images/new.gif'>"
        End If
        Return ""
    End Function
    Public Function GetRelaStyle(ByVal Row As DataRow) As String

        ' Applies only to rows whose Suffix starts with "#" and whose Rela has at least two
        ' characters. Only the first character is used: "1" gives dark red and "2" gives dark
        ' blue. Any other value, or a one-character Rela, gives no style. Because And is used
        ' instead of AndAlso, both tests are always evaluated.
        If Row("Suffix").ToString.StartsWith("#") And Row("Rela").ToString.Length > 1 Then

            Dim RelaStr As String = Row("Rela").ToString.Substring(0, 1)
            If RelaStr = "1" Then Return "color:#990000;"
            If RelaStr = "2" Then Return "color:#000099;"
        End If

        Return ""
    End Function
    Public Function GetStateStyle(ByVal Row As DataRow) As String
        ' An empty State counts as 0. IIf evaluates both branches, and the chosen string is
        ' converted to Integer implicitly, so a non-numeric State throws. Only 91 turns the row
        ' red.
        Dim State As Integer = IIf(Row("State").ToString = "", 0, Row("State").ToString)
        If State = 91 Then
            Return "color:#ff0000;"
        End If
        Return ""
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function openCatlog(ByVal Id As Long, ByVal OrderBy As String, ByVal FileList_NotShowLi As String) As DataView

        Dim FileDs As DataTable
        Dim catalog As New GARRAVEX.Catalog.CatalogBase

        If Id = 0 Then
            Dim OrgDs As DataTable = catalog.GetOrgCatalog()
            Dim OrgDv As New DataView(OrgDs, FileList_NotShowLi, "", DataViewRowState.CurrentRows)
            Return OrgDv
        End If

        '移到回收站的不显示
        FileDs = catalog.OpenCategory(Id, -888, OrderBy, 1)
        Return FileDs.DefaultView

    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetLoginStr() As String
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim av As New GARRAVEX.DbFun.ArrayValue("")
        av.Add("User", user.UserName)
        av.Add("Psw", user.UserPsw)
        Return HttpUtility.UrlEncode(av.WiteTo("LoginKey"))
    End Function

    ''' <summary>
    ''' Sizes below 1024 print as raw bytes, for example "500 Byte". Sizes below 1 MiB print in KB,
    ''' for example 1536 becomes "1.50 KB". Everything larger, gigabytes included, prints in MB, for
    ''' example 3145728 becomes "3.00 MB".
    ''' </summary>
    Public Function SizeToString(ByVal Size As Double) As String
        If Size < 1024 Then
            Return Size.ToString + " Byte"
        Else
            If Size < 1024 * 1024 Then
                Size = Size / 1024
                Return Size.ToString("0.00") + " KB"
            End If

            Size = Size / (1024 * 1024)
            Return Size.ToString("0.00") + " MB"

        End If
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
       Public Function CatFind(ByVal Pid As Long, ByVal FindStr As String, ByVal OrderBy As String, ByVal PageMode As String) As DataTable

        Dim Search_Super As New GARRAVEX.Catalog.Search_Super

        Dim SearchValue As New GARRAVEX.Catalog.SearchValue

        SearchValue.CID = Pid
        SearchValue.SearKey = FindStr
        SearchValue.FullText = False
        ' "File" mode searches non-archive folders and entries. Any other PageMode value searches
        ' only archive folders.
        If PageMode = "File" Then   '文件管理器
            '缺省搜索文件和目录
            SearchValue.OnlyArchive = False
            SearchValue.OnlyNOArchive = True
            SearchValue.CateGory = True
            SearchValue.Entry = True
        Else '档案管理器
            '缺省只搜索档案
            SearchValue.OnlyArchive = True
            SearchValue.OnlyNOArchive = False
            SearchValue.CateGory = True
            SearchValue.Entry = False
        End If
        SearchValue.OtherField = False
        ' The date range runs from 100 years ago to today, both as short date strings in the
        ' server's culture. In effect the date range does not narrow the search.
        SearchValue.T1 = Now.AddYears(-100).ToShortDateString
        SearchValue.T2 = Now.ToShortDateString
        ' The fifth argument is always True and comes from no SearchValue field.
        Dim Ds As DataTable = Search_Super.SuperSearch(SearchValue.CID, SearchValue.SearKey, _
                                                       SearchValue.OnlyArchive, SearchValue.OnlyNOArchive, _
                                                                    True, SearchValue.CateGory, _
                                                                     SearchValue.Entry, SearchValue.FullText, _
                                                                     SearchValue.T1, SearchValue.T2, OrderBy, -888)

        Return Ds

    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub DelFile(ByVal Cids As Long())
        For Each Cid As Long In Cids

            Dim DrEdit As New GARRAVEX.DbFun.DrEdit
            DrEdit.DrDelCatalog(Cid)
        Next
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
        Public Sub EatFile(ByVal Cids As Long())
        For Each Cid As Long In Cids
            Dim DrEdit As New GARRAVEX.DbFun.DrEdit
            DrEdit.DrDelCatalog(Cid)
            DrEdit.DrDelCatalog(Cid)
        Next
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub MoveFile(ByVal Cids As String, ByVal ToId As Long)

        Dim Cls_GetCatalogFromCID As New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim garravexConn As SqlClient.SqlConnection = user.GetSqlDBconn
        Cls_GetCatalogFromCID.CIDs = Cids
        Cls_GetCatalogFromCID.OperationUid = user.UserUID
        Cls_GetCatalogFromCID.Password = user.UserPsw
        Dim dt As DataTable
        dt = Cls_GetCatalogFromCID.GetCatalogFromCID(garravexConn)
        garravexConn.Close()

        ' The rows are moved in ascending Tier_Sequence order. An id the component does not return
        ' is never moved.
        Dim dv As New DataView(dt, "", "Tier_Sequence asc", DataViewRowState.CurrentRows)

        Dim drv As Data.DataRowView
        For Each drv In dv
            Dim DrEdit As New GARRAVEX.DbFun.DrEdit
            ' Each move passes the user's server and database names along with the row's Id and
            ' the target ToId.
            DrEdit.MoveDrCatalog(user.SerSVName, user.SerDBName, drv("Id"), ToId)
        Next

        Return
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetMoveList(ByVal Cid As Long) As DataView

        Dim catalog = New GARRAVEX.Catalog.CatalogBase

        Dim MoveCid As Long = catalog.Get_Catalog_Columns_Value(Cid, "Pid")
        Dim ListDs As DataTable = catalog.OpenCategory(MoveCid, 0, "")

        Dim ListDv As New DataView(ListDs, "suffix='#Category'", "", DataViewRowState.CurrentRows)

        Return ListDv
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub RestoreRB(ByVal Cids As Long())
        Dim UnDelCatalog As New ZaltaTro.ClTo_U.Cls_UnDeleteCatalog '这是声明一个组件对象
        Dim Conn As SqlClient.SqlConnection
        Dim User As New GARRAVEX.UserConn.UserConn '这是获取连接及用户权限
        Conn = User.GetSqlDBconn() '这是获得连接
        UnDelCatalog.OperationUid = User.UserUID '传递用户权限
        UnDelCatalog.Password = User.UserPsw '传递用户权限
        Dim Cid As Long
        Try
            For Each Cid In Cids
                UnDelCatalog.ID = Cid '这是组件所需参数
                UnDelCatalog.UnDeleteCatalog(Conn) '调用组件执行
            Next
        Finally
            Conn.Close()
        End Try
        Return
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function getPath(ByVal Id As Long) As String
        Dim catalog As New GARRAVEX.Catalog.CatalogBase
        Return catalog.GetPath(Id)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Goback(ByVal CId As Long, ByVal type As String) As String
        Dim RetCid As String
        If CId = 0 Then
            RetCid = -1
        Else
            If type = "Search" Then
                RetCid = CId
            Else
                Dim FBC As New GARRAVEXLibrary.GARRAVEX_File
                ' An empty result for CId makes Rows.Item(0) throw.
                Dim ds As DataTable = FBC.P_GetCatalog(CId)
                If IsDBNull(ds.Rows.Item(0)("pid")) = False Then
                    RetCid = ds.Rows.Item(0)("pid")
                Else
                    RetCid = 0
                End If
            End If
        End If
        Return RetCid
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub Register(ByVal Id As Long)
        Dim Archive As New GARRAVEX.Archive.ArchiveBase
        Archive.Register_ArchiveNo(Id)
    End Sub
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub CRegister(ByVal Id As Long)
        Dim Archive As New GARRAVEX.Archive.ArchiveBase
        Archive.Register_Cancel(Id)
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function MenuRight(ByVal Cid As Long, ByVal Para As String) As DataTable
        '这是菜单权限组件
        Dim Cls_MenuRight As New ZaltaTro.ClTo_M.Cls_MenuRight
        Dim Conn As SqlClient.SqlConnection
        Dim user As New GARRAVEX.UserConn.UserConn
        Conn = user.GetSqlDBconn() '获得连接
        Cls_MenuRight.CID = Cid
        Cls_MenuRight.IsTV = 2
        Cls_MenuRight.OperationUid = user.UserUID
        Cls_MenuRight.Para = Para
        Cls_MenuRight.Password = user.UserPsw
        Cls_MenuRight.RightCode = 0


        Dim dt As DataTable = Cls_MenuRight.MenuRight(Conn)
        Conn.Close()
        Return dt
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
        Public Function GetDbDes() As String
        Dim Cls_GetDbName As New ZaltaTro.ClTo_G.Cls_GetDbName
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim garravexConn As SqlClient.SqlConnection = user.GetSqlDBconn

        Cls_GetDbName.OperationUid = user.UserUID
        Cls_GetDbName.Password = user.UserPsw
        Cls_GetDbName.ServerName = user.SerSVName
        Cls_GetDbName.DatabaseName = user.SerDBName

        Dim dt As DataTable = Cls_GetDbName.GetDbName(garravexConn)

        garravexConn.Close()
        Dim DbDes As String = ""
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            If IsDBNull(dt.Rows.Item(0)("Description")) = False Then DbDes = dt.Rows.Item(0)("Description")
        End If
        Return IIf(DbDes = String.Empty, user.SerDBName, DbDes)

    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
        Public Function MenuRight_List(ByVal Cid As Long, ByVal Para As String) As DataTable
        '这是菜单权限组件
        Dim Cls_MenuRight As New ZaltaTro.ClTo_M.Cls_MenuRight
        Dim Conn As SqlClient.SqlConnection
        Dim user As New GARRAVEX.UserConn.UserConn
        Conn = user.GetSqlDBconn() '获得连接
        Cls_MenuRight.CID = Cid
        Cls_MenuRight.IsTV = 0
        Cls_MenuRight.OperationUid = user.UserUID
        Cls_MenuRight.Para = Para
        Cls_MenuRight.Password = user.UserPsw
        Cls_MenuRight.RightCode = 0


        Dim dt As DataTable = Cls_MenuRight.MenuRight(Conn)
        Conn.Close()
        Return dt
    End Function



    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function AddNewFile(ByVal Id As Long) As Long
        Dim Cataloge As New GARRAVEX.Catalog.CatalogBase
        Dim newFile As New GARRAVEX.Catalog.AddFile

        Dim Catlog As DataTable = Cataloge.GetCatalog(Id)

        If IsDBNull(Catlog.Rows.Item(0)("Author")) = False Then newFile.Catalog.Author = Catlog.Rows.Item(0)("Author")
        If IsDBNull(Catlog.Rows.Item(0)("BGQX")) = False Then newFile.Catalog.BGQX = Catlog.Rows.Item(0)("BGQX")
        If IsDBNull(Catlog.Rows.Item(0)("Description")) = False Then newFile.Catalog.Description = Catlog.Rows.Item(0)("Description")
        If IsDBNull(Catlog.Rows.Item(0)("Emergency")) = False Then newFile.Catalog.Emergency = Catlog.Rows.Item(0)("Emergency")
        If IsDBNull(Catlog.Rows.Item(0)("FileDate")) = False Then newFile.Catalog.FileDate = Catlog.Rows.Item(0)("FileDate")
        If IsDBNull(Catlog.Rows.Item(0)("FLH")) = False Then newFile.Catalog.FLH = Catlog.Rows.Item(0)("FLH")
        If IsDBNull(Catlog.Rows.Item(0)("GeogID")) = False Then newFile.Catalog.GeogID = Catlog.Rows.Item(0)("GeogID")
        If IsDBNull(Catlog.Rows.Item(0)("Kind")) = False Then newFile.Catalog.Kind = Catlog.Rows.Item(0)("Kind")
        If IsDBNull(Catlog.Rows.Item(0)("MjID")) = False Then newFile.Catalog.MjID = Catlog.Rows.Item(0)("MjID")
        If IsDBNull(Catlog.Rows.Item(0)("Mode")) = False Then newFile.Catalog.Mode = Catlog.Rows.Item(0)("Mode")
        If IsDBNull(Catlog.Rows.Item(0)("Pages")) = False Then newFile.Catalog.Pages = Catlog.Rows.Item(0)("Pages")
        If IsDBNull(Catlog.Rows.Item(0)("Quantity")) = False Then newFile.Catalog.Quantity = Catlog.Rows.Item(0)("Quantity")
        If IsDBNull(Catlog.Rows.Item(0)("QZH")) = False Then newFile.Catalog.QZH = Catlog.Rows.Item(0)("QZH")
        If IsDBNull(Catlog.Rows.Item(0)("Rela")) = False Then newFile.Catalog.Rela = Catlog.Rows.Item(0)("Rela")
        If IsDBNull(Catlog.Rows.Item(0)("State")) = False Then newFile.Catalog.State = Catlog.Rows.Item(0)("State")
        ' The copy keeps the source subject with a "(new file)" marker appended.
        If IsDBNull(Catlog.Rows.Item(0)("Subject")) = False Then newFile.Catalog.Subject = Catlog.Rows.Item(0)("Subject") & "(新建文件)"
        If IsDBNull(Catlog.Rows.Item(0)("Suffix")) = False Then newFile.Catalog.Suffix = Catlog.Rows.Item(0)("Suffix")
        If IsDBNull(Catlog.Rows.Item(0)("Tag")) = False Then newFile.Catalog.Tag = Catlog.Rows.Item(0)("Tag")
        If IsDBNull(Catlog.Rows.Item(0)("Tier")) = False Then newFile.Catalog.Tier = Catlog.Rows.Item(0)("Tier")
        ' The source's pid becomes ToFolderID, so the new entry is placed in the same folder as
        ' the one it was copied from.
        If IsDBNull(Catlog.Rows.Item(0)("pid")) = False Then newFile.Catalog.ToFolderID = Catlog.Rows.Item(0)("pid")
        If IsDBNull(Catlog.Rows.Item(0)("ZTC")) = False Then newFile.Catalog.ZTC = Catlog.Rows.Item(0)("ZTC")

        Return newFile.Add_Catalog()
    End Function

End Class
