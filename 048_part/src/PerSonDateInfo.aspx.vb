' Shows the signed-in user's attendance for the single day given in the "DateTime" query string.
' Page_Load reads that day's punch record, builds one grid row per shift period with check-in,
' check-out and a status text, and binds the rows to DataGrid1. It then appends any administrator
' notes for that day to the Des label. GetRowStr and GetRowDateTime turn empty or DBNull field
' values into "" or a 1900-1-1 placeholder so the comparisons never see nulls.
Partial Public Class QKSystem_PerSonDateInfo
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A value that cannot convert to a date throws here, before any data access.
        Dim aDate As Date = CType(Request.QueryString("DateTime"), Date)


        '打卡信息
        Dim myData As New GARRAVEX.KQSystem.DataInfo
        Dim myUser As New GARRAVEX.UserConn.UserConn
        ' The same date is passed as both range bounds, and only the first returned row is used
        ' afterwards.
        Dim dData As DataTable = myData.DataInfoFormUid(myUser.UserUID, aDate, aDate)
        If dData Is Nothing Then Return

        If dData.Rows.Count = 0 Then Return
        Dim dt As DataTable = BindUserDt()
        ' An empty hour total is shown as "?" instead of a blank.
        Dim WHour As String = dData.Rows(0).Item("WHour").ToString
        If WHour = "" Then WHour = "?"
        Hour.Text = " 当日工时" & WHour & "小时"
        For i As Integer = 1 To 4
            ' "Part" limits how many of the four periods are listed; with Part = 2, only periods 1
            ' and 2 get rows.
            If i <= CInt(dData.Rows(0).Item("Part")) Then
                Dim InTime As String = ""
                Dim OutTime As String = ""
                Dim Des As String = String.Empty

                '上班
                If GetRowStr(dData.Rows(0).Item("CheckInTime" & i)) <> "" Then
                    ' A check-in after StartTime counts as late, and an equal time counts as on
                    ' time. A missing or unparseable StartTime becomes 1900-1-1, so any real punch
                    ' is then reported late.
                    If GetRowDateTime(dData.Rows(0).Item("CheckInTime" & i)).CompareTo(GetRowDateTime(dData.Rows(0).Item("StartTime" & i))) > 0 Then
                        Des = Des + "迟到"
                    Else
                        Des = Des + "准点"
                    End If
                    InTime = InTime & GetRowDateTime(dData.Rows(0).Item("CheckInTime" & i)).ToShortTimeString

                Else
                    Des = Des + "未打卡"
                End If

                '下班
                If GetRowStr(dData.Rows(0).Item("CheckOutTime" & i)) <> "" Then
                    ' A check-out before EndTime counts as leaving early. Des always ends up as
                    ' the check-in status, a comma, then the check-out status, such as "迟到,早退".
                    If GetRowDateTime(dData.Rows(0).Item("CheckOutTime" & i)).CompareTo(GetRowDateTime(dData.Rows(0).Item("EndTime" & i))) < 0 Then
                        Des = Des + ",早退"
                    Else
                        Des = Des + ",准点"
                    End If
                    OutTime = OutTime & GetRowDateTime(dData.Rows(0).Item("CheckOutTime" & i)).ToShortTimeString

                Else
                    Des = Des + ",未打卡"
                End If

                Dim dr As DataRow = dt.NewRow()
                ' The period number 1–4 becomes the row label.
                dr("TimeName") = i
                dr("CheckIn") = InTime
                dr("CheckOut") = OutTime
                dr("Des") = Des

                dt.Rows.Add(dr)

            End If
        Next

        DataGrid1.DataSource = dt
        DataGrid1.DataBind()

        Dim myUpdate As New GARRAVEX.KQSystem.UpdateInfo
        Dim dUpdate As DataTable = myUpdate.UpDateInfoGet(myUser.UserUID, aDate)

        ' When there are no notes, the Des label stays unset.
        If dUpdate.Rows.Count = 0 Then Return
        Des.Text = "<b>管理员提示:</b><br><div style='margin-left:15px;'>"
        For Each dr As DataRow In dUpdate.Rows
            ' Each field is HTML-encoded because it is joined into markup that the label renders
            ' as raw HTML.
            Des.Text = Des.Text + Server.HtmlEncode(dr("HHMM").ToString()) + "，"
            Des.Text = Des.Text + Server.HtmlEncode(dr("JiaName").ToString()) + "，"
            Des.Text = Des.Text + Server.HtmlEncode(dr("Description").ToString) + "<br />"
        Next
        Des.Text = Des.Text + "</div>"

    End Sub

    ''' <summary>
    ''' Maps adjustment codes to labels: tens digit is the period and units digit 1/2 is in/out, so
    ''' 32 gives the third period's check-out. The 200s are leave types, and unknown codes return
    ''' "".
    ''' </summary>
    Function GetIntOrOutStr(ByVal i As Integer) As String
        Select Case i
            Case 11
                Return "第一时段上班"
            Case 12
                Return "第一时段下班"
            Case 21
                Return "第二时段上班"
            Case 22
                Return "第二时段下班"
            Case 31
                Return "第三时段上班"
            Case 32
                Return "第三时段下班"
            Case 41
                Return "第四时段上班"
            Case 42
                Return "第四时段下班"
            Case 3
                Return "修正当天工作小时"
            Case 4
                Return "加班"
            Case 51
                Return "调班加班"
            Case 52
                Return "调班补休"
            Case 200
                Return "休假（补休）"
            Case 201
                Return "公假"
            Case 202
                Return "工伤假"
            Case 203
                Return "事假"
            Case 204
                Return "有薪病假"
            Case 205
                Return "长病假"
            Case 220
                Return "婚嫁"
            Case 221
                Return "探亲假"
            Case 222
                Return "丧假"
            Case 223
                Return "产假"
            Case 224
                Return "计划生育假"
            Case 225
                Return "佳节假"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns an empty table whose four string column names must match the ones Page_Load writes.
    ''' </summary>
    Function BindUserDt() As DataTable
        Dim dt As New DataTable("MyDataTable")

        Dim col As DataColumn
        col = New DataColumn("TimeName", Type.GetType("System.String"), "", MappingType.Element)
        Dim OutCol As DataColumn
        OutCol = New DataColumn("CheckOut", Type.GetType("System.String"), "", MappingType.Element)
        Dim InCol As DataColumn
        InCol = New DataColumn("CheckIn", Type.GetType("System.String"), "", MappingType.Element)
        Dim DesCol As DataColumn
        DesCol = New DataColumn("Des", Type.GetType("System.String"), "", MappingType.Element)

        dt.Columns.Add(col)
        dt.Columns.Add(OutCol)
        dt.Columns.Add(InCol)
        dt.Columns.Add(DesCol)

        Return dt
    End Function

    ''' <summary>
    ''' Turns Nothing and DBNull into "" so callers can test for a punch with &lt;&gt; "".
    ''' </summary>
    Public Function GetRowStr(ByVal Row) As String
        If Row Is Nothing Then Return ""
        If IsDBNull(Row) Then Return ""
        Return CType(Row, String)
    End Function

    ''' <summary>
    ''' Returns the 1900-1-1 placeholder for Nothing, DBNull, empty text or text that fails date
    ''' conversion. The string literal is converted to Date implicitly.
    ''' </summary>
    Public Function GetRowDateTime(ByVal Row) As Date
        If Row Is Nothing Then Return "1900-1-1"
        If IsDBNull(Row) Then Return "1900-1-1"
        If Row.ToString = "" Then Return "1900-1-1"
        Try
            Return CType(Row.ToString, Date)
        Catch ex As Exception
            Return "1900-1-1"
        End Try
    End Function

End Class
