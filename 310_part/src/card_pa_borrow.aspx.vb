Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClTo_P
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class Property_Card_Pa_Borrow
    Inherits System.Web.UI.Page

    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Print As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected Title As System.Web.UI.WebControls.Label
    Protected WithEvents CheckBoxList1 As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents ChList As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Input_BorrowId As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Mode As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Borrower As System.Web.UI.WebControls.TextBox
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents RangeValidator1 As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents Bo_Time As System.Web.UI.WebControls.TextBox
    Protected WithEvents Ratifier As System.Web.UI.WebControls.TextBox
    Protected WithEvents RangeValidator2 As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents Re_Time As System.Web.UI.WebControls.TextBox
    Protected WithEvents cekJB1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cekJB2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cekBO1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cekBO2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents setTable As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents butSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents JavascriptLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Form_PaBo As System.Web.UI.HtmlControls.HtmlForm


    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub


    ''' <summary>
    ''' Identifier passed to GetPapers, Cls_AddBorrow, the catalog lookup and the prompt records. It
    ''' is refilled from the query string on every request, postbacks included, so each handler uses
    ''' the value from the URL rather than view state.
    ''' </summary>
    Dim CID As Long
    ''' <summary>
    ''' Connection opened by Borrow and reused by both GetUsr overloads, so GetUsr only works after
    ''' Borrow has assigned it. It is closed in Borrow and again in Page_Unload if still set.
    ''' </summary>
    Dim cnn As SqlConnection
    Protected BorrowID As Int32


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registers the page type so that client script can call the AjaxMethod GetUID.
        Ajax.Utility.RegisterTypeForAjax(GetType(Property_Card_Pa_Borrow))
        SetPageNoCache()
        CID = Request.QueryString("CID")
        BorrowID = Request.QueryString("BorrowID")
        ' On first load only, the borrow date is set to today and the return date to one month
        ' later. The id box is seeded from the query string, and the confirmation list and print
        ' link stay hidden until the first submit.
        If Not Page.IsPostBack Then
            Bo_Time.Text = Now.ToShortDateString()
            Re_Time.Text = Now.AddMonths(1).ToShortDateString()
            Input_BorrowId.Value = BorrowID
            ChList.Style.Add("display", "none")
            Print.Style.Add("display", "none")
        End If
        butSubmit.Attributes.Add("class", "forbutton")
        Bo_Time.Attributes.Add("onblur", "TestIsDate(this)")
        Re_Time.Attributes.Add("onblur", "TestIsDate(this)")
        ' These client handlers keep each checkbox pair consistent. Checking the second box also
        ' checks the first, and unchecking the first clears the second. So the second option,
        ' which sets Promint2 and PromCHR2 in Borrow, never applies without the first.
        cekJB2.Attributes.Add("onclick", "javascript:if(this.checked)cekJB1.checked=true")
        cekBO2.Attributes.Add("onclick", "javascript:if(this.checked)cekBO1.checked=true")
        cekJB1.Attributes.Add("onclick", "javascript:if(!this.checked)cekJB2.checked=false")
        cekBO1.Attributes.Add("onclick", "javascript:if(!this.checked)cekBO2.checked=false")
    End Sub


    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        Dim ids As ArrayList = GetBorrowIds(Input_BorrowId.Value)
        ' Submit runs in two passes. While the checklist is empty, it builds the confirmation list
        ' and hides the form table. On the next submit the list has items, so each checked
        ' sequence is borrowed and the dialog is closed.
        If (CheckBoxList1.Items.Count = 0) Then
            ChList.Style.Add("display", "")
            Print.Style.Add("display", "")
            setTable.Style.Add("display", "none")
            Dim dt As DataTable = GetPapers(CID)
            For Each id As Integer In ids
                Dim li As New ListItem
                li.Text = "顺序:" + id.ToString()
                li.Value = id

                ' Only the first row whose Sequence equals the id is examined below.
                Dim rows As DataRow() = dt.Select("Sequence=" + id.ToString())

                ' An item is pre-selected only when a row exists, its State equals the
                ' normal-state text, and its Borrower is null or empty. Otherwise the item is
                ' disabled, left unselected, and the reason is appended to its text. For example,
                ' id 5 with a non-empty Borrower is shown as already lent.
                If rows.Length = 0 Then
                    li.Selected = False
                    li.Text += "(不存在)"
                    li.Enabled = False
                Else
                    Dim dstBorrower As String = IIf(IsDBNull(rows(0)("Borrower")) = True, "", rows(0)("Borrower"))
                    Dim dstState As String = rows(0)("State")
                    If dstState <> "正常" Then
                        li.Selected = False
                        li.Text += "(" + dstState + ")"
                        li.Enabled = False
                    ElseIf dstBorrower <> "" Then
                        li.Selected = False
                        li.Text += "(已经借出)"
                        li.Enabled = False
                    Else
                        li.Selected = True
                    End If
                End If

                Me.CheckBoxList1.Items.Add(li)
            Next
            Title.Text = "借阅确认单"
        Else
            ' Each selected item gets its own Borrow call, and each call opens and closes its own
            ' connection.
            For Each li As ListItem In CheckBoxList1.Items
                If li.Selected Then
                    Borrow(li.Value)
                End If
            Next
            ' The written script clears the parent's iframe source, then returns CID as the
            ' dialog's return value and closes the window.
            Response.Write("<Script>parent.GetdialogArguments().document.all('IFRAME_jyqd').src=''</Script>")
            Response.Write("<Script>parent.returnValue=" + CID.ToString() + ";parent.closeWin()</Script>")
        End If
    End Sub

    ''' <summary>
    ''' Opens a connection through UserConn and passes it with the CID to Cls_GetPapers.
    ''' butSubmit_Click filters the resulting table by Sequence.
    ''' </summary>
    Function GetPapers(ByVal CID As Long) As DataTable
        Dim cnn As SqlClient.SqlConnection
        Dim _getconn As New GARRAVEX.UserConn.UserConn
        cnn = _getconn.GetSqlDBconn
        Dim clsGP As New ZaltaTro.ClTo_G.Cls_GetPapers
        clsGP.CID = CID
        GetPapers = clsGP.GetPapers(cnn)
    End Function

    ''' <summary>
    ''' Puts the delimiter only between items, so ["1","2","3"] with "," gives "1,2,3". An empty
    ''' list gives an empty string.
    ''' </summary>
    Function ArrayToString(ByVal Arr As ArrayList, ByVal DeliMiter As String) As String
        Dim tempString As String = String.Empty
        Dim index As Integer = 0
        For Each obj As String In Arr
            If index <> 0 Then
                tempString = tempString + DeliMiter
            End If
            tempString = tempString + obj
            index += 1
        Next
        Return tempString
    End Function


    ''' <summary>
    ''' Adds one borrow record for the sequence, then optionally adds prompt records for the handler
    ''' and for the borrower. The connection is closed on both success and failure, and any
    ''' exception is rethrown unchanged.
    ''' </summary>
    Private Sub Borrow(ByVal nBorrowID As Integer)
        Dim clsBorrow As New Cls_AddBorrow
        Dim BorrowSub As New ClsPub
        Dim BorrowID As Integer
        cnn = BorrowSub.cnQuatatix
        Try
            With clsBorrow
                .CID = CID
                .Sequence = nBorrowID
                .Mode = Mode.SelectedValue
                .Borrower = Borrower.Text
                .Address = Address.Text
                .Bo_Time = Bo_Time.Text
                .Ratifier = Ratifier.Text
                .Description = ""
                ' The new record's ID comes from the first returned row and is stored in Promint3,
                ' so each prompt refers to this borrow.
                BorrowID = .AddBorrow(cnn).Rows(0)("ID")
            End With
            If cekJB1.Checked Or cekBO1.Checked Then

                Dim catalog As DataTable
                Dim clsPrompt As New ZaltaTro.ClTo_P.Cls_PromptInfo
                BorrowSub.Gca.CID = CID
                catalog = BorrowSub.Gca.GetCatalog(cnn)

                clsPrompt.Action = "ADD"
                clsPrompt.CID = CID
                clsPrompt.OperUID = ClsPub.OperationUid
                clsPrompt.Promint1 = 9
                clsPrompt.Promint3 = BorrowID
                ' The prompt starts at the typed return date combined with the current time of
                ' day. EndTime is three months after that start.
                clsPrompt.StartTime = Re_Time.Text & " " & Date.Now.ToLongTimeString()
                clsPrompt.EndTime = clsPrompt.StartTime.AddMonths(3)

                ' The operator is looked up by UID. With no matching user, an alert is written and
                ' no handler prompt is added. The description includes the catalog Subject, the
                ' borrower name and the operator's YDDH value.
                If cekJB1.Checked Then
                    Dim usr As DataRow = GetUsr(ClsPub.OperationUid)
                    If usr Is Nothing Then
                        Response.Write("<Script>alert('本系统中还没有此经办人账号,无法提醒!')</Script>")
                    Else
                        clsPrompt.Decription = "《" & catalog.Rows(0).Item("Subject") & "》借阅已到期，借阅人：" & Borrower.Text & "," & "联系电话：" & usr.Item("YDDH")
                        clsPrompt.AdminUID = usr.Item("UID")
                        ' Promint2 and PromCHR2 are set here only when cekJB2 is checked.
                        ' Otherwise they keep whatever the prompt object already holds.
                        If cekJB2.Checked Then
                            clsPrompt.Promint2 = 1
                            clsPrompt.PromCHR2 = IIf(IsDBNull(usr.Item("YDDH")) = True, "", usr.Item("YDDH"))
                        End If
                        clsPrompt.PromptInfo(cnn)
                    End If
                End If

                ' The borrower prompt reuses the same clsPrompt, so fields such as AdminUID carry
                ' over from the handler prompt unless they are overwritten. Promint2 and PromCHR2
                ' are therefore reset explicitly. A borrower name with no matching user adds no
                ' prompt.
                If cekBO1.Checked Then
                    clsPrompt.Decription = "文件借阅已到期!"
                    Dim usr As DataRow = GetUsr(Borrower.Text)
                    If Not usr Is Nothing Then
                        clsPrompt.Decription = "你所借阅的《" & catalog.Rows(0).Item("Subject") & "》已到期，请归还，谢谢！"
                        clsPrompt.AdminUID = usr.Item("UID")
                        If cekBO2.Checked Then
                            clsPrompt.Promint2 = 1
                            clsPrompt.PromCHR2 = IIf(IsDBNull(usr.Item("YDDH")) = True, "", usr.Item("YDDH"))
                        Else
                            clsPrompt.Promint2 = 0
                            clsPrompt.PromCHR2 = Nothing
                        End If

                        clsPrompt.PromptInfo(cnn)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Closing the connection before the bare Throw lets the caller see the original
            ' exception and stack.
            If Not cnn Is Nothing Then
                cnn.Close()
            End If
            Throw
        End Try

        If Not cnn Is Nothing Then
            cnn.Close()
        End If

    End Sub

    ''' <summary>
    ''' Looks up a user by name with Mode 0 on the shared cnn and returns the first row, or Nothing
    ''' if there is none.
    ''' </summary>
    Private Function GetUsr(ByVal tName As String) As DataRow
        Dim clsGU As New ZaltaTro.ClTo_G.Cls_GetUsers
        clsGU.Mode = 0
        clsGU.Name = tName
        Dim dt As DataTable = clsGU.GetUsers(cnn)
        If (dt.Rows.Count > 0) Then
            Return dt.Rows(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The integer overload passes the UID through Mode with an empty name and returns the first
    ''' row or Nothing.
    ''' </summary>
    Private Function GetUsr(ByVal UID As Integer) As DataRow
        Dim clsGU As New ZaltaTro.ClTo_G.Cls_GetUsers
        clsGU.Mode = UID
        clsGU.Name = ""
        Dim dt As DataTable = clsGU.GetUsers(cnn)
        If (dt.Rows.Count > 0) Then
            Return dt.Rows(0)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Can be called from client script. It returns 0 when no user has the name, because UID keeps
    ''' its default value. The connection from cnQuatatix is closed after the query.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUID(ByVal tName As String) As Integer
        Dim GetUser As New ClsPub
        Dim UID As Integer
        Dim clsGU As New ZaltaTro.ClTo_G.Cls_GetUsers
        clsGU.Mode = 0
        clsGU.Name = tName
        Dim dt As DataTable = clsGU.GetUsers(GetUser.cnQuatatix)
        If (dt.Rows.Count > 0) Then
            UID = dt.Rows(0).Item("UID")
        End If
        GetUser.cnQuatatix.Close()
        Return UID
    End Function


    ''' <summary>
    ''' Closes the shared connection if Borrow left it set. Closing an already closed SqlConnection
    ''' has no effect.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub

    ''' <summary>
    ''' Full-width characters are narrowed first, so full-width digits, commas and dashes parse too;
    ''' the text is then split on commas. Any piece that throws is skipped. For example, "1-3,7"
    ''' gives 1, 2, 3, 7.
    ''' </summary>
    Private Function GetBorrowIds(ByVal IdsString As String) As ArrayList
        IdsString = StrConv(IdsString, vbNarrow)
        Dim lst As New ArrayList
        Dim temp As String() = Split(IdsString, ",")
        For Each idstring As String In temp
            Try
                ContinuousId(idstring, lst)
            Catch ex As Exception
            End Try
        Next
        GetBorrowIds = lst
    End Function

    ''' <summary>
    ''' A piece with exactly one "-" is an inclusive range; otherwise "~" is tried the same way, and
    ''' a piece with neither is a single id. A range with first greater than last adds nothing, and
    ''' an unparsable bound drops the whole range. An unparsable single id, including an empty
    ''' piece, throws to GetBorrowIds, which skips it.
    ''' </summary>
    Private Sub ContinuousId(ByVal IdsString As String, ByRef Ids As ArrayList)
        Dim temp As String() = Split(IdsString, "-")
        If temp.Length = 2 Then
            Dim first As Integer
            Dim last As Integer
            Try
                first = temp(0)
                last = temp(1)
                For i As Integer = first To last
                    Ids.Add(i)
                Next
            Catch ex As Exception
            End Try
        Else
            temp = Split(IdsString, "~")
            If temp.Length = 2 Then
                Dim first As Integer
                Dim last As Integer
                Try
                    first = temp(0)
                    last = temp(1)
                    For i As Integer = first To last
                        Ids.Add(i)
                    Next
                Catch ex As Exception
                End Try
            ElseIf temp.Length = 1 Then
                Dim nid As Integer = temp(0)
                Ids.Add(nid)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The script opens the print page in a new window with the selected ids, the URL-encoded
    ''' borrower, the borrow date and CID. It runs when the label renders.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        JavascriptLabel.Text = "<script>window.open(""Card_Pa_Borrow_Print.aspx?type=borrow&Ids=" + GetIds() + "&Borrower=" + System.Web.HttpUtility.UrlEncode(Borrower.Text) + "&BorroweDate=" + Bo_Time.Text + "&CID=" & CID & """);</script>"
    End Sub

    ''' <summary>
    ''' Each selected value is followed by a comma, so items 2 and 4 give "2,4,". No selection gives
    ''' an empty string.
    ''' </summary>
    Public Function GetIds() As String
        Dim ids As String = String.Empty
        For Each li As ListItem In CheckBoxList1.Items
            If li.Selected Then
                ids &= li.Value & ","
            End If
        Next
        Return ids
    End Function

End Class
