' Fills the page's text fields from the first row of the catalog selected by the CID query string,
' and leaves each field unchanged where that column is null.
Imports GARRAVEXLibrary

Partial Public Class Client_Management_CMTelLog
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim catalogId As Long
        Dim row As DataRow
        Dim catalog As DataTable
        Dim garraVex_Public As New GARRAVEX_Public

        ' The query value converts implicitly to Long, so a non-numeric CID throws here.
        catalogId = Request.QueryString("CID")

        catalog = garraVex_Public.P_GetCatalog(catalogId)
        ' If no catalog matches, the page renders with no values copied in.
        If catalog.Rows.Count = 0 Then
            Exit Sub
        End If
        row = catalog.Rows(0)

        ' Each column is checked for DBNull before being assigned, because DBNull cannot be
        ' assigned to a string Value.
        If Not IsDBNull(row("Author")) Then _
            Text1.Value = row("Author")

        If Not IsDBNull(row("ZTC")) Then _
            Text3.Value = row("ZTC")

        If Not IsDBNull(row("FLH")) Then _
            Text4.Value = row("FLH")

        If Not IsDBNull(row("subject")) Then _
            Text5.Value = row("subject")

        If Not IsDBNull(row("GeogId")) Then _
            Text6.Value = row("GeogID")

    End Sub

End Class
