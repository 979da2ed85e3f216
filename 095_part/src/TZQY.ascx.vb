' Renders a yearly statistics table of Taiwan-funded enterprises for one area in a DataGrid.
' Callers set Year and Area on the control before its Load event. Page_Load then resolves Area to
' a catalog id through GetCID, passes that id, the year and the current user's credentials to the
' statistics query object, and binds the returned table. DataGrid1_ItemCreated replaces the grid's
' pager and header rows with a two-row grouped heading, and TimeType rewrites coded row labels
' using Year.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TWInfoManagement_Recount_TZQY
    Inherits System.Web.UI.UserControl

    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Start and end dates are kept as Date values and exposed through their properties as
    ''' short-date strings.
    ''' </summary>
    Private _StTime, _EnTime As Date
    Private _Year As Integer
    Private _Area As String
    ''' <summary>
    ''' Key passed to GetSysPara to fetch the root catalog id that GetCID searches under.
    ''' </summary>
    Private _OrgName As String = "mireMexTWInfoEid"


    'ApplicationInstance 为从站点地图文件处获得正确的强类型实例而添加
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Me.Context.Profile
        End Get
    End Property
    '为从站点地图文件处获得正确的强类型实例而添加
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

#Region "属性定义"
    Public Property StTime() As String
        Get
            Return Me._StTime.ToShortDateString
        End Get
        Set(ByVal Value As String)
            ' An unparsable string makes the implicit String-to-Date conversion throw, so the
            ' start date falls back to 1990-1-1 instead of failing the page.
            Try
                Me._StTime = Value

            Catch ex As Exception
                '此处创建错误时的时间
                Me._StTime = CDate("1990-1-1")
            End Try
        End Set
    End Property
    Public Property EnTime() As String
        Get
            Return Me._EnTime.ToShortDateString
        End Get
        Set(ByVal Value As String)
            ' Falls back to the current moment, including the time of day, when CDate cannot parse
            ' the value.
            Try
                Me._EnTime = CDate(Value)

            Catch ex As Exception
                '此处创建错误时的时间
                Me._EnTime = Now
            End Try
        End Set
    End Property
    Public Property Year() As String
        Get
            Return Me._Year.ToString
        End Get
        Set(ByVal Value As String)
            ' Non-numeric input such as "abc" yields the current year. A Year that was never set
            ' reads back as "0", and Page_Load passes that on as year 0.
            Try

                Me._Year = CInt(Value)
            Catch ex As Exception
                Me._Year = Now.Year
            End Try
        End Set
    End Property
    Public Property Area() As String
        Get
            Area = Me._Area
        End Get
        Set(ByVal Value As String)
            Me._Area = Value
        End Set
    End Property
#End Region

#Region "方法定义"
    ''' <summary>
    ''' Reads the root catalog id from the system parameter named by _OrgName and searches the rows
    ''' OpenCategory returns for one whose Subject equals Area. It returns that row's Id, or the
    ''' root id itself when nothing matches.
    ''' </summary>
    Public Function GetCID(ByVal Area As String, ByVal OrgName As String) As Long
        Dim CatID As Long
        Dim Gsc As New GARRAVEX.System.GetQuatatix_Sys
        '设置目录节点
        CatID = CLng(Gsc.GetSysPara(_OrgName))
        Dim c As New GARRAVEX.Catalog.CatalogBase
        Dim dt As DataTable
        dt = c.OpenCategory(CatID, 0, "")
        Dim drs As DataRow()
        ' Area & "" turns Nothing into an empty string. Doubling single quotes keeps the value a
        ' literal inside the DataTable filter, so A'B becomes Subject='A''B'.
        drs = dt.Select("Subject='" & Replace(Area & "", "'", "''") & "'")
        If drs.Length > 0 Then
            ' Only the first matching row is used if several rows share the same Subject.
            CatID = CLng(drs(0)("Id"))
        End If
        GetCID = CatID
    End Function

#End Region


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dat As ZaltaTro.ClTo_D.Cls_DwtzTj_GDtzqytjb
        dat = New ZaltaTro.ClTo_D.Cls_DwtzTj_GDtzqytjb
        Dim c As GARRAVEX.UserConn.UserConn
        Dim conn_Dwtz As SqlConnection
        c = New GARRAVEX.UserConn.UserConn
        ' The Finally block closes this connection even when GetCID or the query throws. The
        ' exception still propagates, and the grid is not bound.
        conn_Dwtz = c.GetSqlDBconn()
        Dim Ds As DataTable
        Try
        With dat
            .OperationUid = c.UserUID
            .Password = c.UserPsw
            ' CShort throws for years outside the Short range. That happens inside the Try, so the
            ' connection is still closed.
            .NianDu = CShort(Year)
            .Desc1 = ""
            .Desc2 = ""
            .Desc3 = ""
            ' Must run after Area has been set, because the catalog lookup depends on it. An empty
            ' or unmatched Area falls back to the root catalog id.
            .CID = GetCID(_Area, _OrgName)
        End With
        Ds = dat.DwtzTj_GDtzqytjb(conn_Dwtz)
        Finally
            conn_Dwtz.Close()
        End Try
        '绑定
        Dim dv As DataView
        ' No filter or sort is applied, so the view shows the returned rows in their original
        ' order.
        dv = New DataView(Ds, "", "", DataViewRowState.CurrentRows)
        DataGrid1.DataSource = dv
        DataGrid1.DataBind()

    End Sub

    Protected Sub DataGrid1_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemCreated
        ' The pager item is turned into the top heading row. It holds a label cell spanning two
        ' rows, group cells spanning 2, 3, 3 and 3 columns, and then four totals cells spanning
        ' two rows, 16 columns in all. The row-spanning cells only line up when this row renders
        ' directly above the header row.
        If e.Item.ItemType = WebControls.ListItemType.Pager Then
            e.Item.Cells.Clear()
            Dim tc As TableCell
            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 2
            tc.Text = "类别/时间"
            e.Item.Cells.Add(tc)
            tc = New TableCell()
            tc.ColumnSpan = 2
            tc.RowSpan = 1
            tc.Text = "独资"
            tc.HorizontalAlign = UI.WebControls.HorizontalAlign.Center
            e.Item.Cells.Add(tc)
            tc = New TableCell()
            tc.ColumnSpan = 3
            tc.RowSpan = 1
            tc.HorizontalAlign = UI.WebControls.HorizontalAlign.Center
            tc.Text = "合资"

            e.Item.Cells.Add(tc)
            tc = New TableCell()
            tc.ColumnSpan = 3
            tc.RowSpan = 1
            tc.Text = "合作"
            tc.HorizontalAlign = UI.WebControls.HorizontalAlign.Center
            e.Item.Cells.Add(tc)
            tc = New TableCell()
            tc.ColumnSpan = 3
            tc.RowSpan = 1
            tc.Text = "增资"
            tc.HorizontalAlign = UI.WebControls.HorizontalAlign.Center
            e.Item.Cells.Add(tc)
            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 2
            tc.Text = "台资企业总数(家)"
            e.Item.Cells.Add(tc)

            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 2
            tc.Text = "协议投资总额(万美元)"
            e.Item.Cells.Add(tc)

            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 2
            tc.Text = "协议利用台资总额(万美元)"
            e.Item.Cells.Add(tc)

            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 2
            tc.Text = "实际投入台资总金额(万美元)"
            e.Item.Cells.Add(tc)
        End If
        ' The header item becomes the second heading row, with 11 cells for the sub-columns under
        ' the four groups. 独资 gets count and amount, and each of the other three gets count,
        ' agreed investment and agreed Taiwan capital used. Together with the five row-spanning
        ' cells above, this covers 16 columns, so the bound data needs 16 columns for the headings
        ' to align.
        If e.Item.ItemType = WebControls.ListItemType.Header Then
            e.Item.Cells.Clear()
            Dim tc As TableCell
            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "宗数"
            e.Item.Cells.Add(tc)
            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "投资额(万美元)"
            e.Item.Cells.Add(tc)
            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "宗数"
            e.Item.Cells.Add(tc)
            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "协议投资额(万美元)"
            e.Item.Cells.Add(tc)
            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "协议利用台资额(万美元)"
            e.Item.Cells.Add(tc)
            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "宗数"
            e.Item.Cells.Add(tc)
            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "协议投资额(万美元)"
            e.Item.Cells.Add(tc)
            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "协议利用台资额(万美元)"
            e.Item.Cells.Add(tc)
            tc = New TableCell()
            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "宗数"
            e.Item.Cells.Add(tc)
            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "协议投资额(万美元)"
            e.Item.Cells.Add(tc)


            tc = New TableCell()

            tc.ColumnSpan = 1
            tc.RowSpan = 1
            tc.Text = "协议利用台资额(万美元)"
            e.Item.Cells.Add(tc)

        End If
    End Sub

    ''' <summary>
    ''' Rewrites a coded label: a leading "01" is replaced by Year and a leading "02" is dropped.
    ''' Replace acts on every occurrence, not only the prefix, so with Year 2023 "01年" becomes
    ''' "2023年". A Nothing argument throws on StartsWith.
    ''' </summary>
    Function TimeType(ByVal xm As String) As String
        If xm.StartsWith("01") = True Then
            Return xm.Replace("01", Year)
        ElseIf xm.StartsWith("02") = True Then
            Return xm.Replace("02", "")
        Else
            Return xm
        End If
    End Function

End Class
