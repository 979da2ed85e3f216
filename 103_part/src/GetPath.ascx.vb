' On load, fills the Path label with a location prefix followed by Get_Path's result for the
' query-string CID.
Imports System.Web
Imports System.Web.UI
Imports ASClass
Imports ASSql

Partial Class Web_Control_GetPath
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim GetPath As New GetPath
        Dim CID As Long = Request.QueryString("CID")
        Path.Text = "当前位置:" & GetPath.Get_Path(CID)
    End Sub
End Class
