' Serves a catalog-browsing user control. On load it reads a root catalog id from a system
' parameter chosen by the query-string Type and configures the tree view with it. Its Ajax-exposed
' GetPageHTML does three things: it turns a zero catalog id into the same per-type root, fetches
' one page of rows through TW_GetPageData, and renders a type-specific list control and a page bar
' through ViewManager. The codes DW, RY, TS and RP map to the same four parameters in Page_Load,
' GetPageHTML and AllFind, so a new type must be added in all three places.
Imports System.Web.Profile

Public Class TWInfoManagement_CatalogListControl
    Inherits System.Web.UI.UserControl

    Protected WithEvents CatalogList_ToolBar1 As TWInfoManagement_CatalogList_ToolBar
    Protected WithEvents MisTreeView1 As Control_MisTree_MisTreeView
    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            Return CType(Me.Context.Profile, DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this class with the Ajax library so that its AjaxMethod functions can be
        ' called from client script; it runs on every load, postbacks included.
        Ajax.Utility.RegisterTypeForAjax(GetType(TWInfoManagement_CatalogListControl))
        Dim GetQuatatix_Sys As GARRAVEX.System.GetQuatatix_Sys
        Dim Root_CID As Long = 0
        '1.读取目录树的根目录CID
        GetQuatatix_Sys = New GARRAVEX.System.GetQuatatix_Sys
        ' The Type query value must be present, because a missing value is Nothing and ToUpper
        ' then throws. ToUpper makes the match case-insensitive, and an unrecognised type leaves
        ' Root_CID at 0.
        Select Case Request.QueryString.Item("Type").ToUpper
            Case "DW"
                Root_CID = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoEid"))
            Case "RY"
                Root_CID = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoCid"))
            Case "TS"
                Root_CID = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoTid"))
            Case "RP"
                Root_CID = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoRid"))
        End Select
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        MisTreeView1.InitSV = UserConn.SerSVName
        MisTreeView1.InitDB = UserConn.SerDBName
        MisTreeView1.OrgNum = 2
        ' CInt narrows the Long parameter value, so a value outside the Int32 range raises an
        ' OverflowException during page load, where no handler catches it.
        MisTreeView1.TopId = CInt(Root_CID)
        MisTreeView1.ShowHead = 255
        MisTreeView1.JavaScript = " DataBind('Catalog',el.id,0);closeTreeView();"
        MisTreeView1.JavaScript_oncontextmenu = ""
    End Sub
    ''' <summary>
    ''' Takes session read/write access. Type1 chooses how rows are fetched and Type2 chooses the
    ''' list control and root parameter. A Cid of 0 means the type's root, and PageIndex is
    ''' zero-based. The result is the breadcrumb HTML followed by the list and page-bar HTML, and
    ''' any exception becomes the pair of the error label and its message.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetPageHTML(ByVal Type1 As String, ByVal Type2 As String, ByVal Cid As Long, ByVal PageSize As Integer, ByVal PageIndex As Integer) As String()
        Try
            Dim output As String = String.Empty
            Dim CatalogList_Ry As TWInfoManagement_CatalogList_Ry
            Dim ViewManager_Ry As ViewManager(Of TWInfoManagement_CatalogList_Ry)

            Dim CatalogList_Dw As TWInfoManagement_CatalogList_Dw
            Dim ViewManager_Dw As ViewManager(Of TWInfoManagement_CatalogList_Dw)

            Dim CatalogList_Ts As TWInfoManagement_CatalogList_Ts
            Dim ViewManager_Ts As ViewManager(Of TWInfoManagement_CatalogList_Ts)

            Dim CatalogList_Rp As TWInfoManagement_CatlogList_CatalogList_Rp
            Dim ViewManager_Rp As ViewManager(Of TWInfoManagement_CatlogList_CatalogList_Rp)

            '2.新建一个fuc_GetPageData类的新实例
            Dim fuc_GetPageData As TW_GetPageData = New TW_GetPageData()
            '1.设定空的PageDate类
            Dim PageDate As ASClass.Struct.PageDate = New ASClass.Struct.PageDate
            '得到PageDate
            '一定要得到PageDate。进一步理解文档操作TW_GetPageData 
            '我们一定要得到PageDate
            '在不同的操作分两种情况传参数
            '1.得到目录下文档。必须传参数CID
            '2.得到检索结果。需要传入检索值

            ' 先判断Cid是否是等于0.如果等于零将根节点付给CId     
            If Cid = 0 Then
                ' Cid is resolved before the fetch because the page fetch, the parent lookup and
                ' the breadcrumb path below all use it. An unrecognised Type2 leaves Cid at 0.
                Dim GetQuatatix_Sys As GARRAVEX.System.GetQuatatix_Sys
                '2.如果RootCid为0.读取根目录ID
                GetQuatatix_Sys = New GARRAVEX.System.GetQuatatix_Sys
                Select Case Type2.ToUpper
                    Case "DW"
                        Cid = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoEid"))
                    Case "RY"
                        Cid = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoCid"))
                    Case "TS"
                        Cid = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoTid"))
                    Case "RP"
                        Cid = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoRid"))
                End Select
            End If

            ' 根据查询的状态（CATALOG 为目录查询，SEARCH 为检索）做出响应的动作
            Select Case Type1.ToUpper
                ' When Type1 is neither value, PageDate stays the empty structure created above
                ' and the page bar is built from its default fields.
                Case "CATALOG"
                    PageDate = fuc_GetPageData.Get_PageData(Cid, PageSize, PageIndex)
                Case "SEARCH"
                    PageDate = fuc_GetPageData.Get_PageData(New GARRAVEX.Catalog.SearchValue, PageSize, PageIndex)
            End Select


            ' 3.调用Control生成控件的HTML代码
            Select Case Type2.ToUpper
                Case "DW"
                    ' Each branch loads the control, sets PageDate and then renders, so PageDate
                    ' must be set before RenderView to appear in the HTML. An unmatched Type2
                    ' leaves output empty, but the page bar is still appended.
                    ViewManager_Dw = New ViewManager(Of TWInfoManagement_CatalogList_Dw)
                    CatalogList_Dw = ViewManager_Dw.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_Dw.ascx")
                    CatalogList_Dw.PageDate = PageDate
                    output = ViewManager_Dw.RenderView(CatalogList_Dw)
                Case "RY"
                    ViewManager_Ry = New ViewManager(Of TWInfoManagement_CatalogList_Ry)
                    CatalogList_Ry = ViewManager_Ry.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_Ry.ascx")
                    CatalogList_Ry.PageDate = PageDate
                    output = ViewManager_Ry.RenderView(CatalogList_Ry)
                Case ("TS")
                    ViewManager_Ts = New ViewManager(Of TWInfoManagement_CatalogList_Ts)
                    CatalogList_Ts = ViewManager_Ts.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_Ts.ascx")
                    CatalogList_Ts.PageDate = PageDate
                    output = ViewManager_Ts.RenderView(CatalogList_Ts)
                Case ("RP")
                    ViewManager_Rp = New ViewManager(Of TWInfoManagement_CatlogList_CatalogList_Rp)
                    CatalogList_Rp = ViewManager_Rp.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_Rp.ascx")
                    CatalogList_Rp.PageDate = PageDate
                    output = ViewManager_Rp.RenderView(CatalogList_Rp)
            End Select


            Dim ViewManager_PageBar As ViewManager(Of TWInfoManagement_CatalogList_pageBar)
            Dim PageBar As TWInfoManagement_CatalogList_pageBar
            ViewManager_PageBar = New ViewManager(Of TWInfoManagement_CatalogList_pageBar)
            PageBar = ViewManager_PageBar.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_pageBar.ascx")
            ' Takes the index as clamped inside Get_PageData rather than the requested one, so a
            ' request past the last page shows the last page's number.
            PageBar.PageIndex = PageDate.PageIndex
            PageBar.PageSize = PageSize
            PageBar.RowCount = PageDate.DataCount
            '上翻页
            Dim fun_XmlCatalogBase As GARRAVEX.Catalog.CatalogBase
            fun_XmlCatalogBase = New GARRAVEX.Catalog.CatalogBase
            Dim dt As DataTable = fun_XmlCatalogBase.GetCatalog(Cid)
            If dt.Rows.Count > 0 Then
                ' AndAlso short-circuits, so the DBNull and empty checks run before CType, and a
                ' Pid of 0 counts as having no parent. A non-numeric Pid makes CType throw, and
                ' the Catch returns that as the error pair. For example, a Pid of 57 yields the
                ' link script UpPageto(57).
                If Not IsDBNull(dt.Rows(0).Item("Pid")) AndAlso dt.Rows(0).Item("Pid").ToString <> String.Empty AndAlso CType(dt.Rows(0).Item("Pid"), Long) <> 0 Then
                    PageBar.UpPageLink = "UpPageto(" & dt.Rows(0).Item("Pid") & ")"
                End If
            End If
            ' The page bar is appended after the list, so the second array element holds both.
            output += ViewManager_PageBar.RenderView(PageBar)

            '事先生成。需要放到面包屑里面的字符串。
            Dim str_Search As String = String.Empty
            Select Case Type1.ToUpper
                Case "CATALOG"

                    ' Catalog mode shows the path of the resolved Cid, search mode shows a fixed
                    ' label, and any other Type1 leaves the breadcrumb empty.
                    str_Search += " <b>位置：</b>" & fun_XmlCatalogBase.GetPath(Cid)
                Case "SEARCH"
                    str_Search += " <b>检索结果</b>"
                Case Else
            End Select

            Return New String() {str_Search, output}
        Catch ex As Exception
            Return (New String() {"错误！", ex.Message})
        End Try
    End Function

    ''' <summary>
    ''' Resolves a zero CId to the type's root in the same way as GetPageHTML. It then fills a
    ''' SearchValue for CId and Key, with a time range running from a fixed early date to the
    ''' current moment.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function AllFind(ByVal Type As String, ByVal CId As Long, ByVal Key As String) As Boolean
        '根节点的Cid
        If CId = 0 Then
            '2.如果RootCid为0.读取根目录ID
            Dim GetQuatatix_Sys As New GARRAVEX.System.GetQuatatix_Sys
            Select Case Type.ToUpper
                Case "DW"
                    CId = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoEid"))
                Case "RY"
                    CId = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoCid"))
                Case "TS"
                    CId = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoTid"))
                Case "RP"
                    CId = CLng(GetQuatatix_Sys.GetSysPara("mireMexTWInfoRid"))
            End Select
        End If

        Dim SearchValue As GARRAVEX.Catalog.SearchValue
        SearchValue.CID = CId
        SearchValue.OrderBy = ""
        SearchValue.Entry = True
        SearchValue.FullText = False
        SearchValue.OnlyArchive = False
        SearchValue.OnlyNOArchive = False
        SearchValue.CateGory = False
        SearchValue.OtherField = True
        SearchValue.SearKey = Key

        Dim Date1 As DateTime = New DateTime(1900, 1, 1)
        ' CStr formats both times with the current culture, so the T1 and T2 strings depend on the
        ' server's regional settings.
        SearchValue.T1 = CStr(Date1)
        SearchValue.T2 = CStr(Now)
        Return True
    End Function
    Function GetSuffixImg(ByVal Suffix As String, ByVal Mode As Short, ByVal Kind As Short) As String
        '            创建时间2006年12月20日
        '功能描述
        '
        '已知：
        '1.文件后缀 Suffix
        '2.图标模式Mode   =0：WIN下的虚图标   =1:电子文件实图标    =2:WEB选框上实际符号（空字符串）
        '3.获取图标的类型  Kind=0:不限类型，  =1:大图标 =        2:小图标    =        3:选框节点图标    =4: WEB树形结构图标  =5: WEB选框图标=6:WEB单文件检图标   =7:WEB多文件选择框上的图标     =8:WEB选框上实际符号  =9:WEB列表上图标
        '
        '得到 文件后缀Suffix应使用的小图标的全文件路径strPathFullFilename
        '2008年12月18日修改说明：如果没有定义后缀名的文件图标。返回 Unknow.ico
        Dim oGetCreate As New GARRAVEX.ICO.GetCreat

        ' Mode and Kind are forwarded unchanged, while the remaining GetSufImgPath arguments are
        ' fixed, including the size string "16".
        GetSuffixImg = oGetCreate.GetSufImgPath(Suffix, Mode, 0, Kind, "", "16", False)
    End Function

End Class
