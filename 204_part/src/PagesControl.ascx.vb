' Renders a numeric pager into the BarGru container and hands the chosen page back to the host
' through the GotoPage delegate. The host sets PageSize and RowCount. On postback the page index
' is restored from the hidden field nPageInde. ControlDataBind then clamps that index, writes it
' back to the field, and rebuilds the page links, ellipses, row total and current/total label. On
' a Go click the same hidden field is read and its value is passed to GotoPage, so that field
' carries the page index between requests.
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Partial Class PropertyTest_PagesControl
    Inherits System.Web.UI.UserControl
    '定义委托来促发页码的单击事件
    Public Delegate Sub Invoke_GotoPage(ByVal Index As Integer)
    ''' <summary>
    ''' Assigned by the host. Go_Click invokes it directly with the zero-based index, so it must be
    ''' set before a Go click is handled.
    ''' </summary>
    Public GotoPage As Invoke_GotoPage

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property


    Private _PageSize As Integer
    Private _RowCount As Integer
    Private _PageIndex As Integer
    ''' <summary>
    ''' Only derived inside ControlDataBind from RowCount and PageSize; it has no public property.
    ''' </summary>
    Private _PageCount As Integer
    Public Property PageSize() As Integer
        Get
            Return _PageSize
        End Get
        Set(ByVal value As Integer)
            _PageSize = value
        End Set
    End Property

    Public Property RowCount() As Integer
        Get
            Return _RowCount
        End Get
        Set(ByVal value As Integer)
            _RowCount = value
        End Set
    End Property

    Public Property PageIndex() As Integer
        Get
            Return _PageIndex
        End Get
        Set(ByVal value As Integer)
            _PageIndex = value
        End Set
    End Property


    '页面加载事件
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The index is restored before rebuilding, so a postback keeps the page last written to
        ' the hidden field.
        If Page.IsPostBack = True Then
            '回传时候获得页码
            _PageIndex = CInt(nPageInde.Value)
        End If
        '绑定控件
        ControlDataBind()
    End Sub

    '数据绑定事件
    Public Sub ControlDataBind()
        '清空页码窗口
        BarGru.Controls.Clear()
        '分页数
        _PageCount = Math.Ceiling(_RowCount / _PageSize)
        ' Clamps to the last page first and then to zero. With RowCount 0 the page count is 0, so
        ' the index passes through -1 and ends at 0.
        If _PageIndex >= _PageCount Then   '页数溢出
            _PageIndex = _PageCount - 1
        End If
        If _PageIndex < 0 Then   '页数低于0
            _PageIndex = 0
        End If

        ' Writes the clamped index back so the next postback and Go_Click read the same value.
        nPageInde.Value = CStr(_PageIndex)
        '页码容器上控件的工作是绝对固定的
        '出现左省略

        If _PageIndex > 3 Then
            ' Past index 3, the first page is shown, followed by an ellipsis.
            BarGru.Controls.Add(PageBar_Cl(0))
            '出现省略号
            BarGru.Controls.Add(PageBar_Sl())
        End If
        '居中的3个
        For i As Integer = 0 To 2
            ' Adds up to three pages before the current one. For example, index 5 adds indices 2,
            ' 3 and 4, labelled 3, 4 and 5.
            Dim n_curr As Integer = _PageIndex - 3 + i
            If n_curr >= 0 Then
                BarGru.Controls.Add(PageBar_Cl(n_curr))
            End If
        Next
        '右边的4个
        For i As Integer = 0 To 3
            ' Adds the current page and up to three after it. With index 5 and 20 pages, this adds
            ' indices 5 to 8.
            Dim n_curr As Integer = _PageIndex + i
            If n_curr < _PageCount Then
                BarGru.Controls.Add(PageBar_Cl(n_curr))
            End If
        Next

        ' When pages remain past that window (for example 5+4=9 < 20), an ellipsis and the last
        ' page, labelled 20, follow.
        If _PageIndex + 4 < _PageCount Then  '已出现右省略
            '出现省略号
            BarGru.Controls.Add(PageBar_Sl())
            '出现最后一页页码
            BarGru.Controls.Add(PageBar_Cl(_PageCount - 1))
        End If
        '页数
        BarGru.Controls.Add(PageBar_Count())

        BarGru.Controls.Add(PageBar_Pages_Count())


    End Sub

    Public Function PageBar_Cl(ByVal Index As Integer) As HtmlGenericControl
        '页码
        Dim cl As New HtmlGenericControl
        ' Labels are one-based while Index is zero-based.
        cl.InnerHtml = (Index + 1).ToString
        ' The current page gets no click or hover handlers, so it cannot be chosen again.
        If Index = _PageIndex Then  '是当前页码
            cl.Attributes.Add("class", "Page_cl_se")
        Else        '不是当前页
            cl.Attributes.Add("class", "Page_cl_out")           '样式
            cl.Attributes.Add("onclick", "mouseclick(this)")    '单击事件
            cl.Attributes.Add("onmouseout", "mouseout(this)")
            cl.Attributes.Add("onmouseover", "mouseover(this)")
        End If

        Return cl
    End Function

    Public Function PageBar_Sl() As HyperLink
        '省略页码
        Dim sl As New HyperLink
        sl.Text = "..."
        sl.CssClass = "Page_sl"
        Return sl
    End Function

    Public Function PageBar_Count() As HyperLink
        '页数
        Dim count As New HyperLink
        count.Text = _RowCount.ToString + "项"
        count.CssClass = "Page_sl"
        Return count
    End Function

    Public Function PageBar_Pages_Count() As HtmlGenericControl
        Dim PageBar As New HtmlGenericControl
        Dim PageCountText As New HtmlGenericControl
        PageCountText.Attributes.Add("type", "text")
        PageCountText.InnerHtml = (_PageIndex + 1).ToString + "/" + _PageCount.ToString + "页"
        PageCountText.Style.Add("cursor", "hand")
        ' Passes the zero-based index and the page count to the client-side dblclick handler.
        PageCountText.Attributes.Add("onclick", "dblclick(this," + _PageIndex.ToString + "," + _PageCount.ToString + ")")
        PageBar.Attributes.Add("class", "Page_sl")
        PageBar.Controls.Add(PageCountText)
        Return PageBar
    End Function


    Protected Sub Go_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Go.Click        '获得跳页页码
        Dim _gotoIndex As Integer = CInt(nPageInde.Value)

        Me.GotoPage(_gotoIndex)

    End Sub
End Class
