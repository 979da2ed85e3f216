' On every load, this user control fills Label1 with the value returned by GetSS.GetVsNum.
Partial Class Web_Control_NoControl
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Us As New GARRAVEX.UserConn.UserConn
        Us.curDB = ASClass.DbConn.DbName
        Us.curSV = ASClass.DbConn.SvName
        Dim GSS As New GARRAVEX.System.GetSS
        ' Label1 is rewritten on every load, postbacks included.
        Label1.Text = GSS.GetVsNum()
    End Sub

End Class
