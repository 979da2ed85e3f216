Imports System.Web.UI

Public Class QKSystem_CheckIn
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The value is passed as the machine identifier to DataInfoCheckin, and the literal "Mac"
    ''' sends the user to the failure alert instead.
    ''' </summary>
    Protected WithEvents txtMACAddr As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents CheckTime As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents JavaScript As Global.System.Web.UI.WebControls.Label

    Protected WithEvents formfoo As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub CheckTime_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.Click
        Dim theUserInfo As New GARRAVEX.UserConn.UserConn
        If txtMACAddr.Value <> "Mac" Then
            Dim theCheckin As New GARRAVEX.KQSystem.DataInfo
            Dim Info As String
            ' InOrOut is read from the query string, and CInt throws if it is missing or not
            ' numeric.
            Info = theCheckin.DataInfoCheckin(CInt(Request.QueryString("InOrOut")), txtMACAddr.Value)
            ' Only a non-empty message that differs from the success text is alerted, and both
            ' outcomes then redirect with the current user's UID.
            If Info <> "打卡成功" And Info <> "" Then
                Response.Write("<script>alert('" & Info & "');</script>")
            End If
            Response.Write("<script>window.location='CheckinMain.aspx?XUID=" & CStr(theUserInfo.UserUID) & "';</script>")
            ' Ending the response keeps further page output from following the script.
            Response.End()
        Else
            Response.Write("<script>alert('获取机器识标失败!');window.location='CheckinMain.aspx?XUID=" & CStr(theUserInfo.UserUID) & "';</script>")
            Response.End()
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The zero-delay timeout calls the client-side Click function as soon as the page loads,
        ' which starts the check-in without a user click.
        JavaScript.Text = "<Script>var hand=setTimeout('Click()',0);</Script>"
    End Sub

    Protected Sub CheckTime_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.Init

    End Sub
End Class
