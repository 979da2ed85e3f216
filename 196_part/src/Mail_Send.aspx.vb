Imports System.Web.UI
Imports GARRAVEX.ProcessMail
Imports GARRAVEX.DbFun
Imports Ajax
#Region "添加编辑流程"
''' <summary>
''' Page for building the recipient "process" list of one mail batch, chosen by the CID and BatChID
''' query values. Page_Load sets up the form and the user tree. The members marked AjaxMethod are
''' called from client script to add, edit and delete recipients, read the highest sequence and
''' return the user picker HTML.
''' </summary>
Public Class ProcessMail_Process_Add
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Title2 As System.Web.UI.WebControls.Label
    Protected WithEvents Checkbox2 As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Checkbox1 As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Select3 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Kdiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents UserGTree1 As Control_UserTree_UserGTree
    Protected WithEvents ProcessControl1 As ProcessMail_ProcessControl
    Protected WithEvents proDes As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Select1 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Days As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Radio4 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio5 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio6 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio3 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Phone As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Receives the script block built by SetUser, but only in edit mode, so the client list is
    ''' refilled with the existing recipients.
    ''' </summary>
    Protected WithEvents JScipt As System.Web.UI.WebControls.Label
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Runs on every request, postbacks included. It registers this type with the Ajax library,
    ''' switches the captions to edit mode when Type is "Ch", and then uses the batch's ZFright
    ''' value to lock the radio choices and narrow the user tree.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without this registration, client script cannot call the AjaxMethod members of this
        ' page.
        Utility.RegisterTypeForAjax(GetType(ProcessMail_Process_Add))
        ' The button disables itself at once. SetDb is then deferred through a zero-delay timeout,
        ' so the disabled state takes effect before the client work starts and a second click
        ' cannot submit again.
        Button1.Attributes.Add("onclick", "this.disabled=true;window.setTimeout(""SetDb();"",0);") '禁止在提交过程中再次提交
        If Request.QueryString("Type") = "Ch" Then '编辑流程
            Me.Title = "编辑流程" : Title2.Text = "编辑流程" : Button1.Value = "流程修改确认" : JScipt.Text = SetUser() : Checkbox2.Checked = True : Checkbox1.Disabled = False
        End If
        ' Only the first recipient row of the batch is read, and its Tel column holds the
        ' key/value data parsed by ArrayValue. A batch with no rows throws here.
        Dim dr As DataRow = (New MailBase).GetMailTo(Request.QueryString("CID"), Request.QueryString("BatChID")).Rows(0)
        Dim CacheStrTo As String = dr("Tel") : Dim ArryStrTo As New ArrayValue(CacheStrTo)
        Dim ZFright As String = ArryStrTo.MyItem("ZFright")
        ' With ZFright "1", Radio4 is locked off and Radio6 is preselected, while Radio5 and
        ' Radio6 stay selectable. With "2", Radio5 is forced and all three are locked. Any other
        ' value leaves the radios as the markup sets them.
        If ZFright = "1" Then
            Radio4.Disabled = True : Radio4.Checked = False : Radio5.Disabled = False : Radio5.Checked = False
            Radio6.Disabled = False : Radio6.Checked = True
        ElseIf ZFright = "2" Then
            Radio4.Disabled = True : Radio4.Checked = False : Radio5.Disabled = True : Radio5.Checked = True
            Radio6.Disabled = True : Radio6.Checked = False
        End If
        ' Tree rows whose CName is 来访者 are filtered out, and clicking a node calls the client
        ' AddUser function.
        UserGTree1._Onclick = "AddUser(obj);" : UserGTree1._RowFilter = "CName<>'来访者'" : UserGTree1._CanGroup = True
        If ArryStrTo.MyItem("ZFright") = "1" Then
            UserGTree1._TopUid = -2 : UserGTree1._CanGroup = True
        End If
    End Sub
    ''' <summary>
    ''' Builds a script block that calls AddUserTo once for each recipient row whose Sequence equals
    ''' the query value, so the edit form redraws those recipients on the client. If no row matches,
    ''' dr(0) throws.
    ''' </summary>
    Function SetUser() As String
        Dim script As String = "<script language='javascript' type='text/javascript' defer>"
        Dim cs As New MailBase : Dim Table As DataTable = cs.GetMailTo(Request.QueryString("CID"), Request.QueryString("BatChID")) : Dim dr() As DataRow = Table.Select("Sequence=" & Request.QueryString("Sequence"))
        ' Only the first matching row decides Checkbox1, checked when its MailType is "11".
        If dr(0).Item("MailType").ToString = "11" Then Checkbox1.Checked = True
        For I As Integer = 0 To dr.Length - 1
            Dim info As New ArrayValue(dr(I).Item("Tel").ToString)
            ' Text columns go through JsStr because they sit inside single quotes. SMS, IsAnswer
            ' and MailId are written bare as numbers. Days goes through Val and the invariant
            ' culture, so 2.5 is always written as "2.5" and never "2,5". An empty ZFright becomes
            ' 0.
            script += "AddUserTo('" & JsStr(dr(I).Item("Process").ToString) & "','" & JsStr(dr(I).Item("receiver").ToString) & "'," & dr(I).Item("SMS").ToString & ",'" & JsStr(dr(I).Item("Mphone").ToString) & "','" & JsStr(dr(I).Item("ProcessDesc").ToString) & "'," & Val(dr(I).Item("Days").ToString).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & dr(I).Item("IsAnswer").ToString & "," & IIf(info.MyItem("ZFright").ToString <> "", info.MyItem("ZFright"), 0) & "," & dr(I).Item("MailId").ToString & ");"
        Next
        Return script & "</script>"
    End Function

    ''' <summary>
    ''' Escapes a value for a single-quoted JavaScript literal inside a script element. Backslash is
    ''' replaced first, so the backslashes added later are not doubled. For example, O'Neil becomes
    ''' O\'Neil, and a "&lt;" becomes \x3c, so "&lt;/script&gt;" in data cannot end the block.
    ''' Nothing gives "".
    ''' </summary>
    Private Function JsStr(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("\", "\\").Replace("'", "\'").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("<", "\x3c").Replace(">", "\x3e")
    End Function

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
     Sub DelMailTo(ByVal Cid As Long, ByVal Bid As Integer, ByVal Seq As Integer, ByVal MailId As Integer)
        ' Deletes the recipient with the given batch, sequence and mail id. Client script calls it
        ' when a row is removed.
        Dim cs As New MailBase : cs.DelMailtoBatchSequence(Cid, Bid, Seq, MailId)
    End Sub

    ''' <summary>
    ''' Returns the full user table, read with the current login's UID and password and Mode 1. The
    ''' connection is closed before the table is returned.
    ''' </summary>
    Function GetUserList() As DataTable
        Dim GARRAVEX As New GARRAVEX.UserConn.UserConn
        Dim m_GetUsers As New ZaltaTro.ClTo_G.Cls_GetUsers
        Dim As_Userbase As DataTable
        m_GetUsers.OperationUid = GARRAVEX.UserUID
        m_GetUsers.Password = GARRAVEX.UserPsw
        m_GetUsers.Mode = 1
        Dim con As System.Data.SqlClient.SqlConnection = GARRAVEX.GetSqlDBconn
        As_Userbase = m_GetUsers.GetUsers(con)
        con.Close()
        Return As_Userbase
    End Function
    ''' <summary>
    ''' 获组成员
    ''' </summary>
    ''' <param name="Uid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetMemberList(ByVal Uid As Integer) As DataTable
        Dim GARRAVEX As New GARRAVEX.UserConn.UserConn
        Dim m_GetUsers As New ZaltaTro.ClTo_G.Cls_GetUsers
        Dim As_Userbase As DataTable
        m_GetUsers.OperationUid = GARRAVEX.UserUID
        m_GetUsers.Password = GARRAVEX.UserPsw
        m_GetUsers.Mode = Uid
        m_GetUsers.Name = "MemberList"
        Dim con As System.Data.SqlClient.SqlConnection = GARRAVEX.GetSqlDBconn
        As_Userbase = m_GetUsers.GetUsers(con)
        con.Close()
        Return As_Userbase
    End Function


    ''' <summary>
    ''' Filters the full user list in memory for Key in any of five columns, sorted by seq.
    ''' </summary>
    Function SearchUserList(ByVal Key As String) As DataTable
        Dim Alldt As DataTable = GetUserList()
        ' Doubling single quotes keeps Key inside the quoted DataView filter literal.
        Key = Replace(Key, "'", "''")
        ' Bracketing [, ], * and % makes LIKE treat them as plain characters, so "50%" becomes
        ' "50[%]" and matches only that literal text. Appending "" turns Nothing into an empty
        ' key, and an empty key matches every row whose columns are non-null.
        Key = System.Text.RegularExpressions.Regex.Replace(Key & "", "[\[\]*%]", "[$0]")
        Dim RowFilter As String = "CName like '*" & Key & "*' or Name like '*" & Key & "*' or Address like '*" & Key & "*' or SZBM like '*" & Key & "*' or DRZW like '*" & Key & "*'"
        Dim myView As New DataView(Alldt, RowFilter, "seq", DataViewRowState.CurrentRows)
        ' The matching rows are copied into a clone with the same schema, so the result is a
        ' separate table that callers can sort and select on.
        Dim dt1 As DataTable = Alldt.Clone
        For i As Integer = 0 To myView.Count - 1
            dt1.Rows.Add(myView(i).Row.ItemArray)
        Next
        Return dt1
    End Function

    ''' <summary>
    ''' 添加收件人
    ''' </summary>
    ''' <param name="Cid"></param>
    ''' <param name="Bid"></param>
    ''' <param name="seq"></param>
    ''' <param name="IsAnswer"></param>
    ''' <param name="MailType"></param>
    ''' <param name="Process"></param>
    ''' <param name="Cname"></param>
    ''' <param name="Days"></param>
    ''' <param name="SMS"></param>
    ''' <param name="Mphone"></param>
    ''' <param name="Pdesc"></param>
    ''' <param name="ZFright"></param>
    ''' <returns></returns>
    ''' <remarks>返回序号 供JS 使用</remarks>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Function AddProcess(ByVal Cid As Long, ByVal Bid As Integer, ByVal seq As Integer, _
    ByVal IsAnswer As Integer, ByVal MailType As Integer, ByVal Process As String, _
    ByVal Cname As String, ByVal Days As String, ByVal SMS As Integer, ByVal Mphone As String, ByVal Pdesc As String, ByVal ZFright As Integer) As Integer

        ' The new recipient's Tel data starts from the first row of the batch, so keys set at
        ' batch level carry over. ZFright is then stored, plus ZFBM (looked up from Cname) when
        ' ZFright is 1, and Readed starts as False.
        Dim fun As New MailBase
        Dim CacheStrTo As String = fun.GetMailTo(Cid, Bid).Rows(0).Item("Tel")
        Dim ArryStrTo As New ArrayValue(CacheStrTo)
        ArryStrTo.Add("ZFright", ZFright)
        If ZFright = 1 Then
            Dim BM As New GARRAVEX.UserConn.UserFunction
            ArryStrTo.Add("ZFBM", BM.GetBM(Cname))
        End If
        ArryStrTo.Add("Readed", False)

        ' The arguments "null", 0, "" and "" are fixed values for every added recipient. The
        ' serialized ArrayValue goes in as the Tel column.
        Dim tablcol As DataTable = fun.AddMailTo(Cid, Bid, seq, "null", IsAnswer, MailType, _
        Process, Cname, Days, SMS, Mphone, 0, "", "", ArryStrTo.WiteTo(), Pdesc)
        ' The returned table is sorted by Sequence, and the last row gives the highest value,
        ' which client script uses for the next entry. For sequences 1, 2 and 3, it returns 3. An
        ' empty table throws.
        Dim ds As New DataView(tablcol, "", "Sequence ASC", DataViewRowState.CurrentRows)
        Return ds.Item(ds.Count - 1).Item("Sequence") '返回序号 供JS 
    End Function

    ''' <summary>
    ''' Updates one recipient by MailId. The existing Tel data is kept, and only ZFright and ZFBM
    ''' are merged in, while Readed is left untouched. Cname is used only for the ZFBM lookup.
    ''' Set1.Update writes the changes, and the return value is always 0.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Function EditProcess(ByVal MailId As Long, ByVal IsAnswer As Integer, ByVal MailType As Integer, ByVal Process As String, ByVal Cname As String, ByVal Days As String, ByVal SMS As Integer, ByVal Mphone As String, ByVal Pdesc As String, ByVal ZFright As Integer) As Integer
        Dim set1 As New SetMailTo(MailId)
        Dim CacheStrTo As String = set1.UpdateMailTo.Tel
        Dim ArryStrTo As New ArrayValue(CacheStrTo)
        ArryStrTo.Add("ZFright", ZFright)
        If ZFright = 1 Then
            Dim BM As New GARRAVEX.UserConn.UserFunction
            ArryStrTo.Add("ZFBM", BM.GetBM(Cname))
        End If
        set1.UpdateMailTo.IsAnswer = IsAnswer : set1.UpdateMailTo.MailType = MailType
        set1.UpdateMailTo.Process = Process : set1.UpdateMailTo.Days = Days : set1.UpdateMailTo.SMS = SMS
        set1.UpdateMailTo.Tel = ArryStrTo.WiteTo()
        set1.UpdateMailTo.Mphone = Mphone : set1.UpdateMailTo.ProcessDesc = Pdesc : set1.Update()
        Return 0
    End Function

    ''' <summary>
    ''' Returns the highest Sequence in the batch, found the same way as in AddProcess. It throws
    ''' when the batch has no rows.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Function GetSeq(ByVal CID As Long, ByVal BID As Integer) As Integer
        Dim cs As New GARRAVEX.ProcessMail.MailBase
        Dim Table As DataTable = cs.GetMailTo(CID, BID)
        Dim ds As New DataView(Table, "", "Sequence ASC", DataViewRowState.CurrentRows)
        Return ds.Item(ds.Count - 1).Item("Sequence")
    End Function

    ''' <summary>
    ''' 获取用户所属部门
    ''' </summary>
    ''' <param name="UserName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getSZBM(ByVal UserName As String) As String
        ' Looks up a user by Name and returns the SZBM of the first matching row. No match, or any
        ' exception along the way, returns "".
        Try
            Dim GARRAVEX As New GARRAVEX.UserConn.UserConn
            Dim m_GetUsers As New ZaltaTro.ClTo_G.Cls_GetUsers
            Dim As_Userbase As DataTable
            m_GetUsers.OperationUid = GARRAVEX.UserUID
            m_GetUsers.Password = GARRAVEX.UserPsw
            m_GetUsers.Name = UserName
            Dim con As System.Data.SqlClient.SqlConnection = GARRAVEX.GetSqlDBconn
            As_Userbase = m_GetUsers.GetUsers(con)
            con.Close() : con = Nothing
            If As_Userbase.Rows.Count > 0 Then
                Return As_Userbase.Rows(0).Item("SZBM").ToString
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary> 获取用户
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
     Function GetUser(ByVal Cid As Long, ByVal Bid As Integer, ByVal Key As String) As String
        ' Builds the HTML for the client user picker: users matching Key, grouped under department
        ' headers, each user a clickable row that calls AddUser.
        Dim AllDT As DataTable = SearchUserList(Key)
        ' Sorting by SZBM first keeps each department's rows together, and the header and closing
        ' logic below depends on that.
        Dim myView As New DataView(AllDT, "", "SZBM,WorkerID,CName Asc", DataViewRowState.CurrentRows)
        Dim html As String = String.Empty : Dim bmstr As String = String.Empty : Dim IsOpen As Boolean = False
        ' A search with 7 rows or fewer shows every group expanded (zu2 icon, table visible). A
        ' larger one shows the groups collapsed (zu1 icon, display:none).
        If myView.Count <= 7 Then
            IsOpen = True
        End If

        Dim fun As New MailBase
        ' The batch's first recipient gives both the ZFright value and the receiver whose
        ' department limits the list when ZFright is "1".
        Dim dr As DataRow = fun.GetMailTo(Cid, Bid).Rows(0)
        Dim cachstrTo As New ArrayValue(dr.Item("Tel").ToString)
        Dim bm As String = getSZBM(dr.Item("Receiver").ToString)

        For i As Integer = 0 To myView.Count - 1 '输出用户列表
            ' Only users with Uid above 10000 and a Name other than "anyone" are listed.
            If CInt(myView(i).Item("Uid")) > 10000 And myView(i).Item("Name").ToString.ToLower <> "anyone" Then
                '权限为1时，不是当前部门的都不加载
                If cachstrTo.MyItem("ZFright") = "1" And bm <> GetStr(myView(i).Item("SZBM")) Then Continue For
                Dim bmstr1 As String = IIf(GetStr(myView(i).Item("SZBM").ToString) = "", "未设置部门", GetStr(myView(i).Item("SZBM")))
                ' A new header opens each time the department label changes. Users without a
                ' department share the label 未设置部门.
                If bmstr <> bmstr1 Then
                    bmstr = bmstr1
                    Dim CountStr As String
                    If GetStr(myView(i).Item("SZBM")) = "" Then
                        CountStr = "-"
                    Else
                        ' The count shown in the header is taken from the whole search table, so
                        ' it can include users that the filters above leave out. Users without a
                        ' department show "-" instead of a count.
                        CountStr = myView.Table.Select("SZBM='" & Replace(GetStr(myView(i).Item("SZBM")), "'", "''") & "'").Length
                    End If
                    If IsOpen Then
                        html += "<ul style='PADDING-RIGHT: 0px; PADDING-LEFT: 0px; PADDING-BOTTOM: 0px; MARGIN: 0px; PADDING-TOP: 0px'>" & _
                        "<li ><span onclick='hiddenList(this);' style='cursor:hand;'><img src='images/zu2.gif'>" & _
                         IIf(GetStr(myView(i).Item("SZBM")) = "", "未设置部门", GetStr(myView(i).Item("SZBM"))) & "&nbsp;(" & CountStr & ")</span>&nbsp;&nbsp;<a  style='cursor:hand;' onclick='AddBM(this);' title='把该部门的人员全部添加到流程列表'>[全选]</a></li>"
                        html += "<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='margin-left:16px;'>"
                    Else
                        html += "<ul style='PADDING-RIGHT: 0px; PADDING-LEFT: 0px; PADDING-BOTTOM: 0px; MARGIN: 0px; PADDING-TOP: 0px'><li ><span onclick='hiddenList(this);' style='cursor:hand;'><img src='images/zu1.gif'>" & _
                        IIf(GetStr(myView(i).Item("SZBM")) = "", "未设置部门", GetStr(myView(i).Item("SZBM"))) & "&nbsp;(" & CountStr & ")</span>&nbsp;&nbsp;<a style='cursor:hand;' onclick='AddBM(this);' title='把该部门的人员全部添加到流程列表'>[全选]</a></li>"
                        html += "<table  border='0' cellspacing='0' cellpadding='0' width='100%' style='margin-left:16px;display:none;'>"
                    End If
                End If
                ' IsMember picks the icon and colour: 0 shows Author_OK16 with the default colour,
                ' and anything else shows Author_OK214 in blue.
                Dim IsMember As Integer = myView(i).Item("IsMember")
                Dim uid As Integer = myView(i).Item("Uid")
                Dim Name As String = GetStr(myView(i).Item("CName"))
                Dim bm1 As String = GetStr(myView(i).Item("SZBM"))
                Dim Phone As String = GetStr(myView(i).Item("YDDH"))
                Dim color As String = IIf(IsMember = 0, "", "color:#0066CC;")
                Dim img As String = IIf(IsMember = 0, "<img src='images/Author_OK16.gif'align='baseline' />&nbsp;", "<img src='images/Author_OK214.gif'align='baseline' />&nbsp;")
                html += "<tr "
                html += "onmouseover=currentcolcr=this.style.backgroundColor;this.style.backgroundColor='#F7F7F7';this.style.cursor='hand'; "
                html += "onmouseout=this.style.backgroundColor=currentcolcr "
                html += "onClick='AddUser(this);'"
                ' These custom attributes carry the user's data to the client AddUser handler.
                html += "IsMember='" & IsMember.ToString & "' Uid='" & uid.ToString & "' CName='" & Name & "' BM='" & bm1 & "' ZW='" & GetStr(myView(i).Item("DRZW")) & "' Phone='" & Phone & "' >"
                html += "<td style='width:120px;padding:0px;'>"
                html += "<div style='margin-bottom:0px; margin-top:0px;'>"
                html += img
                html += "<span style='" & color & "'>"
                html += Name
                html += "</span>"
                html += "</div>"
                html += "</td>"
                html += "<td style='padding:0px;'>"
                html += "<div style='margin-bottom:0px; margin-top:0px;color:#808080;'>"
                html += GetStr(myView(i).Item("DRZW")) & ""
                html += "</div>"
                html += "</td>"
                html += "</tr>"
                ' Looks one row ahead, with the index clamped to the last row so it stays in
                ' range. For 5 rows, at i = 4, NextIndex 5 is clamped to 4.
                Dim LastIndex As Integer = myView.Count - 1 : Dim NextIndex As Integer = i + 1
                Dim NextBm As String = IIf(GetStr(myView(IIf(NextIndex > LastIndex, LastIndex, NextIndex)).Item("SZBM")) = "", "未设置部门", GetStr(myView(IIf(NextIndex > LastIndex, LastIndex, NextIndex)).Item("SZBM")))
                ' Closes the group's table and list after the last row, or when the next row
                ' belongs to another department.
                If i = LastIndex Or bmstr <> NextBm Then
                    html += "</table>"
                    html += "</ul>"
                End If
            End If
        Next
        Return html
    End Function
    ''' <summary>
    ''' Turns DBNull into "" and anything else into its ToString, so empty database fields print as
    ''' nothing.
    ''' </summary>
    Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString
        End If
    End Function
End Class
#End Region
