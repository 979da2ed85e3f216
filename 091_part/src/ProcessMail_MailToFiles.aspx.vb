''' <summary>
''' A button click passes query-string CID and BID to MailBase_More.MailToFiles, then writes script
''' that shows a success or failure alert and calls parent.closeWin(), so the page expects to run
''' inside a parent window.
''' </summary>
Public Class ProcessMail_MailToFiles
  Inherits System.Web.UI.Page
  Implements System.Web.SessionState.IRequiresSessionState

  Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

  Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

  Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
    Try
      Dim _MailBase As New GARRAVEX.ProcessMail.MailBase_More()
      ' A missing or non-numeric CID or BID makes the conversion throw, which leads to the failure
      ' alert.
      _MailBase.MailToFiles(CLng(Request.QueryString("CID")), CShort(Request.QueryString("BID")))

      Response.Write("<script>alert('操作成功');</script>")
      Response.Write("<script>parent.closeWin();</script>")
      Response.End()

    Catch ex As System.Threading.ThreadAbortException
      ' Response.End aborts the thread, and rethrowing keeps that abort from being logged and
      ' reported as a failure.
      Throw
    Catch ex As Exception
      System.Diagnostics.Trace.TraceError(ex.ToString())
      Response.Write("<script>alert('操作失败');</script>")
      Response.Write("<script>parent.closeWin();</script>")
      Response.End()
    End Try
  End Sub
End Class
