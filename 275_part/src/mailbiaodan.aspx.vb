' Points the MailBiaoDan control's src at ProcessFileShow.aspx, passing tType=SH and the page's
' PMid query value.
Imports System.Web.SessionState
Imports System.Web.UI

Public Class ProcessMail_MailBiaoDan
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected PmID As Integer

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' A missing PMid becomes 0; a non-numeric one makes CInt throw.
        PmID = CInt(Request.QueryString("PMid"))
        MailBiaoDan.Attributes.Add("src", "ProcessFileShow.aspx?tType=SH&PMID=" & PmID)
    End Sub
End Class
