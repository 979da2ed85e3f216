''' <summary>
''' Shows one user's records for a single calendar month. The Type query value picks the kind: leave
''' plans, travel plans, or work-time entries as the default, each bound to its own DataList. On the
''' first request the page carries out any delete named by EditType and Id before it binds, so the
''' list already reflects the deletion. The displayed month is kept in the hidden DateInput field,
''' which the month-navigation buttons read back and every edit and delete link carries. Button1
''' returns to an overview, group or person page depending on XUID.
''' </summary>
Public Class QKSystem_LeaveInfo
    Inherits System.Web.UI.Page

    Protected WithEvents UserInfoControl1 As QKSystem_UserInfoControl

    Protected WithEvents WorkTimeInfoImg1 As QKSystem_WorkTimeInfoImg

    '声明 如果为私有 页面调用时，无法设置脚本
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink

    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink

    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink

    Protected WithEvents MonLabel As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Holds the displayed date string; BIngPage_Mon hides it, and the navigation handlers and link
    ''' helpers read it back.
    ''' </summary>
    Protected WithEvents DateInput As System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton

    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton

    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton

    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList

    Protected WithEvents DataList2 As System.Web.UI.WebControls.DataList

    Protected WithEvents DataList3 As System.Web.UI.WebControls.DataList

    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm


    ''' <summary>
    ''' Runs its work only on the first request; postbacks come from the navigation buttons, whose
    ''' click handlers redirect instead.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If (Page.IsPostBack) Then Exit Sub
        ' Deletes run before BIngPage_Mon so that the freshly bound list no longer contains the
        ' removed record; each EditType value maps to the delete method of its own record kind.
        If Request.QueryString("EditType") = "DellLeave" Then
            Dim LeaveInfo As New GARRAVEX.KQSystem.LeaveInfo
            LeaveInfo.LeaveInfoDeleteForPlanNO(Request.QueryString("Id"))
        End If
        If Request.QueryString("EditType") = "DellTime" Then
            Dim TimeInfo As New GARRAVEX.KQSystem.WorkTimeInfo
            TimeInfo.WorkTimeInfoDell(Request.QueryString("Id"))
        End If
        If Request.QueryString("EditType") = "DellTravel" Then
            Dim TimeInfo As New GARRAVEX.KQSystem.TravelInfo
            TimeInfo.TravelInfoDeleteForPlanNo(Request.QueryString("Id"))
        End If
        If Page.IsPostBack Then Exit Sub
        ' A missing Date falls back to the current time, which BIngPage_Mon reduces to its month.
        If Request.QueryString("Date") <> "" Then
            BIngPage_Mon(Request.QueryString("Date"))
        Else
            BIngPage_Mon(Now())
        End If
    End Sub


    ''' <summary>
    ''' Mon must convert to a Date under the server culture; the whole calendar month containing it
    ''' is shown.
    ''' </summary>
    Public Sub BIngPage_Mon(ByVal Mon As String)
        DateInput.Value = Mon
        DateInput.Attributes.CssStyle.Add("display", "none")
        Dim MonDate As Date = Mon
        MonLabel.Text = MonDate.Month.ToString() + "月"
        Dim Dt As DataTable
        ' StartDate is midnight on the 1st of Mon's month, and EndDate is one second before the
        ' 1st of the next month, so a 31-day month ends at 23:59:59 on day 31; only the short date
        ' parts reach the data calls.
        Dim StartDate As Date = MonDate.Year.ToString() + "-" + MonDate.Month.ToString() + "-1"
        Dim EndDate As Date = StartDate.AddMonths(1).AddSeconds(-1)

        If Request.QueryString("Type") = "Leave" Then
            Dim nlLeaveInfo As New GARRAVEX.KQSystem.LeaveInfo
            Dt = nlLeaveInfo.LeaveInfoGetForGetPlanNoList(Request.QueryString("XUID"), StartDate.ToShortDateString, EndDate.ToShortDateString)
            Dim Groupd As DataRow = Nothing
            ' The loop keeps the last row whose PlanNo is DBNull, so at most one such row is
            ' removed; with none, the table is bound unchanged.
            For Each r As DataRow In Dt.Rows
                If IsDBNull(r("PlanNo")) Then
                    Groupd = r
                End If
            Next
            If Not Groupd Is Nothing Then
                Dt.Rows.Remove(Groupd)
            End If
            DataList1.DataSource = Dt
            DataList1.DataBind()
            ' Only the add link for the shown record kind stays visible: HyperLink1 for leave,
            ' HyperLink2 for work time, HyperLink3 for travel.
            HyperLink2.Visible = False
            HyperLink3.Visible = False

        ElseIf Request.QueryString("Type") = "Travel" Then
            Dim TravelInfo As New GARRAVEX.KQSystem.TravelInfo
            Dt = TravelInfo.TravelInfoGetForGetPlanNoList(Request.QueryString("XUID"), StartDate.ToShortDateString, EndDate.ToShortDateString)
            Dim Groupd As DataRow = Nothing
            For Each r As DataRow In Dt.Rows
                If IsDBNull(r("PlanNo")) Then
                    Groupd = r
                End If
            Next
            If Not Groupd Is Nothing Then
                Dt.Rows.Remove(Groupd)
            End If
            DataList3.DataSource = Dt
            DataList3.DataBind()
            HyperLink1.Visible = False
            HyperLink2.Visible = False
        Else
            ' Any Type other than Leave or Travel, including none, shows work-time entries.
            Dim WorkTimeInfoB As New GARRAVEX.KQSystem.WorkTimeInfo
            Dt = WorkTimeInfoB.WorkTimeInfoGetFromTo(Request.QueryString("XUID"), StartDate.ToShortDateString, EndDate.ToShortDateString)
            DataList2.DataSource = Dt
            DataList2.DataBind()
            HyperLink1.Visible = False
            HyperLink3.Visible = False
        End If
        LinkButton1.Text = "上月"
        LinkButton2.Text = "下月"
        LinkButton3.Text = "本月"

        ' Add links always carry today's date, not the displayed month.
        HyperLink1.NavigateUrl = "LeaveInfo_addDay.aspx?XUID=" + Request.QueryString("XUID") + "&Date=" + Now.ToShortDateString + "&type=Add"
        HyperLink2.NavigateUrl = "TimeInfo.aspx?XUID=" + Request.QueryString("XUID") + "&Date=" + Now.ToShortDateString + "&type=Add"
        HyperLink3.NavigateUrl = "TravelInfo_Add.aspx?XUID=" + Request.QueryString("XUID") + "&Date=" + Now.ToShortDateString + "&type=Add"
    End Sub

    Protected Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Steps back one month from the shown date and reloads through a redirect that keeps XUID
        ' and Type; AddMonths clamps the day, so the 31st lands on the previous month's last day
        ' when that month is shorter.
        Dim dateT As Date = DateInput.Value
        dateT = dateT.AddMonths(-1)
        Response.Redirect("LeaveInfo.aspx?XUID=" + Request.QueryString("XUID") + "&Date=" + dateT.ToShortDateString + "&Type=" + Request.QueryString("Type"))
    End Sub

    Protected Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Same as the previous-month handler, one month forward.
        Dim dateT As Date = DateInput.Value
        dateT = dateT.AddMonths(1)
        Response.Redirect("LeaveInfo.aspx?XUID=" + Request.QueryString("XUID") + "&Date=" + dateT.ToShortDateString + "&Type=" + Request.QueryString("Type"))
    End Sub

    Protected Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' Jumps to the current month regardless of DateInput.
        Dim dateT As Date = Now
        Response.Redirect("LeaveInfo.aspx?XUID=" + Request.QueryString("XUID") + "&Date=" + dateT.ToShortDateString + "&Type=" + Request.QueryString("Type"))
    End Sub

    Public Function CTime(ByVal DateT As String) As String
        ' DateT must convert to Date; both parts are formatted under the server culture.
        Dim dd As Date = DateT
        Return dd.ToShortDateString + " " + dd.ToShortTimeString()
    End Function
    Protected Sub DataList1_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles DataList1.ItemDataBound
    End Sub
    ''' <summary>
    ''' 返回编辑链接
    ''' </summary>
    Public Function GetEditLink(ByVal Id As Long) As String
        ' Query values are URL-encoded here and BuildLink attribute-encodes the whole URL; Date
        ' passes the displayed month along with the link.
        Return BuildLink("LeaveInfo_addDay.aspx?XUID=" + Server.UrlEncode(Request.QueryString("XUID")) + "&Type=Edit&Id=" + CStr(Id) + "&Date=" + Server.UrlEncode(Me.DateInput.Value), "[编辑]")
    End Function

    Private Function BuildLink(ByVal url As String, ByVal text As String) As String
        ' Only the URL is HTML-attribute-encoded; text is inserted as-is, and every shown caller
        ' passes a fixed label.
        Return "<a href=""" + System.Web.HttpUtility.HtmlAttributeEncode(url) + """>" + text + "</a>"
    End Function

    ''' <summary>
    ''' 返回删除连接
    ''' </summary>
    Public Function GetDellLink(ByVal Id As Long) As String
        ' Points back to this page; on that first request Page_Load deletes the leave record for
        ' Id and then rebinds the same month and Type.
        Return BuildLink("LeaveInfo.aspx?XUID=" + Server.UrlEncode(Request.QueryString("XUID")) + "&EditType=DellLeave&Id=" + CStr(Id) + "&Date=" + Server.UrlEncode(Me.DateInput.Value) + "&Type=" + Server.UrlEncode(Request.QueryString("Type")), "[删除]")
    End Function

    ''' <summary>
    ''' 返回编辑链接
    ''' </summary>
    Public Function GetTimeEditLink(ByVal Id As Long) As String
        Return BuildLink("TimeInfo.aspx?XUID=" + Server.UrlEncode(Request.QueryString("XUID")) + "&Type=Edit&Id=" + CStr(Id) + "&Date=" + Server.UrlEncode(Me.DateInput.Value), "[编辑]")
    End Function

    ''' <summary>
    ''' 返回删除连接
    ''' </summary>
    Public Function GetTimeDellLink(ByVal Id As Long) As String
        ' Same round trip as the leave delete link, but EditType DellTime makes Page_Load delete a
        ' work-time record.
        Return BuildLink("LeaveInfo.aspx?XUID=" + Server.UrlEncode(Request.QueryString("XUID")) + "&EditType=DellTime&Id=" + CStr(Id) + "&Date=" + Server.UrlEncode(Me.DateInput.Value) + "&Type=" + Server.UrlEncode(Request.QueryString("Type")), "[删除]")
    End Function

    ''' <summary>
    ''' 返回编辑链接
    ''' </summary>
    Public Function GetTravelEditLink(ByVal Id As Long) As String
        Return BuildLink("TravelInfo_Add.aspx?XUID=" + Server.UrlEncode(Request.QueryString("XUID")) + "&Type=Edit&Id=" + CStr(Id) + "&Date=" + Server.UrlEncode(Me.DateInput.Value), "[编辑]")
    End Function

    ''' <summary>
    ''' 返回删除连接
    ''' </summary>
    Public Function GetTravelDellLink(ByVal Id As Long) As String
        ' EditType DellTravel makes Page_Load delete the travel record before rebinding.
        Return BuildLink("LeaveInfo.aspx?XUID=" + Server.UrlEncode(Request.QueryString("XUID")) + "&EditType=DellTravel&Id=" + CStr(Id) + "&Date=" + Server.UrlEncode(Me.DateInput.Value) + "&Type=" + Server.UrlEncode(Request.QueryString("Type")), "[删除]")
    End Function

    ''' <summary>
    ''' Builds one inline HTML table per time segment of work-time record Id; Part gives the segment
    ''' count, and columns StartTime1/endTime1, StartTime2/endTime2 and so on hold each segment's
    ''' bounds. For example, Part 2 yields two tables from segments 1 and 2. The lookup must return
    ''' at least one row.
    ''' </summary>
    Public Function WorkTime(ByVal Id As Long) As String
        Dim TimeInfo As New GARRAVEX.KQSystem.WorkTimeInfo
        Dim Dt As DataTable = TimeInfo.WorkTimeInfoGetForId(Id)
        Dim StirngT As String = String.Empty
        Dim tmp As Short
        For tmp = 1 To CInt(Dt.Rows(0).Item("Part"))
            StirngT = StirngT + "<table style='display:inline;margin-left:5px;'>"
            StirngT = StirngT + "<tr><td>第" + CStr(tmp) + "时间段</td></tr>"
            ' Empty or unparsable times come back from GetRowDateTime as 1900-1-1 and therefore
            ' show as midnight.
            StirngT = StirngT + "<tr><td>(" + GetRowDateTime(Dt.Rows(0).Item("StartTime" + CStr(tmp))).ToShortTimeString() + "~" + GetRowDateTime(Dt.Rows(0).Item("endTime" + CStr(tmp))).ToShortTimeString() + ")</td></tr>"
            StirngT = StirngT + "</table>"
        Next
        Return StirngT
    End Function

    ''' <summary>
    ''' Any unusable input (Nothing, DBNull, empty text or a value CDate rejects) yields 1900-1-1
    ''' instead of an exception.
    ''' </summary>
    Public Function GetRowDateTime(ByVal Row As Object) As Date
        If Row Is Nothing Then
            Return "1900-1-1"
        End If
        If IsDBNull(Row) Then
            Return "1900-1-1"
        End If
        If Row.ToString = "" Then
            Return "1900-1-1"
        End If
        Try
            Return CDate(Row.ToString)
        Catch ex As Exception
            Return "1900-1-1"
        End Try
    End Function

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Me.GoBack()
    End Sub

    Public Sub GoBack()
        ' XUID of 0 or empty goes straight to the overview page; otherwise the user's row decides
        ' the target.
        If Request.QueryString("XUID") = "0" Or Request.QueryString("XUID") = "" Then
            Response.Redirect("ViewAll.aspx?XUID=0")
            Exit Sub
        End If
        Dim uf As New GARRAVEX.UserConn.UserFunction
        ' CInt requires a numeric XUID.
        Dim User As DataTable = uf.GetUser(CInt(Request.QueryString("XUID")))
        If User Is Nothing Then
            Response.Redirect("ViewAll.aspx?XUID=0")
        End If
        If User.Rows.Count = 0 Then
            Response.Redirect("ViewAll.aspx?XUID=0")
        End If
        ' IsMember equal to 1 leads to the group view; any other value leads to the person view.
        If User.Rows(0).Item("IsMember") = 1 Then
            Response.Redirect("ViewGroup.aspx?XUID=" + Request.QueryString("XUID"))
        Else
            Response.Redirect("ViewPerson.aspx?XUID=" + Request.QueryString("XUID"))
        End If
    End Sub
End Class
