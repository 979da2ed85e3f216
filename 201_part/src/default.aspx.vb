Imports System.Data
Imports GARRAVEX.SqlManage
Imports GARRAVEX.UserConn
Imports System.Web.UI.WebControls
Imports GARRAVEX.Catalog
Imports GARRAVEX.misTable
Imports GARRAVEX.Map

''' <summary>
''' Serves a map page. On each load it applies admin-only deletions requested through the query
''' string, fills the map dropdown, disables editing controls for non-admins, and points the
''' MapFrame element at ShowMap.aspx. The frame source comes from the hidden MapId field first, then
''' the MapId query value, then GeogId. Client script calls the AjaxMethod functions registered on
''' load, including a paged point search and a point detail view. The point view's delete link and
''' DelMapLink both reload this page with a Del query value, so deletions run in the load handler.
''' </summary>
Public Class GeogMap_Default
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
#Region "Web 窗体设计器生成的代码"

    Protected WithEvents IMG1 As System.Web.UI.HtmlControls.HtmlImage
    Protected WithEvents MailTitle As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MapFrame As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MapSelect As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Button2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Lucked As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents DelMapLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MapId As System.Web.UI.HtmlControls.HtmlInputHidden

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Protected WithEvents MapDef As System.Web.UI.HtmlControls.HtmlForm

#End Region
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

    Protected Sub GeogMap_Default_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Expiring the page one second in the past and sending no-cache headers makes a reload
        ' after a delete redirect fetch fresh map data instead of a cached page.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        ' Registration runs on every load so the page emits the client proxies for the AjaxMethod
        ' functions below.
        Ajax.Utility.RegisterTypeForAjax(GetType(GeogMap_Default))

        Dim DelUser As New GARRAVEX.UserConn.UserConn
        ' Deletions run before BingMapSelect, so a deleted map is already gone from the dropdown
        ' bound in the same request. The query values are converted to Integer on the call, so a
        ' non-numeric value raises a conversion error.
        If DelUser.IsAdmin() Then
            If Request.QueryString("DelMapId") <> "" Then
                DelMap(Request.QueryString("DelMapId"))
            End If
            If Request.QueryString("DelPointId") <> "" Then
                DelPoint(Request.QueryString("DelPointId"))
            End If
        End If

        BingMapSelect()
        QX()
        ' MapId.Value is the posted hidden field, so on postback it takes priority over the query
        ' string; with none of the three values set, the frame gets no src.
        If MapId.Value <> "" Then
            MapFrame.Attributes.Add("src", "ShowMap.aspx?MapId=" & MapId.Value)
        Else
            If Request.QueryString("MapId") <> "" Then
                MapFrame.Attributes.Add("src", "ShowMap.aspx?MapId=" & Request.QueryString("MapId"))
            Else
                If Request.QueryString("GeogId") <> "" Then
                    MapFrame.Attributes.Add("src", "ShowMap.aspx?GeogId=" & Request.QueryString("GeogId"))
                End If
            End If
        End If

    End Sub

    Sub DelMap(ByVal MapId As Integer)
        Dim Map As New GARRAVEX.Map.MapBase
        Map.DelMap(MapId)
    End Sub

    Sub DelPoint(ByVal PointId As Integer)
        Dim Map As New GARRAVEX.Map.MapBase
        Map.DelPoint(PointId)
    End Sub

    '进行权限控制
    Sub QX()
        Dim UserC As New GARRAVEX.UserConn.UserConn

        If UserC.IsAdmin() = False Then
            Button2.Disabled = True
            Button1.Disabled = True
            Lucked.Disabled = True
            DelMapLink.Enabled = False
        End If
    End Sub

    Public Sub BingMapSelect()
        Dim Dt As DataTable
        Dim B As New GARRAVEX.Map.MapBase
        Dt = B.GetMap()

        MapSelect.DataSource = Dt
        MapSelect.DataTextField = "MapName"
        MapSelect.DataValueField = "MapId"
        MapSelect.DataBind()

        ' The empty-valued item is added after DataBind, so it sits last, and setting Value to
        ' empty selects it; the dropdown therefore starts with no map chosen whatever was posted.
        MapSelect.Items.Add(New ListItem("(空)", ""))
        MapSelect.Value = ""

        ' SelectChange receives the selected MapId, or an empty string for the appended item.
        MapSelect.Attributes.Add("onchange", "SelectChange(this.value)")
    End Sub

    ''' <summary>
    ''' Returns one page of up to 10 matching points as HTML, preceded by the total count. ToP is
    ''' the page count rounded up: 23 rows give 2 full pages plus a remainder, so ToP is 3, and a
    ''' request for page 5 is clamped to page 2, showing rows 20 to 22.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
     Public Function TurnSeach(ByVal Key As String, ByVal PageIndex As Integer) As String

        Dim t As Integer = 0

        Dim ToP As Integer
        Dim i As Integer
        Dim PageSize As Integer = 10
        Dim ReturnStr As String = ""

        Dim b As New GARRAVEX.Map.MapBase
        Dim DK As DataTable = b.SearchPoint(Key.ToLower())
        t = DK.Rows.Count
        ToP = DK.Rows.Count \ PageSize
        If DK.Rows.Count Mod PageSize > 0 Then
            ToP = ToP + 1
        End If
        ' The upper clamp runs before the lower one, so with no matches ToP is 0, PageIndex goes
        ' to -1 and then to 0, Toint ends at -1, and the loop body never runs.
        If PageIndex > ToP - 1 Then
            PageIndex = ToP - 1
        End If
        If PageIndex < 0 Then
            PageIndex = 0
        End If
        Dim FRint As Integer
        Dim Toint As Integer
        FRint = PageIndex * PageSize
        Toint = (PageIndex + 1) * PageSize - 1

        If Toint > DK.Rows.Count - 1 Then
            Toint = DK.Rows.Count - 1
        End If

        For i = FRint To Toint

            ' Each value is escaped for where it lands: HtmlAttr for link text and the title
            ' attribute, JsAttr for the string inside the single-quoted Search_Str argument.
            ReturnStr = ReturnStr & "<div><span style='filter:progid:DXImageTransform.Microsoft.AlphaImageLoader(src=Images/p2.png);width:16px; height:16px;display: inline-block ;'></span>" & "<a href='#' title='" & HtmlAttr(Convert.ToString(b.getMapName(DK.Rows(i)("MapId")))) & "' onclick=""Search_Str('" & JsAttr(DK.Rows(i)("GeogStr").ToString) & "');"" >" & HtmlAttr(DK.Rows(i)("GeogStr").ToString()) & "</a></div>"

        Next
        ' Both pager arrows always render and call SearchMeg with PageIndex-1 and PageIndex+1; an
        ' out-of-range index is clamped by the next call rather than here. The titles show the
        ' neighbouring pages as one-based numbers.
        ReturnStr = ReturnStr & "<div align='right'><img align='absmiddle' title='" & PageIndex.ToString() & "' style='cursor:hand' src='Images/left2.gif'  border='0' onclick=""SearchMeg('" & JsAttr(Key) & "'," & (PageIndex - 1).ToString() & ")"" />" & (PageIndex + 1).ToString() & "<img align='absmiddle' title='" & (PageIndex + 2).ToString() & "' style='cursor:hand' src='Images/right1.gif' border='0' onclick=""SearchMeg('" & JsAttr(Key) & "'," & (PageIndex + 1).ToString() & ")"" /></div>"
        Return "共找到符合条件的地图标记" & t.ToString & "个<div style=''>" & ReturnStr & "</div>"

    End Function

    ''' <summary>
    ''' Builds HTML for one point: its GeogStr, a delete link back to this page for admins, then a
    ''' row for each Geog record whose GeogID contains the point's GeogStr, ignoring case.
    ''' Get_a_Point must return at least one row, because DT.Rows(0) is read unchecked.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
     Public Function GetPointMeg(ByVal PointId As Integer) As String
        Dim DT As DataTable
        Dim g As Geog
        Dim ReturnStr As String
        Dim Mp As New GARRAVEX.Map.MapBase
        DT = Mp.Get_a_Point(PointId)
        Dim RetStr As String = "当前地图标记:<br><span style='filter:progid:DXImageTransform.Microsoft.AlphaImageLoader(src=Images/p2.png);width:16px; height:16px;display: inline-block ;'></span>" + DT.Rows(0)("GeogStr").ToString + ""
        Dim userC As New GARRAVEX.UserConn.UserConn()
        If userC.IsAdmin Then
            RetStr = RetStr + "<a style='margin:15px;' href='Default.aspx?MapId=" + DT.Rows(0)("MapId").ToString() + "&DelPointId=" + PointId.ToString() + "'>[删除]</a>"
        End If
        RetStr = RetStr + "<br>"
        g = New Geog
        Dim dt1 As DataTable = g.Geog_Get
        For Each dr As DataRow In dt1.Rows
            If dr("GeogID").ToString().ToLower().Contains(DT.Rows(0)("GeogStr").ToString.ToLower()) Then
                ' The choice between the L and T icons uses the row's position in the whole Geog
                ' table, not among the matching rows.
                If dt1.Rows.IndexOf(dr) = dt1.Rows.Count - 1 Then
                    RetStr = RetStr + "<div><span style='filter:progid:DXImageTransform.Microsoft.AlphaImageLoader(src=Images/L.gif);width:16px; height:16px;display: inline-block ;'></span>"
                Else
                    RetStr = RetStr + "<div><span style='filter:progid:DXImageTransform.Microsoft.AlphaImageLoader(src=Images/T.gif);width:16px; height:16px;display: inline-block ;'></span>"
                End If
                RetStr = RetStr + "<span style='filter:progid:DXImageTransform.Microsoft.AlphaImageLoader(src=Images/package.gif);width:16px; height:16px;display: inline-block ;'></span><a href='#' onclick=SeachFilelist('" + dr("GeogID").ToString() + "'); title='" + dr("Zone").ToString() + "'>" + dr("GeogID").ToString() + "</a></div>"
            End If
        Next

        ReturnStr = RetStr + "<hr>"
        Return ReturnStr
    End Function


    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
     Public Function SearchFilelist(ByVal GeogId As String) As String

        Dim b As New GARRAVEX.Catalog.SearchValue
        b.FullText = False
        b.CID = 0
        b.OrderBy = ""
        b.SearKey = "%%###(GeogID='" & GeogId & "')"
        b.OnlyArchive = False
        b.OnlyNOArchive = False
        b.CateGory = False
        b.Entry = True
        b.OtherField = False
        b.T1 = CStr(Now.AddYears(-100))
        b.T2 = CStr(Now)
        Return "OK"

    End Function

    ''' <summary>
    ''' Redirecting instead of deleting here sends the deletion through the admin check in the load
    ''' handler; MapId.Value is the posted hidden field.
    ''' </summary>
    Protected Sub DelMapLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DelMapLink.Click
        Response.Redirect("Default.aspx?DelMapId=" & MapId.Value)
    End Sub

    ''' <summary>
    ''' Single quotes are also encoded because the generated attributes are single-quoted.
    ''' </summary>
    Private Shared Function HtmlAttr(ByVal s As String) As String
        Return System.Web.HttpUtility.HtmlEncode(s).Replace("'", "&#39;")
    End Function

    ''' <summary>
    ''' Backslashes are escaped first so the ones added for quotes and line breaks are not doubled.
    ''' The result is then HTML-encoded because the script text sits inside an HTML attribute.
    ''' </summary>
    Private Shared Function JsAttr(ByVal s As String) As String
        Return HtmlAttr(s.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n"))
    End Function

End Class
