''' <summary>
''' Records a check-in or check-out from the InOrOut and txtMACAddr query values, then sends the
''' user to CheckinMain.aspx with their UID.
''' </summary>
Public Class QKSystem_CheackIn_Tool
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim UserData As New GARRAVEX.UserConn.UserConn
        Dim DivInfoObject As GARRAVEX.KQSystem.DataInfo
        Dim DivInfoResult As String

        DivInfoObject = New GARRAVEX.KQSystem.DataInfo
        ' A missing query parameter is passed as Nothing.
        DivInfoResult = DivInfoObject.DataInfoCheckin(Request.QueryString("InOrOut"), Request.QueryString("txtMACAddr"))
        Response.Redirect("CheckinMain.aspx?XUID=" & UserData.UserUID)
        Response.End()
    End Sub

End Class
