Imports System.Drawing
Imports System.Web.UI.WebControls
Imports GARRAVEX.KQSystem
Imports GARRAVEX.UserConn
Imports ZaltaTro.ClToMod
Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_S

''' <summary>
''' Renders a user's week of work periods and a ranking list as HTML fragments placed in labels.
''' Page_Load fetches the week for the XUID query value at the requested date, or at the current
''' time, and fills seven label pairs, one pair per weekday. It then opens its own SQL connection
''' for a ranking query and builds a title and one small table per ranked row. WeekDayOfCN and
''' GetRowDateTime format dates and times for the schedule section. Label text is appended with
''' &amp;=, so each label must start empty on every request.
''' </summary>
Public Class QKSystem_WorkTimeInfoImgPage
    Inherits System.Web.UI.Page

    Protected WithEvents X0 As System.Web.UI.WebControls.Label
    Protected WithEvents Label0 As System.Web.UI.WebControls.Label
    Protected WithEvents X1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents X2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents X3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents X4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents X5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents X6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents PM_Title As System.Web.UI.WebControls.Label
    Protected WithEvents PM_Table As System.Web.UI.WebControls.Label
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim connPublic As New UserConn
        Dim infoSystem As New DataInfo
        Dim dtWorkWeek As Data.DataTable
        Dim dtPerformanceEvalRank As Data.DataTable
        Dim dt As DateTime = Now
        ' A non-empty DateTime query value replaces Now through VB's implicit string-to-date
        ' conversion, which sets the week that gets fetched.
        If Request.QueryString("DateTime") <> "" Then
            dt = Request.QueryString("DateTime")
        End If
        dtWorkWeek = infoSystem.DataInfoGetTypeWeek(Request.QueryString("XUID"), dt)
        ' When no table comes back, the page renders neither the schedule nor the ranking.
        If dtWorkWeek Is Nothing Then

        Else

            ' Each value 0 to 6 is matched against the WWeek column and paired with the controls
            ' named Label0 to Label6 and X0 to X6. Only the first matching row is used.
            For i2 As Short = 0 To 6
                Dim dr() As Data.DataRow = dtWorkWeek.Select("WWeek=" & i2)
                Dim lbl As Label = FindControl("Label" & i2.ToString)
                Dim XLbl As Label = FindControl("X" & i2.ToString)
                If dr.Length > 0 Then
                    XLbl.Text = WeekDayOfCN(dr(0)("WorkDate")) & "[" & CType(dr(0)("WorkDate"), Date).ToShortDateString & "] "
                    ' Part gives the number of periods and picks the column names. For example,
                    ' Part=2 reads StartTime1/endTime1 and then StartTime2/endTime2, each rendered
                    ' as one inline table.
                    For Ln As Short = 1 To CInt(dr(0)("Part"))
                        lbl.Text &= "<table style='display:inline;margin-left:5px;' border='0' cellspacing='0' cellpadding='0'>"
                        lbl.Text &= "<tr><td>（" & GetRowDateTime(dr(0)("StartTime" & CType(Ln, String))).ToShortTimeString & "～" & GetRowDateTime(dr(0)("endTime" & CType(Ln, String))).ToShortTimeString & "）</td></tr>"
                        lbl.Text &= "</table>"
                    Next
                    ' A day that has a row but a Part of zero gets the no-period message in place
                    ' of time ranges.
                    If CInt(dr(0)("Part")) = 0 Then
                        lbl.Text &= "<table style='display:inline;margin-left:5px;' border='0' cellspacing='0' cellpadding='0'>"
                        lbl.Text &= "<tr><td>（没有工作时段）</td></tr>"
                        lbl.Text &= "</table>"
                    End If

                    lbl.Text &= "<table style='display:inline;margin-left:5px;' border='0' cellspacing='0' cellpadding='0'>"
                    lbl.Text += "<tr><td>" & Server.HtmlEncode(Convert.ToString(dr(0)("Description"))) & "</td></tr>"
                    lbl.Text &= "</table>"
                Else
                    lbl.Text &= "<table style='display:inline;margin-left:5px;' border='0' cellspacing='0' cellpadding='0'>"
                    lbl.Text &= "<tr><td>（没有工作计划）</td></tr>"
                    lbl.Text &= "</table>"
                End If
                ' The row's WorkDate is compared with the current date as short date strings, and
                ' a match colours both labels dark red and bold.
                If dr.Length > 0 AndAlso CType(dr(0)("WorkDate"), Date).ToShortDateString = Now.ToShortDateString() Then
                    lbl.ForeColor = Drawing.Color.DarkRed
                    lbl.Font.Bold = True
                    XLbl.ForeColor = Drawing.Color.DarkRed
                    XLbl.Font.Bold = True
                End If

            Next
            Dim conn As New UserConn
            Dim SL_KQRank As New Cls_SL_KQRank
            Dim connExp As SqlConnection = conn.GetSqlDBconn
            SL_KQRank.OperationUid = conn.UserUID
            SL_KQRank.Password = conn.UserPsw
            ' The ranking query runs with the connection's user UID and password, and the
            ' connection is closed once the table is returned.
            dtPerformanceEvalRank = SL_KQRank.SL_KQRank(connExp)
            connExp.Close()
            For Each dr As DataRow In dtPerformanceEvalRank.Rows
                ' Row position 0 supplies only the title, and every later row becomes its own
                ' one-row table showing No, CName and Tm.
                If dtPerformanceEvalRank.Rows.IndexOf(dr) = 0 Then
                    PM_Title.Text = Server.HtmlEncode(Convert.ToString(dr("CName")))
                Else

                    PM_Table.Text += "<Table  border=""0"" cellspacing=""0"" cellpadding=""5"">"
                    PM_Table.Text += "<tr>"
                    PM_Table.Text += "<td class=""redstring"">"
                    PM_Table.Text += dr("No").ToString()
                    PM_Table.Text += "</td>"
                    PM_Table.Text += "<td class=""Namestring"">"
                    PM_Table.Text += Server.HtmlEncode(Convert.ToString(dr("CName")))
                    PM_Table.Text += "</td>"
                    PM_Table.Text += "<td>"
                    PM_Table.Text += Server.HtmlEncode(Convert.ToString(dr("Tm")))
                    PM_Table.Text += "</td>"

                    PM_Table.Text += "</tr>"

                    PM_Table.Text += "</Table>"

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' DayOfWeek numbers Sunday as 0, which matches the array order. For example, a Wednesday gives
    ''' 3 and returns the weekday prefix joined to "三".
    ''' </summary>
    Public Function WeekDayOfCN(ByVal dt As DateTime) As String
        Dim strArray() As String = {"日", "一", "二", "三", "四", "五", "六"}
        Return "星期" & strArray(dt.DayOfWeek)
    End Function

    ''' <summary>
    ''' Null, DBNull or empty input yields 1900-01-01. Otherwise the value's text is converted to
    ''' DateTime inside the Try, so unparseable text also falls back to that date. For example,
    ''' "08:30" becomes 08:30 on the default date, and ToShortTimeString then shows only the time.
    ''' </summary>
    Public Function GetRowDateTime(ByVal Row) As DateTime
        If Row Is Nothing Then
            Return "1900-1-1"
        ElseIf IsDBNull(Row) = True Then
            Return "1900-1-1"
        ElseIf Row.ToString = "" Then
            Return "1900-1-1"
        End If
        Try
            Return Row.ToString
        Catch ex As Exception
            Return "1900-1-1"
        End Try
    End Function

End Class
