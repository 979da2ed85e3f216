Partial Class ProcessMail_StopProcess
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Handles the button click: for the mail batch named by the CID and BatChID query values, sets
    ''' every row whose ProcessState is "0" or "1" to state 4.
    ''' </summary>
    Protected Sub StopProcess_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles button.Click
        Dim mail As New GARRAVEX.ProcessMail.MailBase
        Dim dtPL As DataTable
        Dim i As Integer
        Dim nDayBook As Long
        ' Limits the day-book entry to the first row in state "1", even when several rows are in
        ' that state.
        Dim DayBookFinish As Boolean = False
        dtPL = mail.GetMailTo(Request.QueryString("CID"), Request.QueryString("BatChID"))
        For i = 0 To dtPL.Rows.Count - 1
            If dtPL.Rows(i).Item("ProcessState").ToString = "0" Or dtPL.Rows(i).Item("ProcessState").ToString = "1" Then
                If dtPL.Rows(i).Item("ProcessState").ToString = "1" And DayBookFinish = False Then
                    ' For example, rows in states 1, 1, 0 give one entry from the first row and
                    ' three updates to 4.
                    nDayBook = mail.NewDayBook(CLng(dtPL.Rows(i).Item("CID")), CShort(dtPL.Rows(i).Item("Batch")), CShort(dtPL.Rows(i).Item("Sequence")), CInt(dtPL.Rows(i).Item("MailId")), "终止流程")
                    ' The reason text is HTML-encoded because it is joined to markup containing a
                    ' line break tag.
                    mail.DayBookFile(nDayBook, "该邮件被" & mail.UserCName & "终止，终止原因:<br>" & Server.HtmlEncode(TextArea1.Value), "")
                    DayBookFinish = True
                End If
                ' Rows in any other state are left unchanged.
                mail.UpdateProcessState(CLng(dtPL.Rows(i).Item("CID")), CShort(dtPL.Rows(i).Item("Batch")), CShort(dtPL.Rows(i).Item("Sequence")), CLng(dtPL.Rows(i).Item("MailId")), 4)
            End If
        Next i
        Response.Write("<script>alert('流程成功终止!');</script>")
        ' Unless AddFlag's ptype is "fl", the opener's first form is resubmitted with AddFlag set
        ' to 2; if the opener can't be reached, the catch just closes the window.
        Response.Write("<script>try{var type=parent.window.opener.document.all(""AddFlag"").getAttribute(""ptype"");" & vbCrLf)
        Response.Write("if(type!=""fl""){parent.window.opener.document.all(""AddFlag"").value=2;" & vbCrLf)
        Response.Write("parent.window.opener.document.forms[0].submit();}" & vbCrLf)
        Response.Write("}catch(e){parent.window.close();}parent.window.close();</script>")
        ' Ends the response so nothing more is sent after the script.
        Response.End()

    End Sub

End Class
