Partial Class QKSystem_TimeInfo_Info
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs its work only on the first GET, never on postbacks: it first handles a delete request,
    ''' then binds the month view, and finally shows HyperLink5 only to a user for whom
    ''' HasQuanXian_Uid(0) is true.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack = True Then
            Exit Sub
        End If
        ' The delete runs before binding, so the removed plan is already gone from the list bound
        ' below; it only happens when the plan exists and the current user has rights over that
        ' plan's UID.
        If Request.QueryString("EditType") = "DellTime" Then
            Dim WorkTimeInfo As New GARRAVEX.KQSystem.WorkTimeInfo
            Dim Plan As DataTable = WorkTimeInfo.WorkTimeInfoGetForPlanNo(CLng(Request.QueryString("Id")))
            If Plan.Rows.Count > 0 AndAlso (New GARRAVEX.KQSystem.UserInfo).HasQuanXian_Uid(CInt(Plan.Rows(0)("UID"))) Then
                WorkTimeInfo.WorkTimeInfoDeleteForPlanNO(CLng(Request.QueryString("Id")))
            End If
        End If

        If Page.IsPostBack = True Then
            Exit Sub
        End If

        '开始绑定数据
        If Request.QueryString("Date") <> "" Then
            BIngPage_Mon(Request.QueryString("Date"))
        Else
            ' With no Date in the query, the current moment is used, so the page opens on the
            ' current month.
            BIngPage_Mon(CStr(Now))
        End If

        Dim UserInfo As New GARRAVEX.KQSystem.UserInfo
        ' Exit Sub leaves HyperLink5 visible and pointed at XUID=0; every other user falls through
        ' to the line that hides it.
        If UserInfo.HasQuanXian_Uid(0) Then
            HyperLink5.NavigateUrl = "TimeInfo_Info.aspx?XUID=0"
            HyperLink5.Target = "_self"

            Exit Sub
        End If
        HyperLink5.Visible = False

    End Sub
    ''' <summary>
    ''' Keeps the shown date in the hidden DateInput, which the month buttons and the edit and
    ''' delete links read on later requests; CDate throws if Mon cannot be parsed.
    ''' </summary>
    Public Sub BIngPage_Mon(ByVal Mon As String)

        DateInput.Value = Mon
        DateInput.Attributes.CssStyle.Add("display", "none")

        Dim CDate1 As DateTime = CDate(Mon)

        ' For example, "2024-03-15" makes the label read "3月".
        MonLabel.Text = CDate1.Month.ToString & "月"

        Dim WorkTimeInfo As New GARRAVEX.KQSystem.WorkTimeInfo
        Dim dt1 As DataTable
        dt1 = WorkTimeInfo.WorkTimeInfoGetForGetPlanNoList(CInt(Request.QueryString("XUID")), CDate1)

        ' The row is only remembered inside the loop and removed afterwards, because removing a
        ' row while enumerating dt1.Rows would break the For Each; if several rows have a null
        ' PlanNo, only the last one found is removed.
        Dim dr_None As DataRow = Nothing
        For Each dr As DataRow In dt1.Rows
            If IsDBNull(dr("PlanNo")) Then
                dr_None = dr
            End If
        Next
        If dr_None IsNot Nothing Then


            dt1.Rows.Remove(dr_None)

        End If

        DataList2.DataSource = dt1
        DataList2.DataBind()


        LinkButton1.Text = "上月"
        LinkButton2.Text = "下月"
        LinkButton3.Text = "本月"
        ' The add link always carries today's date, whatever month is shown.
        HyperLink2.NavigateUrl = "TimeInfo_Add.aspx?XUID=" _
                                & Request.QueryString("XUID") _
                               & "&Date=" & Now.ToShortDateString & "&type=Add"

    End Sub

    ''' <summary>
    ''' AddMonths clamps the day to the target month's length: 31 March 2024 becomes 29 February
    ''' 2024. XUID and Type are carried over into the redirect.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Dim CDate1 As Date = CDate(DateInput.Value)
        CDate1 = CDate1.AddMonths(-1)
        Response.Redirect("TimeInfo_Info.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & CDate1.ToShortDateString & "&Type=" & Request.QueryString("Type"))

    End Sub
    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Dim CDate1 As Date = CDate(DateInput.Value)
        CDate1 = CDate1.AddMonths(1)
        Response.Redirect("TimeInfo_Info.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & CDate1.ToShortDateString & "&Type=" & Request.QueryString("Type"))
    End Sub
    Protected Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Dim CDate1 As Date = Now
        Response.Redirect("TimeInfo_Info.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & CDate1.ToShortDateString & "&Type=" & Request.QueryString("Type"))

    End Sub
    ''' <summary>
    ''' Formats a date string as short date plus short time in the current culture; throws on
    ''' unparseable text.
    ''' </summary>
    Public Function CTime(ByVal DateT As String) As String
        Dim Date1 As Date = CDate(DateT)
        Return Date1.ToShortDateString & " " & Date1.ToShortTimeString
    End Function


    Public Function DateString(ByVal myDate As Date) As String
        Return myDate.ToShortDateString
    End Function


    ''' <summary>
    ''' Passing DateInput.Value lets the edit page return to the month being viewed.
    ''' </summary>
    Public Function GetTimeEditLink(ByVal Id As Long) As String
        Return "<a href='TimeInfo_Add.aspx?XUID=" & Request.QueryString("XUID") & "&Type=Edit&Id=" & CStr(Id) & "&Date=" & DateInput.Value & "'>[编辑]</a>"

    End Function

    ''' <summary>
    ''' The href is single-quoted, and UrlEncode leaves apostrophes alone, so they are replaced with
    ''' %27; appending "" turns a missing Type into an empty string.
    ''' </summary>
    Public Function GetTimeDellLink(ByVal Id As Long) As String
        Return "<a href='TimeInfo_Info.aspx?XUID=" & _
                Request.QueryString("XUID") _
                & "&EditType=DellTime&Id=" _
                & CStr(Id) & "&Date=" & DateInput.Value _
                & "&Type=" & Server.UrlEncode(Request.QueryString("Type") & "").Replace("'", "%27") _
                & "'>[删除]</a>"
    End Function

    ''' <summary>
    ''' Returns 1900-1-1 for Nothing, DBNull, empty text or text that CDate cannot parse, so callers
    ''' never get an exception.
    ''' </summary>
    Public Function GetRowDateTime(ByVal Row As Object) As DateTime
        If Row Is Nothing Then
            Return CDate("1900-1-1")
        Else
            If IsDBNull(Row) Then
                Return CDate("1900-1-1")

            ElseIf Row.ToString = "" Then
                Return CDate("1900-1-1")
            Else
                Try
                    Return CDate(Row.ToString)
                Catch ex As Exception
                    Return CDate("1900-1-1")
                End Try
            End If
        End If
    End Function

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        GoBack()
    End Sub

    ''' <summary>
    ''' Response.Redirect(url) ends the response, so each redirect below stops execution; that is
    ''' why the null check can be followed directly by dt.Rows.Count.
    ''' </summary>
    Public Sub GoBack()
        If Request.QueryString("XUID") = "0" Or Request.QueryString("XUID") = "" Then
            Response.Redirect("ViewAll.aspx?XUID=0")
        Else


            Dim UserFunc As New GARRAVEX.UserConn.UserFunction
            Dim dt As DataTable = CType(UserFunc, GARRAVEX.UserConn.UserConn).GetUser(CInt(Request.QueryString("XUID")))

            If dt Is Nothing Then
                Response.Redirect("ViewAll.aspx?XUID=0")
            End If
            If dt.Rows.Count = 0 Then
                Response.Redirect("ViewAll.aspx?XUID=0")
            End If

            ' A user with IsMember equal to 1 goes to the group view; any other value goes to the
            ' person view.
            If dt.Rows(0).Item("IsMember") = 1 Then
                Response.Redirect("ViewGroup.aspx?XUID=" & Request.QueryString("XUID"))
            End If
            Response.Redirect("ViewPerson.aspx?XUID=" & Request.QueryString("XUID"))

        End If

    End Sub

End Class
