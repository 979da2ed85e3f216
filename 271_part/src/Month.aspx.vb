Partial Public Class QKSystem_Month
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sj decides whether the KaoQinShiJian column (column 9) and its header cell in
    ''' GridView1_RowCreated are shown.
    ''' </summary>
    Protected WithEvents Sj As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Select1 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents StartTime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EndTime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected Title As System.Web.UI.WebControls.Label
    Protected WithEvents DateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents GridView1 As System.Web.UI.WebControls.GridView
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Set in GetDate from the "DWhours" system parameter before any row is built. Handle_WorkData
    ''' multiplies the Nianjia count by it, and ToTimeString divides minutes by it to get days, so
    ''' it must be loaded before either runs.
    ''' </summary>
    Public DWhours As Double

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first request: fills the default date range and Select1, then builds
        ' the report. Later requests rebuild it through Button1_Click.
        If Page.IsPostBack = False Then
            conLoad()
            Dim EndDate As DateTime
            ' StartTime.Value was just filled by conLoad as year-month-1, so on first load CDate
            ' parses the first day of the current month.
            Dim StartDate As DateTime = CDate(Me.StartTime.Value)
            Dim Uid As Long
            ' Moves the end to 23:59 of the chosen day, so records stamped during that day still
            ' fall inside the range. For example, day D at 0:00 becomes D+1 at 0:00, minus one
            ' minute, which is D at 23:59.
            EndDate = CDate(Me.EndTime.Value).AddDays(1).AddMinutes(-1)
            ' Select1 holds -1 (no permission), 0 (the all-users item), a user Uid, or the GP
            ' value of the caller's own entry, depending on which branch of conLoad filled it.
            Uid = CLng(Me.Select1.Value)

            Me.Title.Text = "考勤汇总表"
            Me.DateLabel.Text = "起止日期:" & StartDate.ToShortDateString & "至" & EndDate.ToShortDateString & ""
            Me.GridView1.DataSource = GetDate(Uid, StartDate, EndDate)
            Me.GridView1.DataBind()
            ' Must follow DataBind, because GroupRows works on the rendered GridView rows, not on
            ' the DataTable. Passing 0 twice makes the grouping key column 0 alone.
            GroupRows(Me.GridView1, 0, 0)
            ' Column visibility follows the checkbox so the body matches the header that
            ' RowCreated built from the same checkbox.
            GridView1.Columns(9).Visible = Me.Sj.Checked
        End If
    End Sub
    ''' <summary>
    ''' Sets the default range from the first of this month to today, then fills Select1 according
    ''' to the level returned by GetCkAdminNo for the logged-in Uid.
    ''' </summary>
    Public Sub conLoad()
        Me.StartTime.Value = Now.Year & "-" & Now.Month & "-1"
        Me.EndTime.Value = Now.ToShortDateString

        Dim UserInfo As New GARRAVEX.KQSystem.UserInfo
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        Select Case (UserInfo.GetCkAdminNo(UserConn.UserUID))
            ' Level 0 gets a single placeholder item, so the report is asked for with Uid -1.
            Case 0 '没有任何权限
                Dim Listitem As New ListItem
                Listitem.Value = -1
                Listitem.Text = "没有权限"
                Me.Select1.Items.Add(Listitem)
            Case 1 '排程员工
                ' Level 1 builds a two-level list: each user returned by GetUsers, in red,
                ' followed by that user's group members prefixed with └. The list ends with the
                ' all-users item, which has value 0.
                Dim sg_users As New ZaltaTro.ClTo_G.Cls_GetUsers
                Dim SlConn As System.Data.SqlClient.SqlConnection
                Dim UserList2 As DataTable = Nothing
                Dim sg_conn As New GARRAVEX.UserConn.UserConn
                SlConn = sg_conn.GetSqlDBconn()
                sg_users.Mode = 4   '生产资料 定员模式
                sg_users.OperationUid = sg_conn.UserUID
                sg_users.Password = sg_conn.UserPsw
                ' The connection comes from GetSqlDBconn and is passed in already. It is closed
                ' right after the single fetch.
                UserList2 = sg_users.GetUsers(SlConn)
                SlConn.Close()
                ' Clear runs before filling, so the list is built fresh from the fetched users.
                Me.Select1.Items.Clear()

                For Each row As DataRow In UserList2.Rows
                    Dim Listitem As New ListItem
                    Listitem.Value = row("Uid")
                    Listitem.Text = row("CName")
                    Listitem.Attributes.Add("Style", "color:Red;")
                    Me.Select1.Items.Add(Listitem)
                    ' Each top-level Uid is used as the group id for GetMembersList, which costs
                    ' one extra query per listed user.
                    Dim menbers As DataTable = GetMembersList(CInt(row("Uid")))
                    For Each Mrow As DataRow In menbers.Rows
                        Dim itm As New ListItem
                        itm.Value = Mrow("Uid")
                        itm.Text = "└" & Mrow("CName")
                        Me.Select1.Items.Add(itm)
                    Next
                Next
                Dim Listitem2 As New ListItem
                Listitem2.Value = 0
                Listitem2.Text = "全部用户"
                Me.Select1.Items.Add(Listitem2)
                ' The last item is the all-users entry, so it becomes the default selection.
                Me.Select1.SelectedIndex = Me.Select1.Items.Count - 1
            Case 2 '本部门同事
                Dim MyConn As New GARRAVEX.UserConn.UserConn
                ' Level 2 shows only the caller's own group. It reads Rows(0), so UserInfoGetUid
                ' must return at least one row for the current Uid.
                Dim Menbers As DataTable = UserInfo.UserInfoGetUid(MyConn.UserUID)
                Dim NewRow As New ListItem
                NewRow.Value = Menbers.Rows(0)("GP")
                NewRow.Text = Menbers.Rows(0)("GName")
                Me.Select1.Items.Add(NewRow)
        End Select


    End Sub
    ''' <summary>
    ''' Opens its own connection and sends the current user's Uid and password as the operator
    ''' credentials. It returns the member table of group Gid and closes the connection before
    ''' returning.
    ''' </summary>
    Public Function GetMembersList(ByVal Gid As Integer) As DataTable

        Dim user_handle As New ZaltaTro.ClTo_G.Cls_GetGroupMembers
        Dim Users As DataTable = Nothing
        Dim SlConn As System.Data.SqlClient.SqlConnection
        Dim userconn As New GARRAVEX.UserConn.UserConn
        SlConn = userconn.GetSqlDBconn()
        user_handle.GroupUid = Gid
        user_handle.OperationUid = userconn.UserUID
        user_handle.Password = userconn.UserPsw
        Users = user_handle.GetGroupMembers(SlConn)
        SlConn.Close()
        Return Users
    End Function

    ''' <summary>
    ''' 创建一个新表
    ''' </summary>
    Public Function NewTable() As DataTable
        ' Schema of the report. Whour, Bx1, Bx2, Nj1 and Nj2 are numeric hour totals. Bx1h, Bx2h,
        ' Nj1t, Nj2t and WorkerDay hold their ToTimeString HTML renderings, and KaoQinShiJian
        ' collects daybook HTML.
        Dim MyDataTable As New DataTable
        MyDataTable.Columns.Add(New DataColumn("Uid", Type.GetType("System.Int64")))
        MyDataTable.Columns.Add(New DataColumn("Whour", Type.GetType("System.Double")))
        MyDataTable.Columns.Add(New DataColumn("Bx1", Type.GetType("System.Double")))
        MyDataTable.Columns.Add(New DataColumn("Bx2", Type.GetType("System.Double")))
        MyDataTable.Columns.Add(New DataColumn("Bx1h", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("Bx2h", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("Nj1", Type.GetType("System.Double")))
        MyDataTable.Columns.Add(New DataColumn("Nj2", Type.GetType("System.Double")))
        MyDataTable.Columns.Add(New DataColumn("Nj1t", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("Nj2t", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("SZBM", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("CName", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("WorkerID", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("RuZhiShiJian", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("GongLing", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("WorkerDay", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("KaoQinShiJian", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("JingGao", Type.GetType("System.String")))
        MyDataTable.Columns.Add(New DataColumn("BeiZhu", Type.GetType("System.String")))
        Return MyDataTable
    End Function

    Public Function GetDate(ByVal Uid As Long, ByVal StartDate As DateTime, ByVal EndTime As DateTime) As DataTable
        ' Steps in order: merge the daily rows per Uid, format each user's hours, add balances and
        ' the daybook, then insert subtotals and the grand total.
        Dim Mytable As DataTable = NewTable()
        Dim Sys As New GARRAVEX.System.GetQuatatix_Sys
        ' Must come first. Handle_WorkData and every ToTimeString call below read DWhours.
        DWhours = Sys.GetSysPara("DWhours")

        Dim WorkDataTable As DataTable = GetWorkData(Uid, StartDate, EndTime)   ''加载人员数据 
        ' Sorting by SZBM makes each department's users first appear next to each other in
        ' Mytable. CountData relies on that, because it closes a subtotal whenever SZBM changes
        ' from one row to the next.
        Dim SortView As New DataView(WorkDataTable, "", "SZBM", DataViewRowState.CurrentRows)
        For Each Dr As DataRowView In SortView
            ' Several daily rows for one Uid fold into a single row of Mytable.
            Handle_WorkData(Mytable, Dr)
        Next
        Dim JiaTypeTable As DataTable = GetJiaTable()
        For Each Dr As DataRow In Mytable.Rows
            ' WorkerDay is the total of Whour rendered as days, hours and minutes.
            Dr.Item("WorkerDay") = GetWorkDay(CDbl(Dr.Item("Whour")))   '工作日数计算
            ' Appends the work-time daybook after any late and early entries that Handle_WorkData
            ' already wrote. The call also updates the Bx and Nj columns of Dr through the ByRef
            ' row.
            Dr.Item("KaoQinShiJian") += Handle_WorkTimeInfo(Dr.Item("Uid"), StartDate, EndTime, JiaTypeTable, Dr) '处理考勤信息 及加减班工时 包括年假,补休
        Next
        ' CountData reads NewTable.Rows(0) unconditionally, so an empty result must skip it.
        If Mytable.Rows.Count > 0 Then
            CountData(Mytable)
        End If
        Return Mytable
    End Function

    ''' <summary>
    ''' Inserts a department subtotal row before each new department and appends the last subtotal
    ''' plus a grand total. Example: A(dept X, 8h), B(X, 4h), C(Y, 6h) gives A, B, subtotal X = 12h,
    ''' C, subtotal Y = 6h, total = 18h.
    ''' </summary>
    Public Sub CountData(ByRef DateTable As DataTable)
        Dim RowI As DataRow = Nothing
        Dim RowZ As DataRow = Nothing
        ' The loop walks this copy because rows are inserted into DateTable while iterating.
        ' Enumerating a DataRowCollection that is being changed throws.
        Dim NewTable As DataTable = DateTable.Copy
        ' Always true here. The first subtotal starts at zero and takes the first row's SZBM, so
        ' the first data row goes to the accumulate branch rather than closing an empty group.
        If RowI Is Nothing Then
            RowI = DateTable.NewRow
            RowI("Uid") = 0
            RowI("Whour") = 0  '计算 统一后
            RowI("Bx1") = 0
            RowI("Bx2") = 0
            RowI("Bx1h") = 0
            RowI("Bx2h") = 0
            RowI("Nj1") = 0
            RowI("Nj2") = 0
            RowI("Nj1t") = "" '计算
            RowI("Nj2t") = "" '计算
            RowI("SZBM") = NewTable.Rows(0)("SZBM")
            RowI("CName") = "部门小计"
            RowI("WorkerID") = ""
            RowI("RuZhiShiJian") = ""
            RowI("GongLing") = ""
            RowI("WorkerDay") = ""
            RowI("KaoQinShiJian") = ""
            RowI("JingGao") = ""
            RowI("BeiZhu") = ""
        End If
        ' The grand-total row collects every data row and is only appended after the last one.
        If RowZ Is Nothing Then
            RowZ = DateTable.NewRow
            RowZ("Uid") = 0
            RowZ("Whour") = 0
            RowZ("Bx1") = 0
            RowZ("Bx2") = 0
            RowZ("Bx1h") = ""
            RowZ("Bx2h") = ""
            RowZ("Nj1") = 0
            RowZ("Nj2") = 0
            RowZ("Nj1t") = ""
            RowZ("Nj2t") = ""
            RowZ("SZBM") = ""
            RowZ("CName") = "总计"
            RowZ("WorkerID") = ""
            RowZ("RuZhiShiJian") = ""
            RowZ("GongLing") = ""
            RowZ("WorkerDay") = "" '计算
            RowZ("KaoQinShiJian") = ""
            RowZ("JingGao") = ""
            RowZ("BeiZhu") = ""
        End If
        For Each Dr As DataRow In NewTable.Rows
            ' A change of SZBM closes the running subtotal. Its numeric totals are rendered to
            ' strings before insertion.
            If RowI("SZBM").ToString <> Dr("SZBM").ToString Then
                RowI("Nj1t") = ToTimeString(RowI("Nj1"), DWhours)
                RowI("Nj2t") = ToTimeString(RowI("Nj2"), DWhours)
                RowI("Bx1h") = ToTimeString(RowI("Bx1"), DWhours)
                RowI("Bx2h") = ToTimeString(RowI("Bx2"), DWhours)
                RowI("WorkerDay") = ToTimeString(RowI("Whour"), DWhours)
                ' TableIndex searches the live DateTable, which already contains earlier subtotal
                ' rows. The returned position therefore places the subtotal directly above the
                ' first row of the new department.
                DateTable.Rows.InsertAt(RowI, TableIndex(DateTable, Dr.Item("Uid")))
                ' A new subtotal is started only for a non-empty department. It is seeded with
                ' Dr's own values because this branch does not reach the accumulate step for Dr.
                If Dr("SZBM").ToString <> "" Then
                    RowI = DateTable.NewRow
                    RowI("Uid") = 0
                    RowI("Whour") = Dr("Whour")
                    RowI("Bx1") = Dr("Bx1")
                    RowI("Bx2") = Dr("Bx2")
                    RowI("Bx1h") = ""
                    RowI("Bx2h") = ""
                    RowI("Nj1") = Dr("Nj1")
                    RowI("Nj2") = Dr("Nj2")
                    RowI("Nj1t") = ""
                    RowI("Nj2t") = ""
                    RowI("SZBM") = Dr("SZBM")
                    RowI("CName") = "部门小计"
                    RowI("WorkerID") = ""
                    RowI("RuZhiShiJian") = ""
                    RowI("GongLing") = ""
                    RowI("WorkerDay") = ""
                    RowI("KaoQinShiJian") = ""
                    RowI("JingGao") = ""
                    RowI("BeiZhu") = ""
                End If
            Else
                ' Same department: add this user's hours to the open subtotal.
                RowI("Bx1") += Dr("Bx1")
                RowI("Bx2") += Dr("Bx2")
                RowI("Nj1") += Dr("Nj1")
                RowI("Nj2") += Dr("Nj2")
                RowI("Whour") += Dr("Whour")
            End If
            ' The grand total adds every data row whether or not it opened a new department.
            RowZ("Bx1") += Dr("Bx1")
            RowZ("Bx2") += Dr("Bx2")
            RowZ("Nj1") += Dr("Nj1")
            RowZ("Nj2") += Dr("Nj2")
            RowZ("Whour") += Dr("Whour")
            ' The last data row is found by position in the copy. It closes the open subtotal and
            ' appends it, then the grand total, at the end of DateTable.
            If NewTable.Rows.IndexOf(Dr) = NewTable.Rows.Count - 1 Then
                RowI("Nj1t") = ToTimeString(RowI("Nj1"), DWhours)
                RowI("Nj2t") = ToTimeString(RowI("Nj2"), DWhours)
                RowI("Bx1h") = ToTimeString(RowI("Bx1"), DWhours)
                RowI("Bx2h") = ToTimeString(RowI("Bx2"), DWhours)
                RowI("WorkerDay") = ToTimeString(RowI("Whour"), DWhours)
                DateTable.Rows.Add(RowI)
                RowZ("Nj1t") = ToTimeString(RowZ("Nj1"), DWhours)
                RowZ("Nj2t") = ToTimeString(RowZ("Nj2"), DWhours)
                RowZ("Bx1h") = ToTimeString(RowZ("Bx1"), DWhours)
                RowZ("Bx2h") = ToTimeString(RowZ("Bx2"), DWhours)
                RowZ("WorkerDay") = ToTimeString(RowZ("Whour"), DWhours)
                DateTable.Rows.Add(RowZ)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear search that returns the index of the first row whose Uid matches. If none matches,
    ''' Index keeps its default of 0, so an insert goes to the top.
    ''' </summary>
    Public Function TableIndex(ByVal Table As DataTable, ByVal Uid As Long) As Integer
        Dim Index As Integer
        For Each dr As DataRow In Table.Rows
            If dr("Uid") = Uid Then
                Index = Table.Rows.IndexOf(dr)
                Exit For
            End If
        Next
        Return Index
    End Function
    ''' <summary>
    ''' 获取加班类型
    ''' </summary>
    Public Function GetJiaTable() As DataTable
        ' Loads the lookup table for category 50 over a new connection, closed before return.
        ' GetJiaName resolves KQType codes against it.
        Dim SlConn As SqlClient.SqlConnection
        Dim n As New GARRAVEX.UserConn.UserFunction
        SlConn = n.GetSqlDBconn()
        Dim Cls_sg_kqjia As New ZaltaTro.ClTo_S.Cls_SL_KQGetJia
        Cls_sg_kqjia.Category = 50
        Dim JiaTable As DataTable = Cls_sg_kqjia.SL_KQGetJia(SlConn)
        SlConn.Close()
        Return JiaTable

    End Function
    ''' <summary>
    ''' 获取加班名称
    ''' </summary>
    Public Function GetJiaName(ByVal JiaTable As DataTable, ByVal JiaId As Integer) As String
        ' Filters on the Jia column. It returns the first match's JiaName, or an empty string for
        ' an unknown code.
        Dim RowArray() As DataRow = JiaTable.Select("Jia=" & JiaId.ToString)
        If RowArray.Length > 0 Then
            Return RowArray(0)("JiaName").ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' 处理用户工时信息
    ''' </summary>
    ''' <returns>字符串形式</returns>
    Public Function Handle_WorkTimeInfo(ByVal Uid As Long, ByVal StartDate As DateTime, ByVal EndTime As DateTime, ByVal Jia As DataTable, ByRef DatatableDr As DataRow) As String
        ' Reads every work-time record from January 1 of StartDate's year up to now, not only up
        ' to the report end. It both moves the user's balances and builds the daybook text for
        ' records inside the range.
        Dim NewStr As String = String.Empty
        Dim WorkTimeTable As DataTable = GetWorkInfo(Uid, StartDate.Year)
        Dim StrartTime As DateTime = StartDate
        Dim PEndTime As DateTime = EndTime
        For Each dr As DataRow In WorkTimeTable.Rows
            Select Case CInt(dr("KQType"))
                ' For these codes, net hours are WHour minus PlanHour, rounded to one decimal by
                ' Format and converted back to Double. Example: WHour 10, PlanHour 8 gives +2.0.
                ' Dated before the start it adds to both Bx1 and Bx2; dated inside the range it
                ' adds only to Bx2.
                Case 051, 053, 055, 200  '补休 调休 倒休 加班
                    Dim BeifeiHour As Double = Format(dr("WHour") - dr("PlanHour"), "0.0")
                    ' The comparison is strict, so a record stamped exactly at StartDate, midnight
                    ' of the first day, counts only toward Bx2.
                    If CDate(dr("WorkDate")).CompareTo(StrartTime) < 0 Then
                        DatatableDr("Bx1") += BeifeiHour
                    End If
                    ' PEndTime is 23:59 of the last day, so records from that day count toward
                    ' Bx2.
                    If CDate(dr("WorkDate")).CompareTo(PEndTime) < 0 Then
                        DatatableDr("Bx2") += BeifeiHour
                    End If
                ' Same split as above, applied to Nj1 and Nj2. These start at Nianjia times
                ' DWhours in Handle_WorkData, so a record with negative net hours lowers that
                ' starting amount.
                Case 230 '年假处理
                    Dim BeifeiHour As Double = Format(dr("WHour") - dr("PlanHour"), "0.0")
                    If CDate(dr("WorkDate")).CompareTo(StrartTime) < 0 Then
                        DatatableDr("Nj1") += BeifeiHour
                    End If
                    If CDate(dr("WorkDate")).CompareTo(PEndTime) < 0 Then
                        DatatableDr("Nj2") += BeifeiHour
                    End If
            End Select
            ' Only records inside the inclusive range, and not of type 50, reach the daybook. VB's
            ' And evaluates every comparison even when an earlier one is false.
            If dr("KQType") <> 50 And CDate(dr("WorkDate")).CompareTo(StrartTime) >= 0 And CDate(dr("WorkDate")).CompareTo(PEndTime) <= 0 Then '大于开始时间 小于结束时间 
                Dim Gongshi As Double = Format(dr("WHour") - dr("PlanHour"), "0.0")
                ' The type name comes from the lookup table, the subject is WName, and the signed
                ' net hours decide the colour in FormatDaybook.
                NewStr &= FormatDaybook(CDate(dr("WorkDate")), GetJiaName(Jia, dr("KQType")), dr("WName"), Gongshi)
            End If
        Next
        ' The string forms are refreshed here because the numeric balances above may have changed.
        ' The row is modified in place through the ByRef reference.
        DatatableDr("Nj1t") = ToTimeString(DatatableDr("Nj1"), DWhours)
        DatatableDr("Nj2t") = ToTimeString(DatatableDr("Nj2"), DWhours)
        DatatableDr("Bx1h") = ToTimeString(DatatableDr("Bx1"), DWhours)
        DatatableDr("Bx2h") = ToTimeString(DatatableDr("Bx2"), DWhours)
        Return NewStr
    End Function


    ''' <summary>
    ''' 将小时转化为 *日*小时*分格式
    ''' </summary>
    Public Function ToTimeString(ByVal TimeHour As Double, ByVal DWHour As Double) As String
        ' Zero renders as an empty cell rather than "0".
        If TimeHour = 0 Then Return ""

        ' Works in whole minutes. CInt rounds half to even. Example: 19.5 hours with DWHour 8
        ' gives 1170 minutes against a 480-minute day, which is 2日, remainder 210 minutes = 3小时
        ' 30分钟, rendered "&nbsp2日&nbsp3小时30分钟".
        Dim AllWMinute As Integer = CInt(TimeHour * 60)
        ' DWHour must give a non-zero number of minutes, because WorkerDmi is used as an integer
        ' divisor below.
        Dim WorkerDmi As Integer = CInt(DWHour * 60)
        Dim Hour As Integer
        Dim Minute As Integer
        Dim NewStr As String = String.Empty
        ' The sign is written once up front; the parts below are computed from the absolute
        ' minutes.
        If TimeHour < 0 Then
            NewStr &= "-"
        End If
        AllWMinute = Math.Abs(AllWMinute)
        If AllWMinute >= WorkerDmi Then
            ' Counts up to 10 get an &nbsp prefix so short values line up in the HTML cell.
            If AllWMinute \ WorkerDmi <= 10 Then
                NewStr &= "&nbsp"
            End If
            NewStr &= (AllWMinute \ WorkerDmi) & "日"
        End If
        ' The remainder after whole days holds minutes, despite its name. It is split into hours
        ' and minutes next.
        Hour = AllWMinute Mod WorkerDmi
        If Hour \ 60 > 0 Then
            If Hour \ 60 <= 10 Then
                NewStr &= "&nbsp"
            End If
            NewStr &= (Hour \ 60) & "小时"
        End If
        Minute = Hour Mod 60
        If Minute > 0 Then
            If Minute <= 10 Then
                NewStr &= "&nbsp"
            End If
            NewStr &= Minute & "分钟"
        End If
        ' Negative results are wrapped in dark red.
        If TimeHour < 0 Then
            NewStr = "<span style=""color:#990000"">" & NewStr & "</span>"
        End If
        Return NewStr
    End Function

    ''' <summary>
    ''' 处理人员数据
    ''' </summary>
    Public Sub Handle_WorkData(ByRef MyDataTable As DataTable, ByVal MyDr As DataRowView)
        ' Folds one daily record into the user's row in MyDataTable, creating the row on that
        ' Uid's first appearance.
        Dim RowArray() As DataRow = MyDataTable.Select("Uid=" & MyDr("Uid"))
        Dim WorkDr As DataRow = Nothing
        If RowArray.Length > 0 Then
            WorkDr = RowArray(0)
        Else
            '创建一行
            WorkDr = MyDataTable.NewRow
            WorkDr("Uid") = MyDr("Uid")
            WorkDr("SZBM") = MyDr("SZBM")
            WorkDr("CName") = MyDr("CName")
            WorkDr("WorkerID") = MyDr("WorkerID")
            WorkDr("Whour") = 0
            WorkDr("Bx1") = 0
            WorkDr("Bx2") = 0
            Dim UserInfo As New GARRAVEX.KQSystem.UserInfo
            ' On first sight of a Uid, the start date and seniority are read from user info, and
            ' Nj1/Nj2 start at Nianjia times DWhours. Rows(0) requires the user to exist.
            Dim Ta As DataTable = UserInfo.UserInfoGetUid(WorkDr("Uid"))
            Dim SumNianjia As Double = 0
            If IsDBNull(Ta.Rows(0)("Nianjia")) = False Then
                ' CInt rounds a fractional Nianjia count to a whole number before it is multiplied
                ' by DWhours.
                SumNianjia = CInt(Ta.Rows(0)("Nianjia")) * DWhours
            End If
            WorkDr("Nj1") = SumNianjia
            WorkDr("Nj2") = SumNianjia
            Dim Ss As Object = Ta.Rows(0)("Ruzhishijian")
            If IsDBNull(Ss) = False Then
                WorkDr("RuZhiShiJian") = CDate(Ss).ToShortDateString
                WorkDr("GongLing") = GetGongLing(Ss)
            End If
        End If
        ' The record carries "part" time segments. Each segment m has columns StartTime m, EndTime
        ' m, CheckInTime m and CheckOutTime m.
        For m As Integer = 1 To CInt(MyDr("part"))
            Dim StartTime As DateTime = CDate(MyDr("StartTime" & m))
            Dim EndTime As DateTime = CDate(MyDr("EndTime" & m))
            ' A missing or unreadable punch comes back as the default DateTime, whose time prints
            ' as 0:00. The checks below treat that as no punch.
            Dim ChuqinTime As DateTime = GetCheckTime(MyDr("CheckInTime" & m))   '签到时间
            Dim zaituiTime As DateTime = GetCheckTime(MyDr("CheckOutTime" & m))  '签退时间
            '计算迟到 
            If ChuqinTime.ToShortTimeString <> "0:00" And StartTime.CompareTo(ChuqinTime) < 0 Then   '迟到情况
                WorkDr("KaoQinShiJian") += FormatDaybook(CDate(MyDr("WorkDate")), "迟到", "第" & m & "时段上班迟到,打卡时间" & ChuqinTime.ToShortTimeString, 0)
            End If
            '计算早退
            If zaituiTime.ToShortTimeString <> "0:00" And EndTime.CompareTo(zaituiTime) > 0 Then
                WorkDr("KaoQinShiJian") += FormatDaybook(CDate(MyDr("WorkDate")), "早退", "第" & m & "时段下班早退,打卡时间" & zaituiTime.ToShortTimeString, 0)
            End If
        Next
        ' Hours add up across all of the user's daily records.
        WorkDr("Whour") += MyDr("Whour") '相加总工时
        ' Only a newly created row needs adding. An existing row was changed in place.
        If RowArray.Length = 0 Then
            MyDataTable.Rows.Add(WorkDr)
        End If
    End Sub
    ''' <summary>
    ''' 获取打卡时间
    ''' </summary>
    Public Function GetCheckTime(ByVal Row As Object) As DateTime

        ' Nothing, DBNull, an empty string and anything CDate cannot parse all map to Nothing,
        ' which is the default DateTime.
        If Row Is Nothing = True Then
            Return Nothing
        ElseIf IsDBNull(Row) = True Then
            Return Nothing
        ElseIf Row.ToString = "" Then
            Return Nothing
        End If
        Try
            Return CDate(Row.ToString)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 格式化日志
    ''' </summary>
    ''' <param name="DDate">日期</param>
    ''' <param name="Type">类型 </param>
    ''' <param name="subject">主题</param>
    ''' <param name="workTime">工时</param>
    Public Function FormatDaybook(ByVal DDate As DateTime, ByVal Type As String, ByVal subject As String, ByVal workTime As Double) As String
        ' Builds an HTML block of grey date, blue type and black subject. Zero hours add nothing
        ' more; positive hours get a green "+" span; negative hours get a dark red span whose
        ' minus sign comes from ToString.
        Dim builder As New System.Text.StringBuilder
        builder.AppendLine("<Div>")
        builder.AppendLine("<span style=""color:#666666"">")
        builder.AppendLine("[" & DDate.ToShortDateString & "]")
        builder.AppendLine("</span>")
        builder.AppendLine("<span style=""color:#0000FF"">")
        builder.AppendLine("[" & Type & "]")
        builder.AppendLine("</span>")
        builder.AppendLine("<span style=""color:#000000"">")
        builder.AppendLine(subject)
        builder.AppendLine("</span>")
        Select Case workTime
            Case 0

            Case Is > 0
                builder.AppendLine("<span style=""color:#006600"">[工时+")
                builder.AppendLine(workTime.ToString("0.0"))
                builder.AppendLine("]</span>")
            Case Is < 0
                builder.AppendLine("<span style=""color:#990000"">[工时")
                builder.AppendLine(workTime.ToString("0.0"))
                builder.AppendLine("]</span>")
        End Select
        builder.AppendLine("</Div>")
        Return builder.ToString()
    End Function


    ''' <summary>
    ''' 获取工龄
    ''' </summary>
    Public Function GetGongLing(ByVal RuZhiShiJian As Object) As String
        ' Counts whole 365-day spans from the entry date to now, so leap days are not adjusted
        ' for. Example: 800 days gives 2 and returns "&nbsp2年". Under one year returns an empty
        ' string.
        If IsDBNull(RuZhiShiJian) = True Then
            Return ""
        End If
        Dim TDate As DateTime = CDate(RuZhiShiJian)
        Dim GL As Int16 = (Now() - TDate).Days \ 365
        If GL = 0 Then
            Return ""
        ElseIf GL < 10 Then
            Return "&nbsp" & GL & "年"
        End If
        Return GL & "年"
    End Function
    ''' <summary>
    ''' 获取员工数据
    ''' </summary>
    Public Function GetWorkData(ByVal Uid As Integer, ByVal StartDate As DateTime, ByVal EndTime As DateTime) As DataTable
        ' Uid arrives as Integer while callers hold a Long; the value is converted when passed. It
        ' returns the daily records that GetDate merges per user.
        Dim DataInfo As New GARRAVEX.KQSystem.DataInfo
        Return DataInfo.DataInfoFormUid(Uid, StartDate, EndTime)
    End Function

    ''' <summary>
    ''' 用户年度工时记录
    ''' </summary>
    Public Function GetWorkInfo(ByVal Uid As Integer, ByVal Year As String) As DataTable
        ' The range runs from January 1 of the given year to the current time. Year arrives as a
        ' String built from an Integer year.
        Dim StartYear As DateTime = CDate(Year & "-1-1")
        Dim EndYear As DateTime = Now()
        Dim WorkTimeInfo As New GARRAVEX.KQSystem.WorkTimeInfo
        Return WorkTimeInfo.WorkTimeInfoGetFromTo(Uid, StartYear, EndYear, 0)
    End Function
    ''' <summary>
    ''' 获取入职时间
    ''' </summary>
    Public Function GetRuzhishijian(ByVal Uid As Long) As Object
        ' Returns the first row's Ruzhishijian value, or Nothing when the user is not found.
        Dim UserInfo As New GARRAVEX.KQSystem.UserInfo
        Dim Ta As DataTable = UserInfo.UserInfoGetUid(Uid)
        If Ta.Rows.Count > 0 Then
            Return Ta.Rows(0)("Ruzhishijian")
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取工作日数
    ''' </summary>
    Public Function GetWorkDay(ByVal Hour As Double) As String

        ' Same day, hour and minute rendering as the balance columns, using DWhours as the day
        ' length.
        Return ToTimeString(Hour, DWhours)

    End Function

    ''' <summary>
    ''' 对GridView分组
    ''' </summary>
    Protected Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        ' Fires for every row during DataBind. For the header it adds two extra rows above the
        ' built-in one: cells with RowSpan 2 cover both added rows, while 上期, 本期 and 本期末 span the
        ' five cells that the second row supplies.
        If e.Row.RowType = DataControlRowType.Header Then
            Dim gvr As New GridViewRow(0, 0, DataControlRowType.Header, DataControlRowState.Normal)
            gvr.HorizontalAlign = HorizontalAlign.Center
            gvr.Font.Bold = True

            Dim tc As TableCellCollection = e.Row.Cells

            '创建表头的第一行
            Dim thSZBM As New TableCell()
            thSZBM.ColumnSpan = 1
            thSZBM.RowSpan = 2
            thSZBM.Text = "部门"
            thSZBM.BackColor = System.Drawing.Color.LightCyan
            gvr.Cells.Add(thSZBM)

            Dim thCName As New TableCell()
            thCName.ColumnSpan = 1
            thCName.RowSpan = 2
            thCName.Text = "姓名"
            thCName.BackColor = System.Drawing.Color.LightCyan
            gvr.Cells.Add(thCName)

            Dim thRuZhiShiJian As New TableCell()
            thRuZhiShiJian.ColumnSpan = 1
            thRuZhiShiJian.RowSpan = 2
            thRuZhiShiJian.Text = "入职时间"
            thRuZhiShiJian.BackColor = System.Drawing.Color.LightCyan
            gvr.Cells.Add(thRuZhiShiJian)

            Dim thGongLing As New TableCell()
            thGongLing.ColumnSpan = 1
            thGongLing.RowSpan = 2
            thGongLing.Text = "工龄"
            thGongLing.BackColor = System.Drawing.Color.LightCyan
            gvr.Cells.Add(thGongLing)

            Dim thLastTerm As New TableCell()
            thLastTerm.Text = "上期"
            thLastTerm.BackColor = System.Drawing.Color.LightGreen
            thLastTerm.ColumnSpan = 2
            thLastTerm.HorizontalAlign = HorizontalAlign.Center
            gvr.Cells.Add(thLastTerm)

            Dim thThisTerm As New TableCell()
            thThisTerm.Text = "本期"
            thThisTerm.BackColor = System.Drawing.Color.LightYellow
            thThisTerm.ColumnSpan = 1
            thThisTerm.HorizontalAlign = HorizontalAlign.Center
            gvr.Cells.Add(thThisTerm)

            Dim thTermEnd As New TableCell()
            thTermEnd.Text = "本期末"
            thTermEnd.BackColor = System.Drawing.Color.LightBlue
            thTermEnd.ColumnSpan = 2
            thTermEnd.HorizontalAlign = HorizontalAlign.Center
            gvr.Cells.Add(thTermEnd)
            ' The 考勤事件 header cell exists only when Sj is checked, matching the visibility set on
            ' column 9 after binding.
            If Me.Sj.Checked = True Then
                Dim thKaoQinShiJian As New TableCell()
                thKaoQinShiJian.ColumnSpan = 1
                thKaoQinShiJian.RowSpan = 2
                thKaoQinShiJian.Text = "考勤事件"

                thKaoQinShiJian.BackColor = System.Drawing.Color.LightCyan
                gvr.Cells.Add(thKaoQinShiJian)
            End If
            Dim thComments As New TableCell()
            thComments.Text = "备注"
            thComments.Width = 120
            thComments.BackColor = System.Drawing.Color.LightCyan
            thComments.ColumnSpan = 1
            thComments.RowSpan = 2
            thComments.HorizontalAlign = HorizontalAlign.Center
            gvr.Cells.Add(thComments)

            gvr.Visible = True
            ' Controls(0) is the GridView's inner table. Index 0 puts this row above the generated
            ' header.
            GridView1.Controls(0).Controls.AddAt(0, gvr)

            '创建表头的第二行
            gvr = New GridViewRow(0, 0, DataControlRowType.Header, DataControlRowState.Normal)
            gvr.HorizontalAlign = HorizontalAlign.Center
            gvr.Font.Bold = True

            Dim thBx1h As New TableCell()
            thBx1h.ColumnSpan = 1
            thBx1h.RowSpan = 1
            thBx1h.Text = "余补休"
            thBx1h.BackColor = System.Drawing.Color.LightGreen
            gvr.Cells.Add(thBx1h)

            Dim thNj1t As New TableCell()
            thNj1t.ColumnSpan = 1
            thNj1t.RowSpan = 1
            thNj1t.Text = "余年假"
            thNj1t.BackColor = System.Drawing.Color.LightGreen
            gvr.Cells.Add(thNj1t)

            Dim thWorkerDay As New TableCell()
            thWorkerDay.ColumnSpan = 1
            thWorkerDay.RowSpan = 1
            thWorkerDay.Text = "工时"
            thWorkerDay.BackColor = System.Drawing.Color.LightYellow
            gvr.Cells.Add(thWorkerDay)

            Dim thBx2h As New TableCell()
            thBx2h.ColumnSpan = 1
            thBx2h.RowSpan = 1
            thBx2h.Text = "余补休"
            thBx2h.BackColor = System.Drawing.Color.LightBlue
            gvr.Cells.Add(thBx2h)

            Dim thNj2t As New TableCell()
            thNj2t.ColumnSpan = 1
            thNj2t.RowSpan = 1
            thNj2t.Text = "余年假"
            thNj2t.BackColor = System.Drawing.Color.LightBlue
            gvr.Cells.Add(thNj2t)


            ' Index 1 places the second group row under the first and above the generated header.
            GridView1.Controls(0).Controls.AddAt(1, gvr)

        End If
    End Sub

    ''' <summary>
    ''' 对GridView分组
    ''' </summary>
    Public Shared Sub GroupRows(ByVal GridView1 As GridView, ByVal cellNum As Integer, ByVal cellNum2 As Integer)
        ' Merges runs of consecutive rows whose key, the text of cellNum followed by cellNum2, is
        ' equal. The first cell of a run gets a RowSpan and the later cells are hidden. Example:
        ' keys X, X, Y give row 0 RowSpan 2, row 1's cell hidden, and row 2 alone.
        Dim i As Integer = 0
        Dim rowSpanNum As Integer = 1
        ' Each pass of the outer loop starts a group at the row where the previous inner loop
        ' found a different key.
        While (i < GridView1.Rows.Count - 1)
            Dim gvr As GridViewRow = GridView1.Rows(i)
            i = i + 1
            While (i < GridView1.Rows.Count)
                Dim gvrNext As GridViewRow = GridView1.Rows(i)
                If (gvr.Cells(cellNum).Text + gvr.Cells(cellNum2).Text = gvrNext.Cells(cellNum).Text + gvrNext.Cells(cellNum2).Text) Then
                    gvrNext.Cells(cellNum).Visible = False
                    rowSpanNum += 1
                Else
                    ' A differing key closes the group. rowSpanNum is reset, and i already points
                    ' at the row that starts the next group.
                    gvr.Cells(cellNum).RowSpan = rowSpanNum
                    rowSpanNum = 1
                    Exit While
                End If
                ' A run that reaches the last row never hits the Else branch, so its span is set
                ' here.
                If (i = GridView1.Rows.Count - 1) Then
                    gvr.Cells(cellNum).RowSpan = rowSpanNum
                End If
                i += 1
            End While
        End While
        i = 0
        ' Second pass: colours the subtotal and grand-total rows by the text in cell 1, which
        ' holds CName.
        While (i <= GridView1.Rows.Count - 1)

            Dim gvr As GridViewRow = GridView1.Rows(i)
            If gvr.Cells(1).Text = "部门小计" Then
                gvr.BackColor = System.Drawing.Color.AliceBlue
            End If
            If gvr.Cells(1).Text = "总计" Then
                gvr.BackColor = System.Drawing.Color.Aquamarine
            End If
            i += 1
        End While

    End Sub
    ''' <summary>
    ''' On a postback, rebuilds the report from the dates and selection the user entered, in the
    ''' same order as the first load. RowCreated reads Sj during DataBind, so the header follows the
    ''' checkbox as well.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim EndDate As DateTime
        Dim StartDate As DateTime = CDate(Me.StartTime.Value)
        Dim Uid As Long
        EndDate = CDate(Me.EndTime.Value).AddDays(1).AddMinutes(-1)
        Uid = CLng(Me.Select1.Value)

        Me.Title.Text = "考勤汇总表"
        Me.DateLabel.Text = "起止日期:" & StartDate.ToShortDateString & "至" & EndDate.ToShortDateString & ""
        Me.GridView1.DataSource = GetDate(Uid, StartDate, EndDate)
        Me.GridView1.DataBind()
        GroupRows(Me.GridView1, 0, 0)
        GridView1.Columns(9).Visible = Me.Sj.Checked
    End Sub
End Class
