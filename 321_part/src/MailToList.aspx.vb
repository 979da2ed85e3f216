Imports System.Data
Imports System.Text
Imports Ajax
Imports MyFile

Partial Class ProcessMail_MailToList
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load builds the three print-mode links and the "more" link from the CID, BatChID,
    ''' Sequence and MailId query values, then sets which controls show. AddModel depends on the
    ''' current step's stop right plus the taken check, and Pm3 depends on the session file suffix.
    ''' A type of "dban" hides the action and print controls. BorrowVisble runs last, so a Borrow
    ''' type overrides every earlier visibility choice.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Utility.RegisterTypeForAjax(GetType(ProcessMail_MailToList))
        Pm1.NavigateUrl = "PrintMode/MailViewRpt1.aspx?&CID=" & Request.QueryString("CID") & "&BID=" & Request.QueryString("BatChID")
        Pm2.NavigateUrl = "PrintMode/MailViewRpt2.aspx?CID=" & Request.QueryString("CID") & "&BID=" & Request.QueryString("BatChID")
        Pm3.NavigateUrl = "PrintMode/MailViewRpt3.aspx?CID=" & Request.QueryString("CID") & "&BID=" & Request.QueryString("BatChID")

        '条目的更多
        Me.MailListMore.HRef = "MailToList_more.aspx?CID=" & Request.QueryString("CID") & "&BatChID=" & Request.QueryString("BatChID") & "&Sequence=" & Request.QueryString("Sequence") & "&MailId=" & Request.QueryString("MailId")

        ' The same MailID query value is used for three MailSession reads: the current step name,
        ' the taken value and the process state of the person the mail was passed to.
        Dim Task As New GARRAVEX.ProcessMail.MailSession
        Dim Pro As String = Task.GetProcess(Request.QueryString("MailID")) '取步骤
        Dim ManID As Integer = 0 '处理人
        Dim Take As String = Task.GetTaken(Request.QueryString("MailID"))
        Dim PState As Integer = Task.GetProcessState(Request.QueryString("MailID")) '获取转入人处理状态


        ' An empty taken value leaves ManID at 0, which HasTakenRight accepts because 0 is below
        ' 2. A non-numeric value makes CInt throw.
        If Take <> String.Empty Then
            ManID = CInt(Take)
        End If
        ' AddModel shows only when GetProcessRight gives the step code 3 or 4, the mail type does
        ' not contain "Borrow", and the taken value is below 2. For example, taken "1" with code 4
        ' shows it, while taken "2" hides it whatever the code.
        If HasProcessStopRight(Request.QueryString("MailID"), Pro) And HasTakenRight(ManID) Then
            Me.AddModel.Visible = True
        Else
            Me.AddModel.Visible = False
        End If

        Dim md As New GARRAVEX.ProcessMail.MailBase
        Dim Receiver As String = md.GetMailTo(Request.QueryString("CID"), Request.QueryString("BatChID")).Rows(0).Item("Receiver").ToString
        ' Pm3 is only changed when the session holds a FileSuffix; otherwise it keeps its markup
        ' default. Both sides are lower-cased, so ".HTML" also shows it.
        If Not Session("FileSuffix") Is Nothing Then
            Dim FileSuf As String = Session("FileSuffix")
            If FileSuf.ToLower = ".htm" Or FileSuf.ToLower = ".html" Then
                Me.Pm3.Visible = True
            Else
                Me.Pm3.Visible = False
            End If
        End If

        ' "dban" hides controls through the CSS display style rather than Visible, so they are
        ' still rendered into the page, just not displayed.
        If Request.QueryString("type") = "dban" Then
            Me.AddModel.Style.Add("display", "none")
            Me.saveModel.Style.Add("display", "none")
            Me.Pm1.Style.Add("display", "none")
            Me.Pm2.Style.Add("display", "none")
            Me.Pm3.Style.Add("display", "none")
        End If

        ' Called after all other visibility settings so that a Borrow type wins over the AddModel
        ' and Pm3 decisions above.
        BorrowVisble()
    End Sub
    ''' <summary>
    ''' 借阅类型隐藏添加，编辑，终止。条目的打印
    ''' </summary>
    ''' <remarks></remarks>
    Sub BorrowVisble()
        ' The mail's Tel string is parsed by ArrayValue and its "type" item is read. Any type
        ' containing "Borrow" (a case-sensitive match) sets Visible to False on add, save and all
        ' three print links, which also stops them from rendering.
        Dim str As String = String.Empty
        Dim ses As New GARRAVEX.ProcessMail.MailSession
        Dim s As New GARRAVEX.DbFun.ArrayValue(ses.GetTel(Request.QueryString("MailId").ToString))
        str = s.MyItem("type")
        If str.Contains("Borrow") Then
            Me.AddModel.Visible = False
            Me.saveModel.Visible = False
            Me.Pm1.Visible = False
            Me.Pm2.Visible = False
            Me.Pm3.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The first test passes when the step has stop rights and ProcessState is below 2, or when the
    ''' step name is "提交" regardless of rights or state. The Borrow check below matters mainly for
    ''' the "提交" branch, because HasProcessStopRight already refuses Borrow types. Example: Pro "提交"
    ''' with ProcessState 3 still returns True unless the type contains "Borrow".
    ''' </summary>
    Public Function HasStopRig(ByVal MaiId As Long, ByVal Pro As String, ByVal ProcessState As Integer) As Boolean
        If (HasProcessStopRight(MaiId, Pro) And ProcessState < 2) Or Pro = "提交" Then

        Else
            Return False
        End If
        Dim str As String = String.Empty
        Dim ses As New GARRAVEX.ProcessMail.MailSession
        Dim s As New GARRAVEX.DbFun.ArrayValue(ses.GetTel(MaiId))
        str = s.MyItem("type")
        If str.Contains("Borrow") Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Same shape as HasStopRig, but it uses the add right (codes 1 or 4) in place of the stop
    ''' right. The empty Then branch lets a passing mail fall through to the Borrow check.
    ''' </summary>
    Public Function HasAddRig(ByVal MaiId As Long, ByVal Pro As String, ByVal ProcessState As Integer) As Boolean
        If (HasProcessAddRight(MaiId, Pro) And ProcessState < 2) Or Pro = "提交" Then
        Else
            Return False
        End If
        Dim str As String = String.Empty
        Dim ses As New GARRAVEX.ProcessMail.MailSession
        Dim s As New GARRAVEX.DbFun.ArrayValue(ses.GetTel(MaiId))
        str = s.MyItem("type")
        If str.Contains("Borrow") Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' 获取所有处理人的ProName 
    ''' </summary>
    ''' <param name="Cid">当前文件ID</param>
    ''' <param name="Bid">批次ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
       Public Function GetPro(ByVal Cid As Long, ByVal Bid As Integer) As String
        ' For each sequence from 1 up to the Sequence of the last row as the table returns it,
        ' this takes the first matching row and appends "Process&Sequence&ProcessState#". For
        ' example, steps A (state 0) and B (state 1) give "A&1&0#B&2&1" once the trailing "#" is
        ' cut off at the end.
        Dim Listsq As New GARRAVEX.ProcessMail.MailBase
        Dim dt1 As DataTable = Listsq.GetMailTo(Cid, Bid)
        Dim str As String = String.Empty
        For Sequence As Integer = 1 To dt1.Rows(dt1.Rows.Count - 1).Item("Sequence")
            Dim dr5 As DataRow() = dt1.Select("Sequence=" & Sequence.ToString)
            str += dr5(0).Item("Process") & "&" & Sequence.ToString & "&" & dr5(0).Item("ProcessState") & "#"
        Next
        ' Drops the final "#" separator. The result stays empty when the loop appends nothing.
        If str.Length > 0 Then
            str = str.Substring(0, str.Length - 1)
        End If
        Return str
    End Function
    ''' <summary>
    ''' 获取当前所在步骤
    ''' </summary>
    ''' <param name="MailId">信件ID</param>
    ''' <returns></returns>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
   Public Function GetYouPro(ByVal MailId As Long) As String
        ' Returns the mail's current sequence number as text for the client script.
        Dim Task As New GARRAVEX.ProcessMail.MailSession
        Return Task.GetSequence(MailId).ToString
    End Function
    ''' <summary>
    ''' 获取当前文件的处理人
    ''' </summary>
    ''' <param name="Cid">当前文件ID</param>
    ''' <param name="Bid">批次ID</param>
    ''' <returns>Results(0)代表所有步骤  Results(1)代表加载的表格，一个步骤一个表格 ，一个表格10条数据(暂定)，Results(2)描述加载的信件数</returns>
    ''' <remarks></remarks>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
      Public Function GetMaito(ByVal Cid As Long, ByVal Bid As Integer, ByVal MailId As Long) As String()
        ' Returns four strings for the client. Index 0 is the step list in GetPro's format. Index
        ' 1 is the paged HTML of every step from Getapage. Index 2 is the compact message boxes.
        ' Index 3 is the sequence of the viewer's own mail.
        Dim Listsq As New GARRAVEX.ProcessMail.MailBase
        Dim dt1 As DataTable = Listsq.GetMailTo(Cid, Bid)
        ' The loop bound below is read from this view sorted by Sequence ascending, so its last
        ' item gives the highest sequence number even when the table rows arrive unordered.
        Dim dt As New DataView(dt1, "", "Sequence ASC", DataViewRowState.CurrentRows) '排序
        ' Results(3) declares upper bound 3, so the array has four elements, indices 0 through 3.
        Dim Results(3) As String
        Dim SAllpro As String = String.Empty '所有步骤
        Dim Center As Integer = 0
        Dim StrAllpV As String = String.Empty
        Dim Tr As String = String.Empty
        ' Sequence numbers with no rows are skipped by the dr5.Length check, so gaps in numbering
        ' add nothing to any result.
        For Sequence As Integer = 1 To dt.Item(dt.Count - 1).Item("Sequence") '从流程1一直到最后
            Dim dr5 As DataRow() = dt1.Select("Sequence=" & Sequence.ToString)
            If dr5.Length > 0 Then
                ' Each step's table gets its own id, "ProTable" plus the sequence, and a page size
                ' of 5 rows.
                SAllpro += Getapage("ProTable" & Sequence, dr5, 5, MailId, Cid)  '表格的禁用和启用
                StrAllpV += dr5(0).Item("Process") & "&" & Sequence.ToString & "&" & dr5(0).Item("ProcessState") & "#"
                Tr += "<div id='MessBox" & Sequence & "'><table  border='0' cellspacing='0' cellpadding='0' width='100%' style='font-size:12px'>"
                ' Each message box shows at most 10 rows and then a "..." row. With 12 rows,
                ' Rowlength is 9, so rows 0 to 9 are shown followed by "...". With 3 rows,
                ' Rowlength is 2 and all three appear with an empty last row.
                Dim Rowlength As Integer = IIf(dr5.Length > 10, 9, dr5.Length - 1)  '判断最大10行
                Dim dot As String = IIf(dr5.Length > 10, "...", "")
                For i = 0 To Rowlength
                    ' The full-width colon is placed between Process and ProcessDesc only when a
                    ' description exists.
                    Dim Exco As String = IIf(GetStr(dr5(i).Item("ProcessDesc")) = String.Empty, "", "：")
                    ' The row for the viewer's own mail is drawn in orange and sets Center. If
                    ' several rows match, the last one wins, and Center stays 0 when none match.
                    ' All text cells are HTML-encoded.
                    If MailId = dr5(i).Item("MailId") Then '不能有 if dr(i).item("Sequence")=Sequence and 将（.item("Sequence")=.item(Sequence)）修改.item("Sequence")就控制了正确的Sequence对应 的人有没有
                        Center = dr5(i).Item("Sequence")
                        Tr += "<tr style='color:#FF6600;'><td>" & System.Web.HttpUtility.HtmlEncode(GetStr(dr5(i).Item("Receiver"))) & "</td><td>" & "&nbsp;&nbsp;" & System.Web.HttpUtility.HtmlEncode(GetStr(dr5(i).Item("Process"))) & Exco & System.Web.HttpUtility.HtmlEncode(GetStr(dr5(i).Item("ProcessDesc"))) & "</td></tr>"
                    Else
                        Tr += "<tr><td>" & System.Web.HttpUtility.HtmlEncode(GetStr(dr5(i).Item("Receiver"))) & "</td><td>" & "&nbsp;&nbsp;" & System.Web.HttpUtility.HtmlEncode(GetStr(dr5(i).Item("Process"))) & Exco & System.Web.HttpUtility.HtmlEncode(GetStr(dr5(i).Item("ProcessDesc"))) & "</td></tr>"
                    End If
                Next
                Tr += "<tr><td colspan='2'>" & dot & "</td></tr>"
                Tr += "</table></div>"
            End If
        Next
        If StrAllpV.Length > 0 Then
            StrAllpV = StrAllpV.Substring(0, StrAllpV.Length - 1)
        End If
        Results(0) = StrAllpV '给 σ（ `Д´*） 处理人 与步骤编号
        Results(1) = SAllpro  '给h 表里面的处理人
        Results(2) = Tr '给σ (ΦДΦ)自动加载的 处理人 与备注
        ' Center is an Integer, so VB converts it to its decimal text when it is stored in the
        ' string array.
        Results(3) = Center  '完成的人审批
        Return Results
    End Function
    ''' <summary>
    ''' 关于意见的分页
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Getapage(ByVal TableName As String, ByVal Dr As DataRow(), ByVal PageSize As Integer, ByVal MailId As Integer, ByVal CId As Integer) As String
        ' PageCount is the ceiling of rows over page size. For example, 12 rows with size 5 gives
        ' 12 \ 5 = 2, plus 1 for the remainder of 2, so 3 pages. Dr(0) is read below, so at least
        ' one row is required, which GetMaito ensures.
        Dim sb As StringBuilder = New StringBuilder
        Dim showStr As String = String.Empty
        Dim PageCount As Integer = Dr.Length \ PageSize
        If (Dr.Length Mod PageSize > 0) Then
            PageCount = PageCount + 1
        End If
        ' The header text comes from the first row's MailType. "11" means any one person's
        ' handling moves the flow on; any other value means every person must submit an annotation
        ' first.
        Dim Show As String = IIf(Dr(0).Item("MailType") = "11", "只要其中一人处理即自动进入下一流程", "所有人提交批注才转入下一流程")
        ' The received time shown on every entry of this step comes from the first row's
        ' MailToTime, not from each row's own time.
        Dim Time As String = GetTimeStr(Dr(0).Item("MailToTime"))
        ' Rights are looked up for the viewer's MailId, not for each row, so every button and
        ' delete link in the table follows the viewer's current step.
        Dim Task As New GARRAVEX.ProcessMail.MailSession
        Dim Pro As String = Task.GetProcess(MailId) '取步骤
        Dim Take As String = Task.GetTaken(MailId)
        Dim PState As Integer = Task.GetProcessState(MailId) '获取转入人处理状态

        ' The edit button is always rendered but hidden by style unless there is an edit right,
        ' the taken check passes, and the step's first row is in state 0 with a nonzero MailType.
        Dim Display As String = IIf((HasProcessEditRight(MailId, Pro) And HasTakenRight(Take)) And Dr(0).Item("ProcessState") = 0 And Dr(0).Item("MailType") <> 0, "", "display:none;")  '编辑按钮

        '开始拼接内部布局
        sb.AppendLine(String.Format("<div id=""{0}"" >", TableName))

        sb.AppendLine("<table border=""0"" cellspacing=""0"" cellpadding=""0"" width=""100%"">")
        sb.AppendLine("<tr>")
        sb.AppendLine("<td style=""height: 19px"">")
        sb.AppendLine(String.Format("<span style=""position:relative; top:5px;font-weight: bold;"">{0}</span>", "【流程:" & Dr(0).Item("Sequence") & "】"))
        sb.AppendLine(String.Format("<span style=""position:relative; top:5px;"">{0}</span>", Show))
        sb.AppendLine("</td>")
        sb.AppendLine("<td style="""" align=""right"">")
        ' The stop and add buttons are left out of the HTML entirely when their checks fail. The
        ' stop button clicks the StopProcess server control, which posts back to
        ' StopProcess_ServerClick.
        If HasStopRig(MailId, Pro, PState) Then
            sb.AppendLine(String.Format("<input type=""button"" value=""终止流程"" class=""Button"" style=""cursor:hand;"" onclick=""document.getElementById('StopProcess').click();""></input>"))
        End If
        sb.AppendLine(String.Format("<input type=""button"" value=""编辑流程"" class=""Button"" style=""cursor:hand;{0}"" onclick='EditPro();'></input>", Display))

        If HasAddRig(MailId, Pro, PState) Then
            sb.AppendLine(String.Format("<input type=""button"" value=""添加流程"" class=""Button"" style=""cursor:hand;"" onclick='AddPro();'></input>"))
        End If
        sb.AppendLine("</td>")
        sb.AppendLine("</tr>")
        sb.AppendLine("</table>")
        sb.AppendLine("<table border=""0"" cellspacing=""0"" cellpadding=""0"" width=""100%"">")

        sb.AppendLine("<tr><td  style=""background-repeat:repeat-x; background-position-y:center; background-image:url(Images/hr.jpg)"" height=""10px""></td></tr>")
        sb.AppendLine("</table>")


        ' Each page is a div with id "Page" plus the page index. Only page 0 starts visible, and
        ' the pager links switch pages through showpage.
        For i = 0 To PageCount - 1
            sb.AppendLine(String.Format("<div id=""{0}"" style=""{1}"">", "Page" & i, IIf(i = 0, "", "display:none;")))
            For j = 0 To PageSize - 1
                ' c is the row's overall index: page 1, slot 2 gives 1 × 5 + 2 = 7. The loop exits
                ' once c passes the last row, so the final page may hold fewer than PageSize
                ' entries.
                Dim c As Integer = i * PageSize + j
                If Dr.Length - 1 < c Then Exit For

                '背景颜色设置
                Dim StyleBack As String = String.Empty
                If MailId = Dr(c).Item("MailId") Then
                    StyleBack = "color:#FF6600;"
                End If

                Dim BZstr As String = String.Empty
                If GetStr(Dr(c).Item("ProcessDesc")) <> "" Then
                    BZstr = "：" & System.Web.HttpUtility.HtmlEncode(GetStr(Dr(c).Item("ProcessDesc")))
                End If
                sb.AppendLine(String.Format("<div style=""padding:3px;"" >"))
                sb.AppendLine("<table border=""0"" cellspacing=""0"" cellpadding=""0"" width=""100%"" style=""margin-top:8px;"">")
                sb.AppendLine("<tr height=""21"">")
                sb.AppendLine(String.Format("<td style=""{0}"" >", StyleBack))
                ' The minus icon toggles the annotation table whose id is "Kt" plus the row's
                ' MailID. That table is built further down in this same iteration.
                sb.AppendLine(String.Format("<img src=""images/Tree/minus.gif"" align=""absmiddle"" onclick=""MailMessBox(this,'Kt" & Dr(c).Item("MailID") & "');"" style=""cursor:hand;""/>"))
                sb.AppendLine(String.Format("<img src=""images/Author_OK.gif"" align=""absmiddle""/><b>{0}</b>", System.Web.HttpUtility.HtmlEncode(GetStr(Dr(c).Item("Receiver")))))
                sb.AppendLine("</td>")
                sb.AppendLine("<td style="" "">")
                sb.AppendLine(String.Format("【{1}{2}】", Dr(c).Item("Receiver"), System.Web.HttpUtility.HtmlEncode(GetStr(Dr(c).Item("Process"))), BZstr))
                sb.AppendLine("</td>")
                sb.AppendLine("<td style="""">")
                sb.AppendLine(String.Format("<span>短信:{0}</span>", SmsStr(Dr(c).Item("SMS"))))
                sb.AppendLine("</td>")
                sb.AppendLine("<td style="""">")
                sb.AppendLine(String.Format("<span>转发:{0}</span>", GetFZright(Dr(c).Item("Tel").ToString)))
                sb.AppendLine("</td>")
                sb.AppendLine("<td style="" "">")
                sb.AppendLine(String.Format("<span>处理时限:{0}</span>", GetIsAnswer(Dr(c).Item("IsAnswer"))))
                sb.AppendLine("</td>")
                sb.AppendLine("<td style="" "" align=""right"">")
                ' The delete span gets either an onclick calling DelmailTo with the row's sequence
                ' and MailID, or a bare "disabled" attribute. The condition matches the delete
                ' icon test below, and DelMailTo re-checks everything on the server.
                Dim DelPro As String = IIf((HasProcessEditRight(MailId, Pro) And HasTakenRight(Take)) And Dr(c).Item("ProcessState") = 0 And Dr(c).Item("MailType") <> 0, "onclick='DelmailTo(" & Dr(c).Item("Sequence") & "," & Dr(c).Item("MailID") & ");'", "disabled")
                Dim DelProText As String = String.Empty
                ' The shown text follows a priority: first the delete icon when deletion is
                ' allowed, then "cancelled" for state 3, then "terminated" for state 4, and "-"
                ' otherwise.
                If (HasProcessEditRight(MailId, Pro) And HasTakenRight(Take)) And Dr(c).Item("ProcessState") = 0 And Dr(c).Item("MailType") <> 0 Then
                    DelProText = "<img src=""Images/close-1.gif"" title=""删除""  align=""absmiddle""/>"
                ElseIf Dr(c).Item("ProcessState") = 3 Then
                    DelProText = "被取消"
                ElseIf Dr(c).Item("ProcessState") = 4 Then
                    DelProText = "被终止"
                Else
                    DelProText = "-" '可以修改图片
                End If

                sb.AppendLine(String.Format("<span  style=""cursor:hand;"" {0}>{1}</span>", DelPro, DelProText))
                sb.AppendLine("</td>")
                sb.AppendLine("</tr>")
                sb.AppendLine("</table>")
                sb.AppendLine("</div>")


                sb.Append("<table cellpadding=""0"" cellspacing=""0"" width=""680"" style=""margin:3px;margin-left:20px;border: gray 1px dashed;background-color:#f8f8f8;padding:5px;"" id=""Kt" & Dr(c).Item("MailID") & """>")
                sb.Append("<tr><td valign=""top"" width=""30""><img src=""Images/fuhao11.gif""></td><td width=""620"">")
                Dim CounterSign As String = String.Empty
                sb.AppendLine("<div style=""margin:5px"">")
                ' An empty DayBookID shows a "not yet annotated" marker. Otherwise the annotation
                ' text comes from GetDayBookFileStr. A non-empty AUID adds a red line naming the
                ' proxy annotator, converted through CTo_CName and HTML-encoded.
                If GetStr(Dr(c).Item("DayBookID")) = "" Then
                    CounterSign = "【尚未添加批注】"
                Else
                    Dim DayCn As New GARRAVEX.ProcessMail.MailBase
                    CounterSign = "" & DayCn.GetDayBookFileStr(CId, GetStr(Dr(c).Item("DayBookID")))
                    If Dr(c).Item("AUID").ToString <> "" Then
                        Dim Us As New GARRAVEX.UserConn.UserFunction
                        CounterSign = "<font color=""red"" >由 " & System.Web.HttpUtility.HtmlEncode(Us.CTo_CName(Dr(c).Item("AUID"))) & " 代理批注：</font><br>" & CounterSign
                    End If
                End If
                sb.AppendLine(CounterSign)
                sb.AppendLine("</div>")
                sb.Append("</td><td valign=""bottom"" width=""30""><img src=""Images/fuhao22.gif"" align=""right""></td></tr>")
                sb.Append("<tr><td colspan=""3"">")
                sb.AppendLine("<div style=""text-align:right;color:#999999;"" width=""100%"""">")
                sb.AppendLine(String.Format("<span style=""margin-right:20px;"">收到时间:{0}</span>", Time))
                Dim ReTime As String = String.Empty
                ' Re_Time is formatted only when it has text. DBNull gives empty text, which shows
                ' the "not yet handled" marker.
                If Dr(c).Item("Re_Time").ToString <> "" Then
                    ReTime = GetTimeStr(Dr(c).Item("Re_Time"))
                Else
                    ReTime = "【尚未处理】"
                End If
                sb.AppendLine(String.Format("处理时间:{0}", ReTime))
                sb.AppendLine("<img src=""Images/back.gif"" />")
                sb.AppendLine("</div>")
                sb.Append("</td></tr>")
                sb.Append("</table>")
            Next
            sb.AppendLine("</div>")
            ' The condition holds for every page, because the ceiling in PageCount keeps each
            ' page's first index below Dr.Length. As a result, every page gets a numbered link.
            If Dr.Length > (i * PageSize) Then
                showStr = showStr + "<a onclick=showpage(this,'Page" & i & "') id='pageno' onmouseover=this.style.background='#000';this.style.cursor='hand'; onmouseout=this.style.background='#666'>" & (i + 1).ToString + "</a>"
            End If
        Next
        ' The pager is emitted only when there is more than one page. With 5 rows or fewer, no
        ' links appear.
        If PageCount > 1 And Dr.Length > PageSize Then
            sb.AppendLine("<Div>")
            sb.AppendLine(showStr)
            sb.AppendLine("</Div>")
        End If
        ' Closes the outer div that carries TableName as its id.
        sb.AppendLine("</div>")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 获得转发权限
    ''' </summary>
    ''' <param name="Tel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFZright(ByVal Tel As String) As String
        ' ZFright "1" maps to department-only forwarding and "2" to no forwarding. Any other
        ' value, including a missing or empty item, maps to free forwarding.
        Dim ARR As New GARRAVEX.DbFun.ArrayValue(Tel)
        Dim ZFright As String = ARR.MyItem("ZFright")
        If ZFright = "1" Then
            Return "部门转发"
        ElseIf ZFright = "2" Then
            Return "禁止转发"
        Else
            Return "任意转发"
        End If
    End Function
    ''' <summary>
    ''' 判断是否为空
    ''' </summary>
    ''' <param name="Value">任意值</param>
    ''' <returns>返回一个字符串</returns>
    ''' <remarks></remarks>
    Public Function GetStr(ByVal Value As Object) As String
        ' Turns database nulls into an empty string so that the HTML encoding and the emptiness
        ' tests above work on plain text.
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString
        End If
    End Function
    ''' <summary>
    ''' 获得短信状态
    ''' </summary>
    ''' <param name="Sms">短信状态码</param>
    ''' <returns>返回一个字符串</returns>
    ''' <remarks></remarks>
    Public Function SmsStr(ByVal Sms As Integer) As String
        ' Codes 101 and 102 are the completed forms of 1 (notify) and 2 (reply). Any unlisted code
        ' shows as "none", the same as 0.
        Select Case Sms
            Case 0
                Return "无"
            Case 1
                Return "提示"
            Case 2
                Return "回复"
            Case 101
                Return "已提示"
            Case 102
                Return "已回复"
            Case Else
                Return "无"
        End Select
    End Function
    ''' <summary>
    ''' 获得处理时限
    ''' </summary>
    ''' <param name="IsAnswer">处理时限</param>
    ''' <returns>返回一个字符串</returns>
    ''' <remarks></remarks>
    Public Function GetIsAnswer(ByVal IsAnswer As Integer) As String
        ' Any code outside 0 to 4 yields an empty string, so the handling-limit cell shows only
        ' its label.
        Select Case IsAnswer

            Case 0
                Return "可不批注"

            Case 1
                Return "等待批注"

            Case 2
                Return "过期提示"

            Case 3
                Return "每天提示"

            Case 4
                Return "过期取消"

            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' 获取时间字符串
    ''' </summary>
    ''' <param name="Time">需要转换的时间</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTimeStr(ByVal Time As Object) As String
        ' Empty text, which includes DBNull, returns "-". Otherwise the value is converted with
        ' Convert.ToDateTime and shown as long date plus short time in the server's current
        ' culture.
        Dim Str As String = "-"
        If Time.ToString <> "" Then
            Dim d As Date = Convert.ToDateTime(Time)
            Str = d.ToLongDateString & " " & d.ToShortTimeString
        End If
        Return Str
    End Function
    ''' <summary>
    ''' 获得添加权限
    ''' </summary>
    ''' <param name="MailID">信件ID</param>
    ''' <param name="Process">流程步骤</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasProcessAddRight(ByVal MailID As Long, ByVal Process As String) As Boolean
        ' Element 1 of GetProcessRight's array holds the right code. Add is granted for 1 or 4,
        ' edit for 1, 2 or 4, and stop for 3 or 4, so only code 4 grants all three. MailID is used
        ' only for the Borrow check here.
        Dim str As String = String.Empty
        Dim ses As New GARRAVEX.ProcessMail.MailSession
        Dim s As New GARRAVEX.DbFun.ArrayValue(ses.GetTel(MailID))
        str = s.MyItem("type")
        If str.Contains("Borrow") Then
            Return False
        Else
            Dim MailBaseMore As New GARRAVEX.ProcessMail.MailBase_More
            Dim IntR As Integer() = MailBaseMore.GetProcessRight(Process)
            Select Case IntR(1)
                Case 1, 4
                    Return True
                Case Else
                    Return False
            End Select
        End If
    End Function
    ''' <summary>
    ''' 获得编辑权限
    ''' </summary>
    ''' <param name="MailID">信件ID</param>
    ''' <param name="Process">流程步骤</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasProcessEditRight(ByVal MailID As Long, ByVal Process As String) As Boolean
        ' Unlike the add and stop checks, this one reads no mail type, so a Borrow mail can still
        ' pass it. MailID is not read at all.
        Dim MailBaseMore As New GARRAVEX.ProcessMail.MailBase_More
        Dim IntR As Integer() = MailBaseMore.GetProcessRight(Process)
        Select Case IntR(1)
            Case 1, 2, 4
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' 获得终止权限
    ''' </summary>
    ''' <param name="MailID">信件ID</param>
    ''' <param name="Process">流程步骤</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasProcessStopRight(ByVal MailID As Long, ByVal Process As String) As Boolean
        ' Refuses any type containing "Borrow" before the right code is consulted, then grants
        ' stop for codes 3 and 4.
        Dim str As String = String.Empty
        Dim ses As New GARRAVEX.ProcessMail.MailSession
        Dim s As New GARRAVEX.DbFun.ArrayValue(ses.GetTel(MailID))
        str = s.MyItem("type")
        If str.Contains("Borrow") Then
            Return False
        Else
            Dim MailBaseMore As New GARRAVEX.ProcessMail.MailBase_More
            Dim IntR As Integer() = MailBaseMore.GetProcessRight(Process)
            Select Case IntR(1)
                Case 3, 4
                    Return True
                Case Else
                    Return False
            End Select
        End If
    End Function
    ''' <summary>
    ''' 获得转出人处理状态
    ''' </summary>
    ''' <param name="Taken">转出人ID可为空值的值</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasTakenRight(ByVal Taken As Object) As Boolean
        ' Accepts Nothing-free values whose text is empty, such as DBNull or "", as 0. Numeric
        ' values below 2 pass and 2 or more fail, for example "1" passes and "3" fails.
        Dim ManID As Integer = 0
        If Taken.ToString <> String.Empty Then
            ManID = Convert.ToInt32((Taken))
        End If
        If ManID < 2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 根据序号删除 收件人
    ''' </summary>
    ''' <param name="Cid">当前文件ID</param>
    ''' <param name="Bid">批次ID</param>
    ''' <param name="Seq">步骤</param>
    ''' <param name="MailId">当前文件ID</param>
    ''' <remarks></remarks>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Sub DelMailTo(ByVal Cid As Long, ByVal Bid As Integer, ByVal Seq As Integer, ByVal MailId As Integer)
        ' The server-side guard does not rely on the rendered button. The caller must own at least
        ' one row, matched by UID, whose step has edit rights and passes the taken check. The
        ' target row must also match Sequence and MailID, be in state 0 and have a nonzero
        ' MailType; otherwise the Sub returns without deleting.
        Dim Maillist As New GARRAVEX.ProcessMail.MailBase
        Dim Steps As DataTable = Maillist.GetMailTo(Cid, Bid)
        Dim CanDel As Boolean = False
        For Each Own As DataRow In Steps.Select("UID=" & Maillist.UserUID)
            If HasProcessEditRight(Own("MailID"), GetStr(Own("Process"))) And HasTakenRight(Own("Taken")) Then CanDel = True
        Next
        ' Example: Seq 2 and MailId 15 proceed only if some row has Sequence=2, MailID=15,
        ' ProcessState=0 and MailType other than 0.
        If Not CanDel Or Steps.Select("Sequence=" & Seq & " And MailID=" & MailId & " And ProcessState=0 And MailType<>0").Length = 0 Then Exit Sub
        Maillist.DelMailtoBatchSequence(Cid, Bid, Seq, MailId)
    End Sub

    ''' <summary>
    ''' Rights are re-read from fresh session data for the query MailID, so a stale button cannot
    ''' stop a flow the viewer no longer may stop.
    ''' </summary>
    Protected Sub StopProcess_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles StopProcess.ServerClick
        Dim StopTask As New GARRAVEX.ProcessMail.MailSession
        Dim StopMailId As Long = CLng(Request.QueryString("MailID"))
        If Not HasStopRig(StopMailId, StopTask.GetProcess(StopMailId), StopTask.GetProcessState(StopMailId)) Then
            Exit Sub
        End If
        Dim Maillist As New GARRAVEX.ProcessMail.MailBase
        Dim dt As DataTable = Maillist.GetMailTo(Request.QueryString("CID"), Request.QueryString("BatChID"))
        ' Every row in state 0 or 1 triggers an update of its whole sequence to state 4. A
        ' sequence with several pending rows is therefore updated once per such row, while rows
        ' already in other states are left untouched.
        For i = 0 To dt.Rows.Count - 1
            If dt.Rows(i).Item("ProcessState").ToString = "0" Or dt.Rows(i).Item("ProcessState").ToString = "1" Then
                Maillist.UpdateProcessState(Request.QueryString("CID"), Request.QueryString("BatChID"), dt.Rows(i).Item("Sequence"), 4)
            End If
        Next
        ' The script alerts success, then sets the opener's AddFlag to 2 and submits its form
        ' unless that flag's ptype is "fl". A script error closes the window, and the window is
        ' closed afterwards in either case. Response.End stops the rest of the page from
        ' rendering.
        Response.Write("<script>alert('流程成功终止!');</script>")
        Response.Write("<script>try{var type=parent.window.opener.document.all(""AddFlag"").getAttribute(""ptype"");" & vbCrLf)
        Response.Write("if(type!=""fl""){parent.window.opener.document.all(""AddFlag"").value=2;" & vbCrLf)
        Response.Write("parent.window.opener.document.forms[0].submit();}" & vbCrLf)
        Response.Write("}catch(e){parent.window.close();}parent.window.close();</script>")
        Response.End()
    End Sub
End Class
