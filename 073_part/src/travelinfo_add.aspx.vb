Imports Microsoft.VisualBasic
Imports GARRAVEX
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class QKSystem_TravelInfo_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Works in two phases keyed on whether the grid has rows. If it is empty, the entered range is
    ''' split into one row per calendar day and bound for hour entry. If it already has rows, each
    ''' row is saved and the page returns to the leave list.
    ''' </summary>
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        If DataGrid1.Items.Count = 0 Then
            Dim dt As DataTable = BindUserDt()
            ' The date and time boxes are joined with a space and parsed with CDate, so both must
            ' parse under the server's culture.
            Dim ed As Date = CDate(Me.EndDate.Value & " " & Me.EndTime.Value)
            Dim sd As Date = CDate(Me.StartDate.Value & " " & Me.StartTime.Value)
            ' Only the date parts are subtracted, so times do not count. Start on the 3rd at 18:00
            ' and end on the 5th at 09:00 give 2, and the loop runs for 0, 1 and 2, making three
            ' rows.
            Dim doffset As Short = CShort((ed.Date - sd.Date).Days)  '出差天数
            Dim sd1 As Date = CDate(sd.ToShortDateString)  '开始日期
            For num As Short = 0 To doffset
                Dim s As Date  '时间段
                Dim en As Date
                ' Only the first day keeps the entered start time; every later day starts at
                ' midnight.
                If num = 0 Then
                    Dim d As Date = sd1.AddDays(num)
                    s = CDate(d.ToShortDateString & " " & sd.ToShortTimeString)
                Else
                    Dim d As Date = sd1.AddDays(num)
                    s = CDate(d.ToShortDateString & " " & "0:00")
                End If

                ' Only the last day ends at the entered end time; earlier days end at 23:59:59.
                ' For the example above the rows are (18:00~23:59), (0:00~23:59) and (0:00~09:00).
                ' If both fall on the same day, num is both 0 and doffset, so the single row spans
                ' exactly the entered times.
                If num = doffset Then
                    Dim d As Date = sd1.AddDays(num)
                    en = CDate(d.ToShortDateString & " " & ed.ToShortTimeString)
                Else
                    Dim d As Date = sd1.AddDays(num)
                    en = CDate(d.ToShortDateString & " " & "23:59:59")
                End If

                ' StartTime and EndTime reach hidden fields through DataGrid1_ItemDataBound. Whour
                ' starts at 0 for the user to fill in.
                Dim dr As DataRow = dt.NewRow
                dr("WorkDate") = s.ToShortDateString  '"WorkDate"
                dr("Week") = WeekDayOfCN(s) '"Week"
                dr("WorkTime") = "(" & s.ToShortTimeString & "~" & en.ToShortTimeString & ")"
                dr("StartTime") = s
                dr("EndTime") = en
                dr("Whour") = 0
                dt.Rows.Add(dr)
            Next num

            Me.DataGrid1.DataSource = dt
            Me.DataGrid1.DataBind()
        Else
            ' The Type query value chooses between creating a new plan and replacing an existing
            ' one.
            Dim TravelTp As String = Request.QueryString("Type")
            Dim Id As Integer
            If TravelTp = "Add" Then
                Id = 0
            ElseIf TravelTp = "Edit" Then
                ' For Edit, every record under this plan number is deleted first, so the rows
                ' saved below replace the old set rather than adding to it.
                Id = CInt(Request.QueryString("Id"))
                Dim DelTravel As New KQSystem.TravelInfo
                DelTravel.TravelInfoDeleteForPlanNo(Id)
            End If

            Dim di As DataGridItem
            Dim ds As DataTable
            For Each di In DataGrid1.Items
                ' Only Item and AlternatingItem rows are saved, which skips any header or footer
                ' items.
                If (di.ItemType = ListItemType.Item Or di.ItemType = ListItemType.AlternatingItem) And Not (di.ItemType = ListItemType.EditItem) Then
                    Dim objTravel As New KQSystem.TravelInfo
                    Dim WorkHour As HtmlInputText = CType(di.FindControl("WorkHour"), HtmlInputText)
                    Dim STime As HtmlInputHidden = CType(di.FindControl("STime"), HtmlInputHidden)
                    Dim ETime As HtmlInputHidden = CType(di.FindControl("ETime"), HtmlInputHidden)

                    objTravel.DbTravelInfo.Subject = Me.WName.Value
                    ' The checkbox is stored inverted: checked saves 0 and unchecked saves 1.
                    ' Page_Load reads 0 back as checked.
                    If Me.CheckBox2.Checked = True Then
                        objTravel.DbTravelInfo.IsCheck = 0
                    Else
                        objTravel.DbTravelInfo.IsCheck = 1
                    End If
                    If Me.CheckBox1.Checked = True Then
                        objTravel.DbTravelInfo.RestDays = 0
                    Else
                        objTravel.DbTravelInfo.RestDays = 1
                    End If
                    ' Times come from the hidden fields filled at binding, not from the date
                    ' boxes. Changing the dates without regenerating the grid therefore saves the
                    ' old split.
                    objTravel.DbTravelInfo.EndTime = CDate(ETime.Value)
                    ' A blank or non-numeric hour entry is saved as 0 instead of stopping the
                    ' save.
                    Try
                        objTravel.DbTravelInfo.Whour = Convert.ToSingle(WorkHour.Value)
                    Catch ex As Exception
                        objTravel.DbTravelInfo.Whour = 0
                    End Try

                    objTravel.DbTravelInfo.StartTime = CDate(STime.Value)
                    objTravel.DbTravelInfo.UID = CInt(Request.QueryString("XUID"))
                    ' For Add, the first row goes in with plan number 0. The PlanNo returned by
                    ' that insert then becomes Id, so every later row is filed under the same
                    ' plan.
                    objTravel.DbTravelInfo.PlanNo = Id
                    ds = objTravel.TravelInfoAdd(objTravel.DbTravelInfo.StartTime, objTravel.DbTravelInfo.EndTime)

                    If Id = 0 Then
                        Id = CInt(ds.Rows(0)("PlanNo"))
                    End If
                End If
            Next
            ' Returns to the list with the same user and date and a Travel type.
            Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "&Type=Travel")
        End If
    End Sub

    ''' <summary>
    ''' DayOfWeek counts from Sunday as 0, so Sunday selects the first entry. The chosen character
    ''' is prefixed to form the weekday label.
    ''' </summary>
    Public Function WeekDayOfCN(ByVal dt As Date) As String
        Dim w() As String = {"日", "一", "二", "三", "四", "五", "六"}
        Return "星期" & w(CInt(dt.DayOfWeek))
    End Function

    ''' <summary>
    ''' This empty schema is shared by both row generators and the edit loader. Its column names
    ''' must match what DataGrid1_ItemDataBound reads.
    ''' </summary>
    Public Function BindUserDt() As DataTable
        Dim dt As DataTable = New DataTable("MyDataTable")
        Dim WorkDate As DataColumn = New DataColumn("WorkDate", Type.GetType("System.String"), "", MappingType.Element)
        Dim Week As DataColumn = New DataColumn("Week", Type.GetType("System.String"), "", MappingType.Element)
        Dim WorkTime As DataColumn = New DataColumn("WorkTime", Type.GetType("System.String"), "", MappingType.Element)
        Dim StartTime As DataColumn = New DataColumn("StartTime", Type.GetType("System.DateTime"), "", MappingType.Element)
        Dim EndTime As DataColumn = New DataColumn("EndTime", Type.GetType("System.DateTime"), "", MappingType.Element)
        Dim Whour As DataColumn = New DataColumn("Whour", Type.GetType("System.Single"), "", MappingType.Element)

        dt.Columns.Add(WorkDate)
        dt.Columns.Add(Week)
        dt.Columns.Add(WorkTime)
        dt.Columns.Add(StartTime)
        dt.Columns.Add(EndTime)
        dt.Columns.Add(Whour)

        Return dt
    End Function

    ''' <summary>
    ''' Leaves without saving, using the same return address as a completed save.
    ''' </summary>
    Protected Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "&Type=Travel")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Fields are filled only on the first request, so postbacks keep what the user typed.
        If Page.IsPostBack Then
        Else
            Dim UserFunc As New UserConn.UserFunction
            ' An XUID of "0" shows an all-staff label instead of looking up a name.
            If Request.QueryString("XUID") <> "0" Then
                Me.UserName.Value = UserFunc.CTo_CName(CInt(Request.QueryString("XUID")))
            Else
                Me.UserName.Value = "全体员工"
            End If
            Dim TravelTp As String = Request.QueryString("Type")
            ' For Add, both dates are preset to the Date query value. The grid stays empty, so the
            ' first Button1 click generates the day rows.
            If TravelTp = "Add" Then
                Me.StartDate.Value = Request.QueryString("Date")
                Me.EndDate.Value = Request.QueryString("Date")
            ElseIf TravelTp = "Edit" Then
                Dim ObjTravel As New KQSystem.TravelInfo
                ' Subject, start and flags are read from the first returned row and the end from
                ' the last, so the range shown depends on the order of the returned rows.
                Dim dt As DataTable = ObjTravel.TravelInfoGetForPlanNo(CLng(Request.QueryString("Id")))
                Me.WName.Value = dt.Rows(0)("Subject").ToString
                Me.StartDate.Value = CDate(dt.Rows(0)("StartTime")).ToShortDateString
                Me.StartTime.Value = CDate(dt.Rows(0)("StartTime")).ToShortTimeString
                Me.EndDate.Value = CDate(dt.Rows(dt.Rows.Count - 1)("EndTime")).ToShortDateString
                Me.EndTime.Value = CDate(dt.Rows(dt.Rows.Count - 1)("EndTime")).ToShortTimeString
                ' A stored 0 checks the box, mirroring how Button1 saves the flags.
                If dt.Rows(0)("RestDays") = "0" Then
                    Me.CheckBox1.Checked = True
                Else
                    Me.CheckBox1.Checked = False
                End If
                If dt.Rows(0)("IsCheck") = "0" Then
                    Me.CheckBox2.Checked = True
                Else
                    Me.CheckBox2.Checked = False
                End If
                ' The grid is rebuilt from the saved rows with their hours. Because it now has
                ' rows, a Button1 click saves directly.
                Dim TravelDt As DataTable = BindUserDt()
                For Each dr1 As DataRow In dt.Rows
                    Dim dr As DataRow = TravelDt.NewRow
                    dr("WorkDate") = CDate(dr1("StartTime")).ToShortDateString  '"WorkDate"
                    dr("Week") = WeekDayOfCN(CDate(dr1("StartTime"))) '"Week"
                    dr("WorkTime") = "(" & CDate(dr1("StartTime")).ToShortTimeString & "~" & CDate(dr1("EndTime")).ToShortTimeString & ")"
                    dr("StartTime") = CDate(dr1("StartTime"))
                    dr("EndTime") = CDate(dr1("EndTime"))
                    dr("Whour") = Convert.ToSingle(dr1("Whour"))
                    TravelDt.Rows.Add(dr)
                Next
                Me.DataGrid1.DataSource = TravelDt
                Me.DataGrid1.DataBind()
            End If

        End If

    End Sub

    Protected Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        ' Hidden fields carry each row's exact start and end across the postback, where Button1
        ' reads them back with CDate.
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) And Not (e.Item.ItemType = ListItemType.EditItem) Then
            Dim STime As HtmlInputHidden = CType(e.Item.FindControl("STime"), HtmlInputHidden)
            ' CStr formats the date in the current culture, so saving needs the same culture to
            ' parse it.
            STime.Value = CStr(e.Item.DataItem("StartTime"))

            Dim ETime As HtmlInputHidden = CType(e.Item.FindControl("ETime"), HtmlInputHidden)
            ETime.Value = CStr(e.Item.DataItem("EndTime"))

            Dim WorkHour As HtmlInputText = CType(e.Item.FindControl("WorkHour"), HtmlInputText)
            ' Hours are shown with one decimal, for example 7.5 as "7.5" and 8 as "8.0".
            WorkHour.Value = Convert.ToSingle(e.Item.DataItem("Whour")).ToString("f1")
        End If
    End Sub

    ''' <summary>
    ''' Regenerates the day rows from the current dates and discards any hours already typed. This
    ''' lets the user redo the split after changing dates, using the same steps as Button1's first
    ''' phase.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Dim dt As DataTable = BindUserDt()
        Dim ed As Date = CDate(Me.EndDate.Value & " " & Me.EndTime.Value)
        Dim sd As Date = CDate(Me.StartDate.Value & " " & Me.StartTime.Value)
        ' If the end date is before the start date this is negative, so the loop never runs and
        ' the grid binds empty.
        Dim doffset As Short = CShort((ed.Date - sd.Date).Days)  '出差天数
        Dim sd1 As Date = CDate(sd.ToShortDateString)  '开始日期
        ' Short allows up to 32767 days; a longer span overflows in CShort.
        For num As Short = 0 To doffset
            Dim s As Date  '时间段
            Dim en As Date
            If num = 0 Then
                Dim d As Date = sd1.AddDays(num)
                s = CDate(d.ToShortDateString & " " & sd.ToShortTimeString)
            Else
                Dim d As Date = sd1.AddDays(num)
                s = CDate(d.ToShortDateString & " " & "0:00")
            End If

            If num = doffset Then
                Dim d As Date = sd1.AddDays(num)
                en = CDate(d.ToShortDateString & " " & ed.ToShortTimeString)
            Else
                Dim d As Date = sd1.AddDays(num)
                en = CDate(d.ToShortDateString & " " & "23:59:59")
            End If

            Dim dr As DataRow = dt.NewRow
            dr("WorkDate") = s.ToShortDateString  '"WorkDate"
            dr("Week") = WeekDayOfCN(s)  '"Week"
            dr("WorkTime") = "(" & s.ToShortTimeString & "~" & en.ToShortTimeString & ")"
            dr("StartTime") = s
            dr("EndTime") = en
            dr("Whour") = 0
            dt.Rows.Add(dr)
        Next num

        ' Rebinding fires DataGrid1_ItemDataBound for each row, which fills the hidden times and
        ' the zero hour values.
        Me.DataGrid1.DataSource = dt
        Me.DataGrid1.DataBind()
    End Sub
End Class
