Imports System.Web
Imports GARRAVEX.KQSystem
Imports GARRAVEX.UserConn


''' <summary>
''' Shows one person's attendance for a single day and lets the viewer step between days. Page_Load
''' first runs CheckGoBack, which redirects away when XUID is "0", empty, unknown or belongs to a
''' user with IsMember = 1. Otherwise it calls BingData with the DateTime query date, or with
''' today's date. BingData reads the day's record through DataInfo and turns up to four shift
''' periods of its first row into grid rows. It also wires two popup buttons and appends
''' administrator notes from UpdateInfo. The previous, next and today links redirect back to this
''' page with a new date and the same XUID, so each move runs through Page_Load again.
''' </summary>
Public Class QKSystem_DateInfo_Edit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CheckGoBack()
        ' A missing DateTime value compares equal to "" in VB, so the page falls back to the
        ' current date.
        If Request.QueryString("DateTime") <> "" Then
            Dim Old As Date
            Old = CDate(Request.QueryString("DateTime"))
            BingData(Old)
        Else
            BingData(Now)
        End If
    End Sub

    Public Sub BingData(ByVal MyDate As Date)
        ' DateInput keeps the shown date so the previous and next handlers can read it back on
        ' postback.
        Me.DateInput.Value = MyDate.ToShortDateString
        '加载数据
        Dim tmpBll As New DataInfo
        Dim _StartDate As Date
        Dim _EndDate As Date
        Dim TmpDt As DataTable
        ' The same date is passed as both bounds, so the query asks for this one day.
        _StartDate = MyDate
        _EndDate = MyDate
        Dim Uconn As New UserConn
        TmpDt = tmpBll.DataInfoFormUid(Request.QueryString("XUID"), _StartDate, _EndDate)
        ' When the first query returns no rows, DataInfoGetType is called with the date cut to
        ' midnight by ToShortDateString, and the day is read again. If the second read is still
        ' empty, binding stops with the grid unfilled.
        If TmpDt Is Nothing Then Exit Sub
        '1.有粗心点击到当天没有数据的时候增加新的一行数据
        If TmpDt.Rows.Count = 0 Then
            '1.插入没有数据的一行
            Dim tmpInfo As New DataInfo
            tmpInfo.DataInfoGetType(Request.QueryString("XUID"), CDate(_StartDate.ToShortDateString))
            TmpDt = tmpBll.DataInfoFormUid(Request.QueryString("XUID"), _StartDate, _EndDate)
        End If
        If TmpDt Is Nothing Then Exit Sub
        If TmpDt.Rows.Count = 0 Then Exit Sub
        '2.绑定
        Dim GridDt As DataTable
        GridDt = BindUserDt()
        '3.绑定首行
        Dim TmpStr As String
        ' Only the first row is used. An empty WHour is shown as "?".
        TmpStr = TmpDt.Rows(0)("WHour").ToString
        If TmpStr = "" Then TmpStr = "?"
        Me.Hour.Text = " 当日工时" & TmpStr & "小时"
        ' Part on the first row limits how many of the four periods become grid rows. Part = 2
        ' gives rows for periods 1 and 2 only, and Part = 0 gives none. Column names are built by
        ' suffixing i, for example CheckInTime2 and StartTime2.
        For i As Integer = 1 To 4
            If i <= CInt(TmpDt.Rows(0)("Part")) Then
                Dim tmpTime As String
                Dim tmpCheckIn As String = ""
                Dim tmpCheckOut As String = ""
                Dim tmpDes As String = String.Empty
                '上班
                tmpTime = GetRowStr(TmpDt.Rows(0)("CheckInTime" + i.ToString))
                If tmpTime <> "" Then '上班
                    ' A check-in strictly after StartTime counts as late, and an equal time counts
                    ' as on time. GetRowDateTime turns an empty StartTime into 1900-1-1, so any
                    ' real check-in against it counts as late.
                    If GetRowDateTime(TmpDt.Rows(0)("CheckInTime" + i.ToString)).CompareTo(GetRowDateTime(TmpDt.Rows(0)("StartTime" + i.ToString))) > 0 Then
                        tmpDes = tmpDes + "迟到"
                    Else
                        tmpDes = tmpDes + "准点"
                    End If
                    tmpCheckIn = tmpCheckIn + GetRowDateTime(TmpDt.Rows(0)("CheckInTime" + i.ToString)).ToShortTimeString
                Else
                    tmpDes = tmpDes + "未打卡"
                End If
                '下班
                tmpTime = GetRowStr(TmpDt.Rows(0)("CheckOutTime" + i.ToString))
                If tmpTime <> "" Then '下班
                    ' A check-out strictly before EndTime counts as leaving early. Des joins the
                    ' two parts with a comma, for example "迟到,准点" or "未打卡,未打卡".
                    If GetRowDateTime(TmpDt.Rows(0)("CheckOutTime" + i.ToString)).CompareTo(GetRowDateTime(TmpDt.Rows(0)("EndTime" + i.ToString))) < 0 Then
                        tmpDes = tmpDes + ",早退"
                    Else
                        tmpDes = tmpDes + ",准点"
                    End If
                    tmpCheckOut = tmpCheckOut + GetRowDateTime(TmpDt.Rows(0)("CheckOutTime" + i.ToString)).ToShortTimeString
                Else
                    tmpDes = tmpDes + ",未打卡"
                End If
                '绑定数值
                Dim tmpDr As DataRow
                tmpDr = GridDt.NewRow
                tmpDr("Id") = TmpDt.Rows(0)("Id")
                ' TimeName holds the period number 1–4 in a string column.
                tmpDr("TimeName") = i
                tmpDr("CheckIn") = tmpCheckIn
                tmpDr("CheckOut") = tmpCheckOut
                tmpDr("Des") = tmpDes
                GridDt.Rows.Add(tmpDr)
            End If
        Next
        Me.DataGrid1.DataSource = GridDt
        Me.DataGrid1.DataBind()
        ' Button3 opens EditHour for this record's Id and the shown date. Button4 opens OutInfo
        ' with the URL-encoded XUID.
        Me.Button3.Attributes.Add("Onclick", "fGhzw('EditHour.aspx?Id=" & TmpDt.Rows(0)("Id") & "&Date=" & MyDate.ToShortDateString & "',290,300);")
        Me.Button4.Attributes.Add("Onclick", "fGhzw('OutInfo.aspx?Uid=" + HttpUtility.UrlEncode(Request.QueryString("XUID")) + "',320,280)")

        '加载管理提示
        Dim TmpInfobll As New UpdateInfo
        Dim RTable As DataTable
        ' With no notes, Des is left unchanged and the method ends. Each note's HHMM, JiaName and
        ' Description are HTML-encoded, joined by full-width commas, and put one per line inside
        ' the indented div.
        RTable = TmpInfobll.UpDateInfoGet(Request.QueryString("XUID"), MyDate)
        If RTable.Rows.Count = 0 Then Exit Sub
        Des.Text = "<b>管理员提示:</b><br><div style='margin-left:20px;'>"
        For Each Dr As DataRow In RTable.Rows
            Des.Text = Des.Text + HttpUtility.HtmlEncode(Dr.Item("HHMM").ToString) + "，"
            Des.Text = Des.Text + HttpUtility.HtmlEncode(Dr.Item("JiaName").ToString) + "，"
            Des.Text = Des.Text + HttpUtility.HtmlEncode(Dr.Item("Description").ToString) + "<br />"
        Next
        Des.Text = Des.Text + "</div>"


    End Sub

    '将标准小时转换成时间打印
    Public Function GetIntOrOutStr(ByVal i As Integer) As String
        ' Two-digit codes from 11 to 42 combine the period (tens digit) with check-in (1) or
        ' check-out (2). For example, 32 is the third period's check-out. Any code not listed
        ' returns "".
        Select Case i
            Case 11 '第一时段上班
                Return "第一时段上班"
            Case 12 '第一时段下班
                Return "第一时段下班"

            Case 21 '第二时段上班
                Return "第二时段上班"
            Case 22 '第二时段下班
                Return "第二时段下班"

            Case 31 '第三时段上班
                Return "第三时段上班"
            Case 32 '第三时段下班
                Return "第三时段下班"

            Case 41 '第四时段上班
                Return "第四时段上班"
            Case 42 '第四时段下班
                Return "第四时段下班"

            Case 3 '修正当天工作小时
                Return "修正当天工作小时"
            Case 4 '加班
                Return "加班"
            Case 51 '调班加班
                Return "调班加班"
            Case 52 '调班补休
                Return "调班补休"

            Case 200 '休假（补休）
                Return "休假（补休）"
            Case 201 '公假
                Return "公假"
            Case 202 '工伤假
                Return "工伤假"
            Case 203 '事假
                Return "事假"
            Case 204 '有薪病假
                Return "有薪病假"
            Case 205 '长病假
                Return "长病假"

            Case 220 '婚嫁
                Return "婚嫁"
            Case 221 '探亲假
                Return "探亲假"
            Case 222 '丧假
                Return "丧假"
            Case 223 '产假
                Return "产假"
            Case 224 '计划生育假
                Return "计划生育假"
            Case 225 '佳节假
                Return "佳节假"
            Case Else
                Return ""
        End Select
    End Function

    '返回绑定小时的dt
    Public Function BindUserDt() As DataTable
        ' Builds the empty five-column string table that BingData fills with one row per shown
        ' period. The columns are added in the order Id, TimeName, CheckOut, CheckIn, Des.
        Dim table As DataTable
        table = New DataTable("MyDataTable")
        Dim column As DataColumn
        'Create ID column.
        column = New DataColumn("Id", _
        System.Type.GetType("System.String"), _
        "", _
        MappingType.Element)
        'Create TimeName column.
        Dim columnName As DataColumn
        columnName = New DataColumn("TimeName", _
        System.Type.GetType("System.String"), _
        "", _
        MappingType.Element)

        Dim columnCheckOut As DataColumn
        columnCheckOut = New DataColumn("CheckOut", _
        System.Type.GetType("System.String"), _
        "", _
        MappingType.Element)

        Dim columnCheckIn As DataColumn
        columnCheckIn = New DataColumn("CheckIn", _
        System.Type.GetType("System.String"), _
        "", _
        MappingType.Element)

        Dim columnDes As DataColumn
        columnDes = New DataColumn("Des", _
        System.Type.GetType("System.String"), _
        "", _
        MappingType.Element)


        table.Columns.Add(column)
        table.Columns.Add(columnName)
        table.Columns.Add(columnCheckOut)
        table.Columns.Add(columnCheckIn)
        table.Columns.Add(columnDes)
        Return table
    End Function

    ''' <summary>
    ''' Returns "" for Nothing or DBNull, so callers can test for a missing punch with &lt;&gt; "".
    ''' </summary>
    Public Function GetRowStr(ByVal Row As Object) As String
        If Row Is Nothing Then Return ""
        If IsDBNull(Row) Then Return ""
        Return CStr(Row)
    End Function

    ''' <summary>
    ''' Missing, empty or unparsable values all become 1900-1-1, so callers can compare dates
    ''' without an exception.
    ''' </summary>
    Public Function GetRowDateTime(ByVal Row As Object) As DateTime
        If Row Is Nothing Then Return CDate("1900-1-1")
        If IsDBNull(Row) Then Return CDate("1900-1-1")
        If Row.ToString = "" Then Return CDate("1900-1-1")
        Try
            Return CDate(Row.ToString)
        Catch ex As Exception
            Return CDate("1900-1-1")
        End Try
    End Function

    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Dim old As Date
        ' Steps back one day from the date held in DateInput. It then reloads the page with the
        ' same XUID, so the user checks in Page_Load run again.
        old = CDate(Me.DateInput.Value).AddDays(-1)
        Response.Redirect("DateInfo_Edit.aspx?DateTime=" + old.ToShortDateString + "&XUID=" + Request.QueryString("XUID"))
    End Sub

    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Dim old As Date
        ' Steps forward one day from the date held in DateInput.
        old = CDate(Me.DateInput.Value).AddDays(1)
        Response.Redirect("DateInfo_Edit.aspx?DateTime=" + old.ToShortDateString + "&XUID=" + Request.QueryString("XUID"))
    End Sub

    Protected Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Dim old As Date
        ' Returns to the current date.
        old = Now
        Response.Redirect("DateInfo_Edit.aspx?DateTime=" + old.ToShortDateString + "&XUID=" + Request.QueryString("XUID"))
    End Sub

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        ' The back button goes to whichever view page suits this XUID.
        GoBack()
        '返回
    End Sub

    '返回
    Public Sub GoBack()
        ' Response.Redirect ends the request by default, so the first matching redirect wins. XUID
        ' "0" or empty, or an unknown user, goes to ViewAll. A user with IsMember = 1 goes to
        ' ViewGroup, and any other user goes to ViewPerson.
        If Request.QueryString("XUID") = "0" Or Request.QueryString("XUID") = "" Then
            Response.Redirect("ViewAll.aspx?XUID=0")
            Exit Sub
        End If
        Dim UserInfo As New UserFunction, tmpDt As DataTable
        ' CInt throws when XUID is not numeric.
        tmpDt = UserInfo.GetUser(CInt(Request.QueryString("XUID")))
        If tmpDt Is Nothing Then
            Response.Redirect("ViewAll.aspx?XUID=0")
        End If
        If tmpDt.Rows.Count = 0 Then
            Response.Redirect("ViewAll.aspx?XUID=0")
        End If
        If tmpDt.Rows(0)("IsMember") = 1 Then
            Response.Redirect("ViewGroup.aspx?XUID=" + Request.QueryString("XUID"))
        End If
        Response.Redirect("ViewPerson.aspx?XUID=" + Request.QueryString("XUID"))
    End Sub

    Public Sub CheckGoBack()
        ' Runs the same checks as GoBack without its final ViewPerson redirect. A known non-member
        ' falls through, so Page_Load goes on to bind the day.
        If Request.QueryString("XUID") = "0" Or Request.QueryString("XUID") = "" Then
            Response.Redirect("ViewAll.aspx?XUID=0")
            Exit Sub
        End If
        Dim UserInfo As New UserFunction, tmpDt As DataTable
        tmpDt = UserInfo.GetUser(CInt(Request.QueryString("XUID")))
        If tmpDt Is Nothing Then
            Response.Redirect("ViewAll.aspx?XUID=0")
        End If
        If tmpDt.Rows.Count = 0 Then
            Response.Redirect("ViewAll.aspx?XUID=0")
        End If
        If tmpDt.Rows(0)("IsMember") = 1 Then
            Response.Redirect("ViewGroup.aspx?XUID=" + Request.QueryString("XUID"))
        End If
    End Sub


End Class
