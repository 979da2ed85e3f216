' On each page load, writes the Templates special folder's path as raw text into the response.
Partial Class Text_Default5
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Write(Environment.GetFolderPath(System.Environment.SpecialFolder.Templates))
    End Sub

End Class
