''' <summary>
''' Builds the OrgCat label's HTML on each load from a list of catalog IDs, using the defaults
''' unless Ids is set. Each ID is looked up through GetCatalogOne, and IDs that return rows become a
''' styled div linking to Archiverad.ashx with that position's Url entry and the ID.
''' </summary>
Public Class Web_Control_OrgCatalog
    Inherits System.Web.UI.UserControl

    Protected WithEvents OrgCat As System.Web.UI.WebControls.Label

    Public OrgCatIds() As String = {"52", "1203", "1207", "1204", "1205", "1206"}
    Public OrgCatUrl() As String = {"", "", "", "", "", ""}
    Public Style As String = ""
    Public Ids As String = String.Empty
    Public Url As String = String.Empty


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Ids <> String.Empty Then
            OrgCatIds = Split(Ids, ",")
        End If

        If Url <> String.Empty Then
            OrgCatUrl = Split(Url, ",")
        End If

        OrgCat.Text = String.Empty
        For i As Integer = 0 To OrgCatIds.Length - 1
            Dim GetCatalog As ASClass.GetCatalog = New ASClass.GetCatalog()
            ' CInt throws on a non-numeric entry, such as "abc", and this stops the whole render.
            Dim dt As System.Data.DataTable = GetCatalog.GetCatalogOne(CInt(OrgCatIds(i)))
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Dim xUrl As String = String.Empty
                ' Url entries pair with IDs by position, so with Ids "1,2,3" and Url "a", IDs 2
                ' and 3 get an empty Url.
                If i < OrgCatUrl.Length Then
                    xUrl = OrgCatUrl(i)
                End If

                OrgCat.Text &= "<div style='" & Style & "'>"
                OrgCat.Text &= "<a href='Archiverad.ashx?Url=" & xUrl & "&CID=" & OrgCatIds(i) & "' target='_self'>" + dt.Rows(0)("Subject").ToString() + "</a>"
                OrgCat.Text &= "</div>"
            End If
        Next

    End Sub
End Class
