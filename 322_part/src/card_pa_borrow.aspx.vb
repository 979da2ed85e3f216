' Saves a borrowing record for the item identified by the CID query value and can optionally
' schedule due-date reminders. Page_Load reads CID and BorrowID, fills in default dates on first
' load and wires up client-side checkbox rules. butSubmit_Click inserts the record, takes its new
' ID and, when either reminder box is ticked, fills one prompt object and posts it for the
' operator, the borrower or both. The field cnn is assigned in the click handler and used by both
' GetUsr overloads, so those overloads only work after it is set. The response ends by closing the
' dialog and returning CID.
Imports System.Data.SqlClient
Imports System.Data

Public Class Property_Card_Pa_Borrow
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' CID and BorrowID are read from the query string on every request, postbacks included, so the
    ''' click handler sees the values the dialog was opened with.
    ''' </summary>
    Dim CID As Long
    Dim cnn As SqlClient.SqlConnection
    Protected WithEvents CheckBoxList1 As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents ChList As System.Web.UI.HtmlControls.HtmlGenericControl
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
    Protected WithEvents butSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents setTable As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents Form_PaBo As System.Web.UI.HtmlControls.HtmlForm
    Protected BorrowID As Integer

    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(Property_Card_Pa_Borrow))
        SetPageNoCache()
        CID = Request.QueryString("CID")
        BorrowID = Request.QueryString("BorrowID")
        ' Defaults are set only on first load so that a postback keeps what the user typed. The
        ' return date is one month ahead, and because AddMonths clamps to the month end, January
        ' 31 gives the last day of February.
        If Not Page.IsPostBack Then
            Bo_Time.Text = Now.ToShortDateString
            Re_Time.Text = Now.AddMonths(1).ToShortDateString
            ChList.Visible = False
        End If
        butSubmit.Attributes.Add("class", "forbutton")
        Bo_Time.Attributes.Add("onblur", "TestIsDate(this)")
        Re_Time.Attributes.Add("onblur", "TestIsDate(this)")
        ' These handlers keep each pair consistent in the browser. Ticking the second box also
        ' ticks the first, and unticking the first clears the second.
        cekJB2.Attributes.Add("onclick", "javascript:if(this.checked)cekJB1.checked=true")
        cekBO2.Attributes.Add("onclick", "javascript:if(this.checked)cekBO1.checked=true")
        cekJB1.Attributes.Add("onclick", "javascript:if(!this.checked)cekJB2.checked=false")
        cekBO1.Attributes.Add("onclick", "javascript:if(!this.checked)cekBO2.checked=false")
    End Sub

    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click

        Dim add As New ZaltaTro.ClTo_A.Cls_AddBorrow
        Dim Bn As Integer
        Dim pub As New ClsPub
        cnn = pub.cnQuatatix
        Try
            With add
                .CID = CID
                .Sequence = BorrowID
                .Mode = Mode.SelectedValue
                .Borrower = Borrower.Text
                .Address = Address.Text
                .Bo_Time = Bo_Time.Text
                .Ratifier = Ratifier.Text
                .Description = ""
                ' The first row returned by AddBorrow holds the new record's ID, which later goes
                ' into Promint3 to tie the reminders to this record.
                Bn = .AddBorrow(cnn).Rows(0)("ID")
            End With
            If cekJB1.Checked Or cekBO1.Checked Then
                Dim dt As DataTable
                Dim U As DataRow
                Dim clc As New ZaltaTro.ClTo_P.Cls_PromptInfo
                pub.Gca.CID = CID
                dt = pub.Gca.GetCatalog(cnn)
                clc.Action = "ADD"
                clc.CID = CID
                clc.OperUID = ClsPub.OperationUid
                clc.Promint1 = 9
                clc.Promint3 = Bn
                ' The reminder starts on the entered return date at the current time of day and
                ' ends three months after that start.
                clc.StartTime = CDate(Re_Time.Text & " " & Now.ToLongTimeString)
                clc.EndTime = clc.StartTime.AddMonths(3)
                ' The prompt's initial Promint2 and PromCHR2 are saved because the same object is
                ' reused for the borrower. Without restoring them, a flag and phone number set in
                ' the operator branch would carry over.
                Dim defPromint2 As Object = clc.Promint2
                Dim defPromCHR2 As Object = clc.PromCHR2
                If cekJB1.Checked Then
                    ' When no user row matches OperationUid, an alert is written and no operator
                    ' reminder is posted, but the borrower branch still runs.
                    U = GetUsr(ClsPub.OperationUid)
                    If U Is Nothing Then
                        Response.Write("<Script>alert('本系统中还没有此经办人账号,无法提醒!')</Script>")
                    Else
                        clc.Decription = "《" & dt.Rows(0)("Subject") & "》借阅已到期，借阅人：" & Borrower.Text & ",联系电话：" & U("YDDH")
                        clc.AdminUID = U("UID")
                        ' On the server, cekJB2 is only read inside the cekJB1 branch, which
                        ' matches the client rule that the second box implies the first.
                        If cekJB2.Checked Then
                            clc.Promint2 = 1
                            ' A null YDDH becomes an empty string, so PromCHR2 is never DBNull.
                            clc.PromCHR2 = IIf(IsDBNull(U("YDDH")), "", U("YDDH"))
                        End If
                        clc.PromptInfo(cnn)
                    End If
                End If

                If cekBO1.Checked Then
                    clc.Decription = "文件借阅已到期!"
                    ' The borrower is matched by the name typed into the Borrower box. When no
                    ' user row matches, nothing is posted for the borrower.
                    U = GetUsr(Borrower.Text)
                    If Not U Is Nothing Then
                        clc.Decription = "你所借阅的《" & dt.Rows(0)("Subject") & "》已到期，请归还，谢谢！"
                        clc.AdminUID = U("UID")
                        If cekBO2.Checked Then
                            clc.Promint2 = 1
                            clc.PromCHR2 = IIf(IsDBNull(U("YDDH")), "", U("YDDH"))
                        Else
                            clc.Promint2 = defPromint2
                            clc.PromCHR2 = defPromCHR2
                        End If
                        clc.PromptInfo(cnn)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure is shown as an alert, and the dialog still closes afterwards and returns
            ' CID.
            Response.Write("<Script>alert('" & JsStringEncode(Err.Description) & "')</Script>")
        End Try
        If Not (cnn Is Nothing) Then
            cnn.Close()
        End If
        Response.Write("<Script>window.dialogArguments.frameElement.parentElement.previousSibling.firstChild.src=''</Script>")
        Response.Write("<Script>window.returnValue=" & CID & ";window.close()</Script>")
        ' Ending the response here keeps any further page markup from following the closing
        ' scripts.
        HttpContext.Current.Response.End()
    End Sub

    Private Shared Function JsStringEncode(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(s.Length)
        For Each c As Char In s
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Looks up a user by name with Mode 0 over cnn and returns the first row, or Nothing when no
    ''' row matches.
    ''' </summary>
    Private Function GetUsr(ByVal tName As String) As DataRow
        Dim gR As New ZaltaTro.ClTo_G.Cls_GetUsers
        Dim dt As DataTable
        gR.Mode = 0
        gR.Name = tName
        dt = gR.GetUsers(cnn)
        If dt.Rows.Count > 0 Then
            GetUsr = dt.Rows(0)
        Else
            GetUsr = Nothing
        End If
    End Function
    ''' <summary>
    ''' Passes the number as Mode with an empty name and returns the first row, or Nothing when no
    ''' row matches.
    ''' </summary>
    Private Function GetUsr(ByVal UID As Integer) As DataRow
        Dim gR As New ZaltaTro.ClTo_G.Cls_GetUsers
        Dim dt As DataTable
        gR.Mode = UID
        gR.Name = ""
        dt = gR.GetUsers(cnn)
        If dt.Rows.Count > 0 Then
            GetUsr = dt.Rows(0)
        Else
            GetUsr = Nothing
        End If
    End Function


    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUID(ByVal tName As String) As Integer
        Dim pub As New ClsPub
        Dim U As New ZaltaTro.ClTo_G.Cls_GetUsers
        Dim dt As DataTable
        U.Mode = 0
        U.Name = tName
        dt = U.GetUsers(pub.cnQuatatix)
        If dt.Rows.Count > 0 Then
            GetUID = dt.Rows(0)("UID")
        End If
        pub.cnQuatatix.Close()
    End Function

    ''' <summary>
    ''' Closes cnn if the click handler assigned it. Closing a SqlConnection that is already closed
    ''' does nothing.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not (cnn Is Nothing) Then cnn.Close()
    End Sub
End Class
