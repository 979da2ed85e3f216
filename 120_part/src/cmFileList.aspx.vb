#Region " 引用Using "
Imports GARRAVEXLibrary.GARRAVEX_UserConn, GARRAVEXLibrary.GARRAVEX_Catalog
Imports System.Data.SqlClient
Imports GARRAVEXLibrary
Imports System.Web.UI.Page
Imports ZaltaTro
Imports System.Data
Imports Ajax
#End Region
''' <summary>
''' Title: 文件总管之文件列表 
''' (文件夹中显示)
''' </summary>
''' <remarks></remarks>
Partial Public Class Client_Management_CMFileList
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Recomputed by SetRight on every request in Page_Load, before any grid event handler reads
    ''' it, so row rendering and deletion both follow the current user's write right on the folder.
    ''' </summary>
    Public CanWrit As Boolean

#Region "页面加载事件"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(CMTreeView))
        CanWrit = SetRight()
        ' Any Type value other than "Search", including none, lists the files of the folder given
        ' by CID.
        DataList_File_bind(IIf(Request.QueryString("Type") = "Search", "Search", "CID"))
    End Sub
#End Region

#Region "目录权限设置"
    Function SetRight() As Boolean
        '信息初始
        Dim CID As Long = 0
        ' A missing CID, or one equal to 0, returns False without opening a connection; a
        ' non-numeric CID makes Convert.ToInt64 throw.
        If Not Request.QueryString("CID") = "" Then
            CID = Convert.ToInt64(Request.QueryString("CID").ToString.Trim)
        End If
        If CID = 0 Then Return False
        Dim AcRight As ZaltaTro.ClTo_G.Cls_GetRight
        '创建权限对象
        AcRight = New ZaltaTro.ClTo_G.Cls_GetRight()
        Dim GasDBconn As SqlConnection
        Dim GARRAVEX_user As New GARRAVEXLibrary.GARRAVEX_UserConn
        GasDBconn = GARRAVEX_user.U_GetSqlDBconn()
        Try
            AcRight.ID = CID
            AcRight.OperationUid = GARRAVEX_user.UserUID
            AcRight.Password = GARRAVEX_user.UserPsw
            '对象转换
            AcRight.GetRight(GasDBconn)
        Finally
            ' Closing in Finally releases the connection even when GetRight throws, and in that
            ' case the exception stops the page.
            GasDBconn.Close()
        End Try
        If AcRight.CanWrite = True Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "形成 列表"
    ''' <summary>
    ''' "CID" lists only the files directly in the folder named by the query string; "Search" lists
    ''' results for Key within that folder.
    ''' </summary>
    Sub DataList_File_bind(ByVal Type As String)
        Dim GARRAVEX_AddFiles As New GARRAVEXLibrary.GARRAVEX_File

        Dim dt As DataTable
        If Type = "CID" Then '当前目录
            '如果没有目录id，返回
            If Request.QueryString("CID") = "" Then Exit Sub

            dt = GARRAVEX_AddFiles.F_OpenCategory(Request.QueryString("CID"))
            ' Keeps only rows whose Suffix is none of the three folder markers, so subfolders are
            ' not shown in this list.
            Dim dv As New DataView(dt, "suffix<>'#Category' and Suffix<>'#OrgCategory' and Suffix<>'#Folder'", "", DataViewRowState.CurrentRows)
            ' Clone copies the columns but no rows, and the kept rows are then re-added as value
            ' arrays; for example, 5 rows with 2 folders give a 3-row table.
            dt = dt.Clone
            Dim d As Integer
            For d = 0 To dv.Count - 1
                dt.Rows.Add(dv.Item(d).Row.ItemArray) '复制行
            Next

            '返回结果转换 增加虚列id及lastpath 
            dt = GARRAVEX_AddFiles.F_ToXML_format(dt, "")
            ' The grid's fixed cell positions below depend on the columns this formatted table
            ' supplies.
            Datagrid1.DataSource = GARRAVEX_AddFiles.F_AddnIdxColumns(dt)
            Datagrid1.DataBind()
        ElseIf Type = "Search" Then
            GARRAVEX_AddFiles.F_SuperSearch(Request.QueryString("CID"), Request.QueryString("Key"), False, False, True, False, True, True, 100, "")
            Dim pageda As GARRAVEXLibrary.PageDate
            pageda = GARRAVEX_AddFiles.F_Get_PageDate(-1, "", 999, 0)
            Datagrid1.DataSource = pageda.Date_Table
            Datagrid1.DataBind()
            ' An empty result still binds the grid, and additionally pops a browser alert.
            If pageda.DataCount = 0 Then
                Response.Write("<script>alert('检索不到任何条目!');</script>")
            End If
            ' Writes a script call into the Java control so the page runs ShSearch when it loads.
            Java.Text = "<script>ShSearch();</script>"
        End If
    End Sub
#End Region

#Region "datagrid控件绑定"
    Private Sub Datagrid1_ItemDataBound1(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles Datagrid1.ItemDataBound
        ' Header, footer and separator rows are left untouched; only data rows get hover styling
        ' and links.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            e.Item.Attributes.Add("style", "CURSOR: hand;")
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#f4f4f4'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")

            ' Drops the text up to and including the first ">"; for example, "<img
            ' src=a.gif>Plan.doc" becomes "Plan.doc". With no ">", IndexOf gives -1, so nothing is
            ' removed.
            e.Item.Cells(0).Text = e.Item.Cells(0).Text.Remove(0, e.Item.Cells(0).Text.IndexOf(">") + 1)

            ' Cell 2 holds the item's id and is reused for the send link, the delete button id and
            ' the properties link.
            e.Item.Cells(3).Text = "<a href='../ProcessMail/MailStart.aspx?Type=NewMail&CID=" & e.Item.Cells(2).Text & "' target='_blank'>发送</a>"
            If CanWrit = True Then
                ' The first control in cell 5 is the delete button; the confirm dialog cancels the
                ' postback when the user declines.
                Dim link As LinkButton = CType(e.Item.Cells(5).Controls(0), LinkButton)
                link.Attributes.Add("onclick", "return confirm('你真的要删除吗?');")
                link.Attributes.Add("id", "LBDel" & e.Item.Cells(2).Text & "")
                e.Item.Cells(4).Text = "<a href='#' onclick=window.open('../propertyTest/mireMexCards.aspx?ItemID=" & e.Item.Cells(2).Text & "');>属性</a>"
            Else
                ' Overwriting cell 5's text replaces the delete button, so users without write
                ' right see no delete control.
                e.Item.Cells(4).Text = "-"
                e.Item.Cells(5).Text = "-"
            End If
        End If
    End Sub
#End Region

#Region "删除操作"
    Private Sub Datagrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles Datagrid1.DeleteCommand
        ' Checked again on the server so that a posted delete command is ignored without write
        ' right.
        If Not CanWrit Then Exit Sub
        Dim cls_Del As New ZaltaTro.ClTo_D.Cls_DeleteCatalog
        Dim GARRAVEX_user As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlConnection
        conn = GARRAVEX_user.U_GetSqlDBconn()
        Try
            cls_Del.CID = e.Item.Cells(2).Text 'CID
            cls_Del.DeleteCatalog(conn)
        Finally
            conn.Close()
        End Try
        ' Rebinds in the same mode as Page_Load so the deleted row disappears from the list shown.
        DataList_File_bind(IIf(Request.QueryString("Type") = "Search", "Search", "CID"))
    End Sub
#End Region

End Class
