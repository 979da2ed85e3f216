' Builds a paged list of forum topics. On the first request it checks the login from the SV and DB
' query values, then gets the rows in one of two ways. If CID is missing, non-numeric or zero, it
' runs a keyword search on the forum ID read from a system parameter. Otherwise it opens one
' category, whose subject and description replace the default heading. Only .htm rows are shown,
' newest first, 15 per page, and the pager and totals go into two labels. LinkToNewFile gives a
' new-topic link only when the category's permission code has bit 16 set.
Imports System.Data.SqlClient
Imports GARRAVEXLibrary.PageCh
Imports GARRAVEX.Catalog
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_O
Imports ZaltaTro.CldoToO
Imports ZaltaTro.ClTo_F
Imports ZaltaTro.ClToMod.ClsConst

''' <summary>
''' Forum_SubMain 的摘要说明。
''' </summary>
Public Class Forum_SubMain
	Inherits System.Web.UI.Page

	Dim clpub As New ClsPub

	Protected WithEvents Forum_Head1 As Forum_Head
	Protected WithEvents Forum_DataList As System.Web.UI.WebControls.DataList
	Public subject As String = "检索结果"
	Public Description As String = "请点击你感兴趣的条目阅读!"
	Protected WithEvents PageMeg As System.Web.UI.WebControls.Label
	'定义分页变量
	Protected WithEvents pageText As System.Web.UI.WebControls.Label
	Protected WithEvents Forum_Foot1 As Forum_Foot

#Region " Web 窗体设计器生成的代码 "

	'该调用是 Web 窗体设计器所必需的。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: Web 窗体设计器要求该调用。
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Postbacks skip this block, so the list is bound only when the page is first requested.
		If Me.Page.IsPostBack = False Then
			Dim cl As New LoginAnyone
			cl.CheckLogin(Request.QueryString.Item("SV"), Request.QueryString.Item("DB"))
			Call GetForumData()
		End If
	End Sub
	Private Sub GetForumData()
		Dim myconn As New GARRAVEXLibrary.GARRAVEX_UserConn
		Dim sqlconn As SqlConnection = myconn.U_GetSqlDBconn()
		Try
		Dim dtEntries As DataTable
		Dim myCategoryDataView As DataView
		'已知类别求出该类别下所有文件的主摘要ID及类别
		Dim CID As Long
		Try
			' A non-numeric CID throws here and falls back to 0, which selects the search branch.
			CID = CLng(Request.QueryString.Item("CID"))
		Catch ex As Exception
			CID = 0
		End Try
		If CID = 0 Then
			Dim g_ID As Int64 = 0  '要查询的图书馆ID
			Dim clsn As New ZaltaTro.ClTo_G.Cls_GetSysPara
			clsn.SysPara = "gBbsID"
			g_ID = clsn.GetSysPara(sqlconn)

			Dim cls As New GARRAVEX.Catalog.Search_Super
			' The session key is wrapped in % for a substring match; with no key stored (none typed, or
			' the session expired) the pattern is "%%" and every topic matches, as for an empty key.
			dtEntries = cls.SuperSearch(g_ID, "%" & CStr(Session("Key")) & "%", False, False, True, False, True, True, 100, "", 0)
		Else
			Dim GetCatalog As New ZaltaTro.ClTo_G.Cls_GetCatalog
			GetCatalog.CID = CID          '类别
			Dim dtCatalog As DataTable '字段的数据，表结构
			dtCatalog = GetCatalog.GetCatalog(sqlconn)
			' The category's own row is the one whose suffix is '#Category', and its first match
			' supplies the heading.
			myCategoryDataView = New DataView(dtCatalog, "suffix='#Category'", "", DataViewRowState.CurrentRows)  '以行为基础的无更改的视图
			subject = CType(myCategoryDataView.Item(0).Item("subject"), String)
			Description = myCategoryDataView.Item(0).Item("Description").ToString()

			Dim Open As New ZaltaTro.ClTo_O.Cls_OpenCategory
			Open.CID = CID
			dtEntries = Open.OpenCategory(sqlconn)
		End If

		' Rows whose suffix is not '.htm' are dropped, and the rest are ordered by FileDate,
		' newest first.
		Dim dataView2 As DataView = New DataView(dtEntries, "suffix='.htm'", "FileDate DESC", DataViewRowState.CurrentRows)  '以行为基础的无更改的视图
		Dim pagedDataSource As New System.Web.UI.WebControls.PagedDataSource
		pagedDataSource.DataSource = dataView2 '数据源
		pagedDataSource.AllowPaging = True '是否允许分页

		pagedDataSource.PageSize = 15  '设置每页显示的记录数

		Dim pageNo As Integer = 0
		If Request.QueryString("PageNo") <> "" Then
			pageNo = CType(Request.QueryString("PageNo"), Integer)
		Else
			pageNo = 0
		End If

		' The page number is clamped into the valid range, so with 40 rows (3 pages) PageNo=7
		' becomes 2 and PageNo=-1 becomes 0.
		If pageNo < 0 Then
			pageNo = 0
		End If
		If pageNo > pagedDataSource.PageCount - 1 Then
			pageNo = pagedDataSource.PageCount - 1
		End If

		pagedDataSource.CurrentPageIndex = pageNo '设置当前页

		Forum_DataList.DataSource = pagedDataSource '绑定列表

		Forum_DataList.DataBind()
		sqlconn.Close() '关闭数据连接

		'返回分页符
		Dim a As New AllowCoustomPaging
		pageText.Text = a.SetAllowCustomPaging(pagedDataSource.PageCount, pagedDataSource.CurrentPageIndex, "")
		' With 40 topics this reads "共3页/40个主题".
		PageMeg.Text = "共" & CType(pagedDataSource.PageCount, String) & "页/" & CType(pagedDataSource.DataSourceCount, String) & "个主题" '共多少页／共多少个主题
		Finally
			' This runs whether or not binding fails, so the connection is always released.
			' Calling Close on an already closed SqlConnection has no effect.
			sqlconn.Close()
		End Try

	End Sub
	Public Function FlieList(ByVal CID As Long)
		Dim Pub As New PublicFunction
		Return Pub.FlieList(CID, True)
	End Function
	Public Function LinkToNewFile() As String
		Dim CID As Long
		Try
			CID = CLng(Request.QueryString.Item("CID"))
		Catch ex As Exception
			CID = 0
		End Try

		' Because And does not short-circuit, GetR still runs, and opens a connection, even when
		' CID is 0.
		If CID <> 0 And GetR(CID) = True Then
			' The link passes on the SV and DB values together with the raw CID query text.
			Return "<a href='Forum_NewFile.aspx?SV=" & ClsPub.SV & "&DB=" & ClsPub.DB & "&CID=" & Request.QueryString.Item("CID") & "&ForumName='><img src='images/indexbbs_14.jpg' width='78' height='20' border='0' align='absbottom'></a>"
		Else
			Return "-"
		End If
	End Function

	Function GetR(ByVal CID As Long) As Boolean
		Dim myconn As New GARRAVEXLibrary.GARRAVEX_UserConn()
		Dim sqlconn As SqlConnection = myconn.U_GetSqlDBconn()
		' 取权限代码
		Dim st As New Cls_GetRight()
		st.ID = CInt(CID)
		st.GetRight(sqlconn)
		sqlconn.Close()
		' Only bit 16 of the permission code counts, so RightCode 20 (16+4) allows the link and 15
		' does not.
		Return (st.RightCode And 16) <> 0
	End Function
End Class
