Imports GARRAVEX.KQSystem

''' <summary>
''' Written for 154's 工作时间设置 (infoset.ascx links it; no part holds it): the working hours of user or group XUID
''' for each day of the week (KQSystem.WorkTypeInfo, WWeek 0 Sunday to 6 Saturday): its name and up to four periods,
''' Part the last period given, Whour their hours. A time that is no time stores nothing.
''' </summary>
Public Class QKSystem_SetWorkTimeInfo
    Inherits System.Web.UI.Page
    Protected WithEvents UserCName As System.Web.UI.WebControls.Label
    Protected WithEvents Weeks As System.Web.UI.WebControls.Repeater
    Protected WithEvents Msg As System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    Private WeekRows As DataTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserCName.Text = Server.HtmlEncode(New GARRAVEX.UserConn.UserFunction().CTo_CName(CInt(Request.QueryString("XUID"))))
        If Not IsPostBack Then Bind()
    End Sub

    Sub Bind()
        WeekRows = New WorkTypeInfo().WorkTypeInfoGetforUid(CInt(Request.QueryString("XUID")))
        Weeks.DataSource = New Integer() {0, 1, 2, 3, 4, 5, 6}
        Weeks.DataBind()
    End Sub

    ''' <summary>Column Name of weekday Week as stored: a time as HH:mm, none before 1901.</summary>
    Public Function Value(ByVal Week As Integer, ByVal Name As String) As String
        Dim Rows() As DataRow = WeekRows.Select("WWeek=" & Week)
        If Rows.Length = 0 OrElse IsDBNull(Rows(0)(Name)) Then Return ""
        If Name.Contains("Time") Then
            Dim Time As Date = CDate(Rows(0)(Name))
            Return IIf(Time.Year > 1900, Time.ToString("HH:mm"), "")
        End If
        Return Rows(0)(Name).ToString
    End Function

    Public Function WeekName(ByVal Week As Integer) As String
        Return "星期" & "日一二三四五六".Substring(Week, 1)
    End Function

    Function Box(ByVal Item As System.Web.UI.WebControls.RepeaterItem, ByVal Id As String) As String
        Return CType(Item.FindControl(Id), System.Web.UI.WebControls.TextBox).Text.Trim
    End Function

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Time As Date
        For Each Item As System.Web.UI.WebControls.RepeaterItem In Weeks.Items
            For i As Integer = 1 To 4
                For Each Name As String In New String() {"StartTime" & i, "EndTime" & i}
                    If Box(Item, Name) <> "" AndAlso Not Date.TryParse(Box(Item, Name), Time) Then
                        Msg.Text = WeekName(Item.ItemIndex) & ": " & Server.HtmlEncode(Box(Item, Name)) & " 不是时间"
                        Exit Sub
                    End If
                Next
            Next
        Next
        For Each Item As System.Web.UI.WebControls.RepeaterItem In Weeks.Items
            Dim Info As New WorkTypeInfo(CInt(Request.QueryString("XUID")), CShort(Item.ItemIndex))
            Dim Starts(4), Ends(4) As Date
            Info.DbWorkTypeInfo.Part = 0
            Info.DbWorkTypeInfo.Whour = 0
            For i As Integer = 1 To 4
                Starts(i) = CDate("1900-1-1")
                Ends(i) = CDate("1900-1-1")
                If Box(Item, "StartTime" & i) <> "" And Box(Item, "EndTime" & i) <> "" Then
                    Starts(i) = Date.Parse(Box(Item, "StartTime" & i))
                    Ends(i) = Date.Parse(Box(Item, "EndTime" & i))
                    Info.DbWorkTypeInfo.Part = i
                    Info.DbWorkTypeInfo.Whour += CSng((Ends(i) - Starts(i)).TotalHours)
                End If
            Next
            With Info.DbWorkTypeInfo
                .WName = Box(Item, "WName")
                .StartTime1 = Starts(1) : .EndTime1 = Ends(1)
                .StartTime2 = Starts(2) : .EndTime2 = Ends(2)
                .StartTime3 = Starts(3) : .EndTime3 = Ends(3)
                .StartTime4 = Starts(4) : .EndTime4 = Ends(4)
            End With
            Info.WorkTypeInfoAddUpDate()
        Next
        Msg.Text = "已保存"
        Bind()
    End Sub
End Class
