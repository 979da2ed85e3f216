Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class QKSystem_LeaveInfo_addDay
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Button1 has two jobs. When the grid is empty it splits the chosen period into one row per
    ''' calendar day and shows the rows. When the grid already has rows it saves each row, then
    ''' redirects.
    ''' </summary>
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        If DataGrid1.Items.Count = 0 Then
            Dim dt As DataTable
            dt = BindUserDt()
            Dim S_Date As Date
            Dim E_Date As Date
            E_Date = EndDate.Value & " " & EndTime.Value
            S_Date = StartDate.Value & " " & StartTime.Value
            Dim DiffDay As Int16
            ' Only the date parts are subtracted, so the times are ignored. For a start of 3/1
            ' 14:00 and an end of 3/3 10:00, DiffDay is 2 and the loop below makes 3 rows. If the
            ' end date is before the start date, DiffDay is negative, the loop makes no rows and
            ' the grid binds empty.
            DiffDay = (E_Date.Date - S_Date.Date).Days
            Dim T_Date As DateTime
            ' Converting the date to a short date string and back drops the time, so T_Date is the
            ' start day at midnight. Each row's day is found by adding i to it.
            T_Date = S_Date.ToShortDateString()
            Dim i As Int16
            Dim E_DateTime, S_DateTime As DateTime
            For i = 0 To DiffDay
                If i = 0 Then
                    ' Only the first day keeps the real start time. Every later day starts at
                    ' 0:00.
                    S_DateTime = T_Date.AddDays(i).ToShortDateString & " " & S_Date.ToShortTimeString
                Else
                    S_DateTime = T_Date.AddDays(i).ToShortDateString & " 0:00"
                End If
                ' Only the last day keeps the real end time. Earlier days end at 23:59:59. The
                ' example above gives 3/1 14:00–23:59:59, 3/2 0:00–23:59:59 and 3/3 0:00–10:00.
                ' When both dates are the same, DiffDay is 0 and the single row uses both real
                ' times.
                If i = DiffDay Then
                    E_DateTime = T_Date.AddDays(i).ToShortDateString & " " & E_Date.ToShortTimeString
                Else
                    E_DateTime = T_Date.AddDays(i).ToShortDateString & " 23:59:59"
                End If
                Dim dr As DataRow
                dr = dt.NewRow
                dr("WorkDate") = S_DateTime.ToShortDateString
                dr("Week") = WeekDayOfCN(S_DateTime)
                dr("WorkTime") = "(" & S_DateTime.ToShortTimeString & "~" & E_DateTime.ToShortTimeString & ")"
                dr("StartTime") = S_DateTime
                dr("EndTime") = E_DateTime
                ' Hours start at 0. The user types them into each row's WorkHour box before
                ' clicking again to save.
                dr("Whour") = 0
                dt.Rows.Add(dr)
            Next
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
        Else
            ' PlanNo ties together every day row of one leave request. It is 0 for a new request
            ' until the first insert returns a number.
            Dim PlanNo As Integer
            Dim ZorX As String
            ZorX = Request.QueryString("Type")
            Select Case ZorX
                Case "Add"
                    PlanNo = 0
                Case "Edit"
                    PlanNo = CInt(Request.QueryString("Id"))
                    Dim LeaveInfo As New GARRAVEX.KQSystem.LeaveInfo
                    ' In Edit mode, the stored rows for this plan are deleted first. The whole
                    ' grid is then inserted again under the same PlanNo, so removed or changed
                    ' days do not stay behind.
                    LeaveInfo.LeaveInfoDeleteForPlanNO(PlanNo)
            End Select

            Dim MyItem As DataGridItem
            For Each MyItem In Me.DataGrid1.Items
                ' Only data rows are handled. Header, footer and separator rows have none of the
                ' STime, ETime or WorkHour controls.
                If ((MyItem.ItemType = ListItemType.Item) Or (MyItem.ItemType = ListItemType.AlternatingItem)) And (MyItem.ItemType <> ListItemType.EditItem) Then
                    Dim DbLeaveInfo As New GARRAVEX.KQSystem.LeaveInfo
                    Dim WorkHour As HtmlInputText
                    Dim StartTime As HtmlInputHidden
                    Dim EndTime As HtmlInputHidden
                    ' The start and end times come from hidden fields filled in
                    ' DataGrid1_ItemDataBound. The DataTable itself does not survive the postback.
                    WorkHour = MyItem.FindControl("WorkHour")
                    StartTime = MyItem.FindControl("STime")
                    EndTime = MyItem.FindControl("ETime")
                    DbLeaveInfo.DbLeaveInfo.WName = WName.Value
                    DbLeaveInfo.DbLeaveInfo.Category = CShort(Select1.Value)
                    DbLeaveInfo.DbLeaveInfo.EndTime = CDate(EndTime.Value)
                    Try
                        ' Hour text that is empty or not a number is stored as 0 instead of
                        ' stopping the save.
                        DbLeaveInfo.DbLeaveInfo.WHour = Convert.ToSingle(WorkHour.Value)
                    Catch ex As Exception
                        DbLeaveInfo.DbLeaveInfo.WHour = 0
                    End Try
                    DbLeaveInfo.DbLeaveInfo.StartTime = CDate(StartTime.Value)
                    DbLeaveInfo.DbLeaveInfo.UID = CInt(Request.QueryString("XUID"))
                    DbLeaveInfo.DbLeaveInfo.PlanNo = PlanNo
                    DbLeaveInfo.DbLeaveInfo.Category = CShort(Select1.Value)
                    Dim dt As DataTable
                    ' The PlanNo of the first insert is read from the returned table. It is reused
                    ' for every later row of the same request.
                    dt = DbLeaveInfo.LeaveInfoAdd(DbLeaveInfo.DbLeaveInfo.StartTime, DbLeaveInfo.DbLeaveInfo.EndTime)
                    If PlanNo = 0 Then
                        PlanNo = dt.Rows(0)("PlanNo")
                    End If
                End If
            Next
            ' The redirect passes XUID and Date back so the list page opens on the same employee
            ' and day.
            Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "&Type=Leave")
        End If
    End Sub

    ''' <summary>
    ''' Builds the Chinese weekday label by indexing on DayOfWeek, where Sunday is 0 and maps to 日.
    ''' Monday gives 星期一.
    ''' </summary>
    Function WeekDayOfCN(ByVal dt As Date) As String
        Dim WeekDictory() As String = {"日", "一", "二", "三", "四", "五", "六"}
        Return "星期" & WeekDictory(dt.DayOfWeek)
    End Function

    ''' <summary>
    ''' Builds the empty grid schema that the day splitting and Edit loading both fill. The column
    ''' names must match the names used in the row-filling code and in DataGrid1_ItemDataBound.
    ''' </summary>
    Function BindUserDt() As DataTable
        Dim dt As New DataTable("MyDataTable")
        Dim DayColumn As New DataColumn("WorkDate", Type.GetType("System.String"), "", MappingType.Element)
        Dim WeekColumn As New DataColumn("Week", Type.GetType("System.String"), "", MappingType.Element)
        Dim WorkTimeColumn As New DataColumn("WorkTime", Type.GetType("System.String"), "", MappingType.Element)
        Dim StartTimeColumn As New DataColumn("StartTime", Type.GetType("System.DateTime"), "", MappingType.Element)
        Dim EndTimeColumn As New DataColumn("EndTime", Type.GetType("System.DateTime"), "", MappingType.Element)
        Dim WHColumn As New DataColumn("Whour", Type.GetType("System.Single"), "", MappingType.Element)
        dt.Columns.Add(DayColumn)
        dt.Columns.Add(WeekColumn)
        dt.Columns.Add(WorkTimeColumn)
        dt.Columns.Add(StartTimeColumn)
        dt.Columns.Add(EndTimeColumn)
        dt.Columns.Add(WHColumn)
        BindUserDt = dt
    End Function

    ''' <summary>
    ''' Returns to the list page without saving anything.
    ''' </summary>
    Protected Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "&Type=Leave")
    End Sub

    '''<summary>
    '''Page_Load 事件处理程序。
    '''</summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Postbacks skip all loading, so the values the user typed into the form controls are
        ' kept.
        If Page.IsPostBack Then
        Else
            Dim UserFun As New GARRAVEX.UserConn.UserFunction

            ' An XUID of "0" shows the all-employees label instead of a single name lookup.
            If Request.QueryString("XUID") <> "0" Then
                UserName.Value = UserFun.CTo_CName(CInt(Request.QueryString("XUID")))
            Else
                UserName.Value = "全体员工"
            End If


            Dim MySqlConn As SqlClient.SqlConnection
            MySqlConn = UserFun.GetSqlDBconn
            Dim SL_KQGetJia As New ZaltaTro.ClTo_S.Cls_SL_KQGetJia
            ' The leave-type list comes from SL_KQGetJia with Category set to 200. JiaName is
            ' shown as the text, and the Jia value is later saved as Category through CShort.
            SL_KQGetJia.Category = 200
            Dim dt As DataTable
            dt = SL_KQGetJia.SL_KQGetJia(MySqlConn)
            ' The connection is closed as soon as the list is fetched, before any further work on
            ' the page.
            MySqlConn.Close()

            Select1.Items.Clear()
            Select1.DataSource = dt
            Select1.DataTextField = "JiaName"
            Select1.DataValueField = "Jia"
            Select1.DataBind()

            Dim ZorX As String
            ZorX = Request.QueryString("Type")
            ' Add mode sets both date boxes to the Date query value. Edit mode loads the stored
            ' rows for the Id query value and fills the form and grid from them.
            Select Case ZorX
                Case "Add"
                    StartDate.Value = Request.QueryString("Date")
                    EndDate.Value = Request.QueryString("Date")
                    Select1.Disabled = False
                Case "Edit"
                    Dim LeaveInfo As New GARRAVEX.KQSystem.LeaveInfo
                    Dim DbLeaveInfo As DataTable
                    DbLeaveInfo = LeaveInfo.LeaveInfoGetForPlanNo(CLng(Request.QueryString("Id")))
                    WName.Value = DbLeaveInfo.Rows(0)("Wname").ToString
                    ' The start fields come from the first returned row and the end fields from
                    ' the last one. If the query returns no rows, reading Rows(0) throws.
                    StartDate.Value = CDate(DbLeaveInfo.Rows(0)("StartTime")).ToShortDateString
                    StartTime.Value = CDate(DbLeaveInfo.Rows(0)("StartTime")).ToShortTimeString
                    EndDate.Value = CDate(DbLeaveInfo.Rows(DbLeaveInfo.Rows.Count - 1)("EndTime")).ToShortDateString
                    EndTime.Value = CDate(DbLeaveInfo.Rows(DbLeaveInfo.Rows.Count - 1)("EndTime")).ToShortTimeString
                    Select1.Value = DbLeaveInfo.Rows(0)("Category").ToString
                    Dim GridDt As DataTable
                    GridDt = BindUserDt()
                    For Each MyDR As DataRow In DbLeaveInfo.Rows
                        Dim dr As DataRow
                        dr = GridDt.NewRow()
                        dr("WorkDate") = CDate(MyDR("StartTime")).ToShortDateString
                        dr("Week") = WeekDayOfCN(CDate(MyDR("StartTime")))
                        dr("WorkTime") = "(" & CDate(MyDR("StartTime")).ToShortTimeString & "~" & CDate(MyDR("EndTime")).ToShortTimeString & ")"
                        dr("StartTime") = CDate(MyDR("StartTime"))
                        dr("EndTime") = CDate(MyDR("EndTime"))
                        ' Stored hours are loaded, so the grid shows the saved values rather than
                        ' the 0 that new rows get.
                        dr("Whour") = Convert.ToSingle(MyDR("Whour"))
                        GridDt.Rows.Add(dr)
                    Next
                    DataGrid1.DataSource = GridDt
                    DataGrid1.DataBind()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' For each data row, the row's times and hours are copied into its input controls. This is how
    ''' the values come back with the form when Button1 is clicked again.
    ''' </summary>
    Protected Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        If ((e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem)) And (e.Item.ItemType <> ListItemType.EditItem) Then
            Dim WorkHour As HtmlInputText
            Dim StartTime As HtmlInputHidden
            Dim EndTime As HtmlInputHidden
            StartTime = e.Item.FindControl("STime")
            StartTime.Value = e.Item.DataItem("StartTime")
            EndTime = e.Item.FindControl("ETime")
            EndTime.Value = e.Item.DataItem("EndTime")
            WorkHour = e.Item.FindControl("WorkHour")
            ' Hours are shown with one decimal, so 4 becomes 4.0.
            WorkHour.Value = Convert.ToSingle(e.Item.DataItem("Whour")).ToString("f1")
        End If
    End Sub

    '''<summary>
    '''Click 为 LinkButton1 付加一个事件处理程序。
    '''</summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Rebuilds the per-day rows from the current date and time fields with the same splitting
        ' as Button1. The grid is replaced, so hours already typed into it are lost.
        Dim dt As DataTable
        dt = BindUserDt()
        Dim S_Date As Date
        Dim E_Date As Date
        E_Date = EndDate.Value & " " & EndTime.Value
        S_Date = StartDate.Value & " " & StartTime.Value
        Dim DiffDay As Int16
        DiffDay = (E_Date.Date - S_Date.Date).Days
        Dim T_Date As DateTime = S_Date.ToShortDateString()
        Dim i As Int16
        Dim E_DateTime, S_DateTime As DateTime
        For i = 0 To DiffDay
            If i = 0 Then
                S_DateTime = T_Date.AddDays(i).ToShortDateString & " " & S_Date.ToShortTimeString
            Else
                S_DateTime = T_Date.AddDays(i).ToShortDateString & " 0:00"
            End If
            If i = DiffDay Then
                E_DateTime = T_Date.AddDays(i).ToShortDateString & " " & E_Date.ToShortTimeString
            Else
                E_DateTime = T_Date.AddDays(i).ToShortDateString & " 23:59:59"
            End If
            Dim dr As DataRow
            dr = dt.NewRow
            dr("WorkDate") = S_DateTime.ToShortDateString
            dr("Week") = WeekDayOfCN(S_DateTime)
            dr("WorkTime") = "(" & S_DateTime.ToShortTimeString & "~" & E_DateTime.ToShortTimeString & ")"
            dr("StartTime") = S_DateTime
            dr("EndTime") = E_DateTime
            dr("Whour") = 0
            dt.Rows.Add(dr)
        Next
        DataGrid1.DataSource = dt
        DataGrid1.DataBind()
    End Sub

End Class
