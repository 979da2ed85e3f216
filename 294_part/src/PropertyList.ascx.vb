' Produces the HTML for a paged list requested from the browser. GetPageHTML picks one of two data
' sources by the Type string. TW_Property_GetPageData fetches that source's table, drops a leading
' row whose sequence is 0 and cuts out one page. A list user control and a pager control are then
' rendered through ViewManager and their markup is joined. ViewManager gives each loaded control
' its own Page and executes that Page to a string, so LoadViewControl must run before RenderView.
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports Ajax
Imports ZaltaTro

Partial Class TWInfoManagement_PropertyList_PropertyList
    Inherits System.Web.UI.UserControl
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this class with the Ajax library so the AjaxMethod-marked GetPageHTML can be
        ' called from client script.
        Utility.RegisterTypeForAjax(GetType(TWInfoManagement_PropertyList_PropertyList))
    End Sub
    ''' <summary>
    ''' Read/write session access is requested for the call.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetPageHTML(ByVal Type As String, ByVal Cid As Long, ByVal PageSize As Integer, ByVal PageIndex As Integer) As String
        Dim HTML As String = String.Empty
        Dim Dt As New DataTable
        Dim PageDate As ASClass.Struct.PageDate

        Dim pagelisthelper As New TW_Property_GetPageData
        ' Type is matched case-insensitively by upper-casing it; each branch fetches its own data
        ' and hands the PageDate to its own list control before rendering.
        Select Case Type.ToUpper()
            Case "INVERSTMENT"
                PageDate = pagelisthelper.Get_PageData_i(Cid, PageSize, PageIndex)
                Dim InverstmentListControl As TWInfoManagement_PropertyList_inverstmentList
                Dim view As New ViewManager(Of TWInfoManagement_PropertyList_inverstmentList)
                InverstmentListControl = view.LoadViewControl("~/TWInfoManagement/PropertyList/inverstmentList.ascx")
                InverstmentListControl.PageDate = PageDate
                HTML = view.RenderView(InverstmentListControl)
            Case "EXTRA"
                PageDate = pagelisthelper.Get_PageData_e(Cid, PageSize, PageIndex)
                Dim extraListControl As TWInfoManagement_PropertyList_extraList
                Dim view As New ViewManager(Of TWInfoManagement_PropertyList_extraList)
                extraListControl = view.LoadViewControl("~/TWInfoManagement/PropertyList/extraList.ascx")
                extraListControl.PageDate = PageDate
                HTML = view.RenderView(extraListControl)
        End Select

        Dim pagerControl As TWInfoManagement_CatalogList_pageBar

        Dim pagerView As New ViewManager(Of TWInfoManagement_CatalogList_pageBar)
        pagerControl = pagerView.LoadViewControl("~/TWInfoManagement/CatlogList/CatalogList_pageBar.ascx")

        ' PageDate.PageIndex is the index after Get_PageData clamped it, so the pager shows the
        ' page actually returned; its markup is appended after the list's.
        pagerControl.PageIndex = PageDate.PageIndex
        pagerControl.PageSize = PageSize
        pagerControl.RowCount = PageDate.DataCount
        HTML &= pagerView.RenderView(pagerControl)

        Return HTML


    End Function
End Class

Public Class ViewManager(Of T As UserControl)
    Private m_pageHolder As Page

    Public Function LoadViewControl(ByVal path As String) As T
        ' The loaded control's own holder page, which RenderView renders it on.
        m_pageHolder = New Page
        Dim control As T = CType(m_pageHolder.LoadControl(path), T)
        Return control
    End Function
    Public Function RenderView(ByVal control As T) As String
        Dim output As New System.IO.StringWriter()
        ' Adding the control to its holder Page's Controls makes executing that Page render it;
        ' Server.Execute with preserveForm False runs the page without the current request's form
        ' and query string and writes the output into the StringWriter.
        control.Page.Controls.Add(control)
        HttpContext.Current.Server.Execute(control.Page, output, False)
        Return output.ToString()
    End Function
End Class

Public Class TW_Property_GetPageData
    Public Function Get_PageData_i(ByVal CID As Long, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate

        Dim mPubConn As New GARRAVEX.UserConn.UserConn
        Dim Cls As New ZaltaTro.ClTo_D.Cls_DwtzInfo
        Cls.CID = CID
        ' Besides the CID, the query uses today's date, the current user's credentials from
        ' UserConn and the "GetCID" operation.
        Cls.TzDate = Now.Date
        Cls.OperationUid = mPubConn.UserUID
        Cls.Password = mPubConn.UserPsw
        Cls.Operation = "GetCID"
        Dim sqlConn As System.Data.SqlClient.SqlConnection = mPubConn.GetSqlDBconn
        Dim Dt As DataTable = Nothing
        Try
            Dt = Cls.DwtzInfo(sqlConn)
        Finally
            sqlConn.Close()
        End Try
        If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then     '删除Seq的记录
            ' Only the first row is checked; AcceptChanges commits its removal before paging.
            If Dt.Rows(0)("Seq") = 0 Then
                Dt.Rows.Remove(Dt.Rows(0))
                Dt.AcceptChanges()
            End If
        End If
        Dim PageDate As ASClass.Struct.PageDate = Get_PageData(Dt, PageSize, PageIndex)

        Return PageDate
    End Function

    Public Function Get_PageData_e(ByVal CID As Long, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate

        Dim mPubConn As New GARRAVEX.UserConn.UserConn
        Dim Cls As New ZaltaTro.ClTo_G.Cls_GetFileList
        Cls.CID = CID
        Dim sqlConn As System.Data.SqlClient.SqlConnection = mPubConn.GetSqlDBconn
        Dim Dt As DataTable = Nothing
        Try
            Dt = Cls.GetFileList(sqlConn)
        Finally
            sqlConn.Close()
        End Try
        ' Same rule as the other source but on the Sequence column; AndAlso stops before reading a
        ' row when the table is Nothing or empty.
        If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 AndAlso Dt.Rows(0)("Sequence") = 0 Then
            Dt.Rows.Remove(Dt.Rows(0))
            Dt.AcceptChanges()
        End If
        Dim PageDate As ASClass.Struct.PageDate = Get_PageData(Dt, PageSize, PageIndex)

        Return PageDate
    End Function

    Public Function Get_PageData(ByVal Dt As DataTable, ByVal PageSize As Integer, ByVal PageIndex As Integer) As ASClass.Struct.PageDate

        Dt = Format(Dt)
        Dim Count As Integer = Dt.Rows.Count

        ' Pages are rounded up: 23 rows with PageSize 10 give 2, then 3 below; a PageSize of 0
        ' makes the integer division throw.
        Dim PageCount As Integer = Count \ PageSize
        Dim Index As Integer = PageIndex

        If Count Mod PageSize > 0 Then PageCount += 1
        If Index < 0 Then Index = 0
        ' Out-of-range requests are clamped, e.g. index 5 of 3 pages becomes 2. With no rows
        ' PageCount is 0, so the index ends at -1, the range is -PageSize to -1 and an empty page
        ' is returned.
        If Index > PageCount - 1 Then Index = PageCount - 1
        Dim _From As Long = Get_From(Index, PageSize)
        Dim _To As Long = Get_To(Index, PageSize, Count)

        Dim PageDate As New ASClass.Struct.PageDate()
        PageDate.DataCount = Count
        PageDate.PageCount = PageCount
        PageDate.Date_Table = Get_PageData(Dt, _From, _To)
        PageDate.PageIndex = Index

        Return PageDate
    End Function
    Private Function Get_PageData(ByVal Dt_XML As DataTable, ByVal FromNO As Long, ByVal ToNO As Long) As DataTable
        ' Selects by the 0-based Noid values Format assigned; Clone copies only the schema, so the
        ' result holds copies of just the selected rows.
        Dim drow As DataRow() = Dt_XML.Select("Noid>=" & FromNO & " and Noid<=" & ToNO)
        Dim Dts As DataTable = Dt_XML.Clone
        If drow.Length > 0 Then
            For i As Integer = 0 To drow.Length - 1
                Dts.Rows.Add(drow(i).ItemArray)
            Next
        End If
        Return Dts
    End Function
    Private Function Get_From(ByVal PageIndex As Integer, ByVal PageSize As Integer) As Long
        Return PageIndex * PageSize
    End Function
    Private Function Get_To(ByVal PageIndex As Integer, ByVal PageSize As Integer, ByVal DataCount As Integer) As Long
        ' Index 2 with size 10 gives 20 to 29; with 23 rows this is capped to 23, and since the
        ' last Noid is 22 the page holds 3 rows.
        Dim index As Long = (PageIndex + 1) * PageSize - 1
        If index > DataCount Then
            index = DataCount
        End If
        Return index
    End Function

    Private Function Format(ByVal Dt As DataTable) As DataTable
        ' Alters the caller's table in place; if the table already has a Noid column, Add throws,
        ' so a table can go through paging only once.
        Dt.Columns.Add(New DataColumn("Noid", Type.GetType("System.Int32")))
        Dim i As Integer = 0
        While i < Dt.Rows.Count
            Dt.Rows(i)("Noid") = i
            i += 1
        End While

        Format = Dt
    End Function
End Class
