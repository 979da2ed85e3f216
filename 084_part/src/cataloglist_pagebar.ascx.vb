' Rebuilds a pager bar inside the BarGru container on every Load. The bar holds an optional "up
' one level" link, numbered page items in a window around the current page, ellipses with the
' first and last pages, the total row count, and a current/total pages indicator. The host sets
' PageSize, RowCount, PageIndex and UpPageLink before Load, or calls ControlDataBind again after
' changing them. ControlDataBind clamps _PageIndex before the item builders read it, so they
' depend on running after that step.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TWInfoManagement_CatalogList_pageBar
    Inherits System.Web.UI.UserControl
    Private _PageSize As Integer
    Private _RowCount As Integer
    Private _PageIndex As Integer
    Private _PageCount As Integer

    Private _UpPageLink As String = String.Empty

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Public Property PageSize() As Integer
        Get
            Return _PageSize
        End Get
        Set(ByVal Value As Integer)
            _PageSize = Value
        End Set
    End Property

    Public Property RowCount() As Integer
        Get
            Return _RowCount
        End Get
        Set(ByVal Value As Integer)
            _RowCount = Value
        End Set
    End Property

    Public Property PageIndex() As Integer
        Get
            Return _PageIndex
        End Get
        Set(ByVal Value As Integer)
            _PageIndex = Value
        End Set
    End Property

    Public Property UpPageLink() As String
        Get
            Return _UpPageLink
        End Get
        Set(ByVal Value As String)
            _UpPageLink = Value
        End Set
    End Property

    Public Delegate Sub Invoke_GotoPage(ByVal Index As Integer)
    Public GotoPage As Invoke_GotoPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ControlDataBind()
    End Sub

    Public Sub ControlDataBind()
        BarGru.Controls.Clear()
        ' UpPageLink must not be Nothing, because calling ToString on it would throw. Its default,
        ' an empty string, suppresses the link.
        If UpPageLink.ToString <> String.Empty Then
            BarGru.Controls.Add(PageBar_UpPageLink(UpPageLink.ToString))
        End If


        ' The division is done in Double and rounded up, so 45 rows at 10 per page gives 5 pages.
        ' PageSize must be positive: with zero, the result is Infinity or NaN and CInt throws.
        _PageCount = CInt(Math.Ceiling(_RowCount / _PageSize))

        ' The index is clamped into 0..PageCount-1. With zero rows the page count is 0, so the
        ' index becomes -1 and then 0. The bar then shows only the row count and "1/0".
        If _PageIndex >= _PageCount Then _PageIndex = _PageCount - 1
        If _PageIndex < 0 Then _PageIndex = 0
        ' At index 3 or below, page 0 already falls inside the back window, so the first-page link
        ' and ellipsis would duplicate it.
        If _PageIndex > 3 Then
            BarGru.Controls.Add(PageBar_Cl(0))
            BarGru.Controls.Add(PageBar_Sl())
        End If

        Dim _put As Integer
        ' Adds up to three pages before the current one. For index 5 of 20 pages, these are pages
        ' 2, 3 and 4.
        For i = 0 To 2 Step 1
            _put = _PageIndex - 3 + i
            If _put >= 0 Then
                BarGru.Controls.Add(PageBar_Cl(_put))
            End If
        Next

        ' Adds the current page and up to three after it. Continuing the example, these are pages
        ' 5 to 8, and the ellipsis and page 19 follow.
        For i = 0 To 3 Step 1
            _put = _PageIndex + i
            If _put < _PageCount Then
                BarGru.Controls.Add(PageBar_Cl(_put))
            End If
        Next

        ' The window ends at index+3, so the last page needs its own link only when it lies beyond
        ' that.
        If (_PageIndex + 4) < _PageCount Then
            BarGru.Controls.Add(PageBar_Sl)
            BarGru.Controls.Add(PageBar_Cl(_PageCount - 1))
        End If

        BarGru.Controls.Add(PageBar_Count)
        BarGru.Controls.Add(PageBar_Pages_Count())
    End Sub

    ''' <summary>
    ''' Displays the page number 1-based. The current page gets a distinct class and no script
    ''' handlers.
    ''' </summary>
    Public Function PageBar_Cl(ByVal Index As Integer) As HtmlControls.HtmlGenericControl
        Dim _Cl As New HtmlControls.HtmlGenericControl
        _Cl.InnerHtml = (Index + 1).ToString
        If Index = _PageIndex Then
            _Cl.Attributes.Add("class", "Page_cl_se")
        Else
            _Cl.Attributes.Add("class", "Page_cl_out")
            _Cl.Attributes.Add("onclick", "mouseclick(this)")
            _Cl.Attributes.Add("onmouseout", "mouseout(this)")
            _Cl.Attributes.Add("onmouseover", "mouseover(this)")
        End If
        Return _Cl
    End Function

    Public Function PageBar_Sl() As HyperLink
        Dim Sl As New HyperLink
        Sl.Text = "..."
        Sl.CssClass = "Page_sl"
        Return Sl
    End Function

    Public Function PageBar_Count() As HyperLink
        Dim Sl As New HyperLink
        Sl.Text = _RowCount.ToString & "项"
        Sl.CssClass = "Page_sl"
        Return Sl
    End Function

    ''' <summary>
    ''' The Link string is placed verbatim in onclick as client script, not used as a URL.
    ''' </summary>
    Public Function PageBar_UpPageLink(ByVal Link As String) As HyperLink
        Dim Sl As New HyperLink
        Sl.Text = "上一级"
        Sl.Attributes.Add("class", "Page_cl_out")
        Sl.Attributes.Add("onclick", Link)
        Sl.Attributes.Add("onmouseout", "mouseout(this)")
        Sl.Attributes.Add("onmouseover", "mouseover(this)")
        Return Sl
    End Function


    Public Function PageBar_Pages_Count() As HtmlControls.HtmlGenericControl

        Dim _Bar As New HtmlControls.HtmlGenericControl
        Dim _Cl As New HtmlControls.HtmlGenericControl
        _Cl.Attributes.Add("type", "text")
        _Cl.InnerHtml = (_PageIndex + 1).ToString & "/" & _PageCount.ToString & "页"
        _Cl.Style.Add("cursor", "hand")
        ' Passes the zero-based index and the page count to the client-side dblclick function.
        _Cl.Attributes.Add("onclick", "dblclick(this," & _PageIndex.ToString & "," & _PageCount.ToString & ")")
        _Bar.Attributes.Add("class", "Page_sl")
        _Bar.Controls.Add(_Cl)
        Return _Bar
    End Function

End Class
