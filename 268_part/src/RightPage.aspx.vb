' Routes each request by its Id query value to a network, server, database or file-list page,
' passing SV and DB along.
Option Explicit On


Partial Public Class MisFrame_RightPage
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim IPUrl As String = Request.QueryString("SV")
        Dim DB As String = Request.QueryString("DB")
        ' A non-numeric Id throws here, while a missing one converts to 0.
        Dim TypeID As Integer = CType(Request.QueryString("Id"), Integer)

        If TypeID = -2 Then
            Server.Transfer("MisNet.aspx")
        ElseIf TypeID = -1 Then
            Server.Transfer("MisServer.aspx?SV=" & IPUrl, True)
        ElseIf TypeID = 0 Then
            Server.Transfer("MisDataBase.aspx?SV=" & IPUrl & "&DB=" & DB, True)
        Else
            ' Any other Id, including values below -2, goes to the file list as CID.
            Response.Redirect("../File/Filelist.aspx?SV=" & IPUrl & "&DB=" & DB & "&CID=" & TypeID)
        End If

    End Sub
End Class
