Imports System.Data.SqlClient
Imports ZaltaTro

Partial Public Class Property_tjxinxi : Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared helper that supplies the database connection and the catalog lookup object used in
    ''' Page_Load.
    ''' </summary>
    Dim clpub As New ClsPub

    ''' <summary>
    ''' Disables caching so each request reloads the current counts.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        ' An expiry in the past together with Expires = 0 and the no-cache headers stops browsers
        ' and proxies from reusing an earlier response.
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPageNoCache()

        ' An absent CID converts to 0, while a non-numeric CID throws here, before any connection
        ' is taken.
        Dim iCID As Long = Request.QueryString("CID")
        Dim reader As DataTable
        Dim cn As SqlConnection = clpub.cnQuatatix
        Try

        clpub.Gca.CID = iCID
        ' The category details are looked up only when this catalog lookup returns a table, and
        ' Rows(0) expects that table to hold at least one row.
        reader = clpub.Gca.GetCatalog(cn)

        If Not reader Is Nothing Then
            Subject.Text = reader.Rows(0)("Subject")

            Dim objPro As New ClTo_G.Cls_GetCategoryInfo
            objPro.CID = iCID
            ' The reader variable is reused for the category statistics, so the catalog table is
            ' no longer reachable after this point.
            reader = objPro.GetCategoryInfo(cn)

            If reader.Rows.Count > 0 Then
                With reader.Rows(0)
                    CategoryCounts.Text = .Item("CategoryCounts")
                    CategoryCount.Text = .Item("CategoryCount")
                    FolderCount.Text = .Item("FolderCount")
                    ArchiveCount.Text = .Item("ArchiveCount")
                    FileCount.Text = .Item("FileCount")
                    ' Null page and size values display as 0.
                    Pages.Text = IIf(IsDBNull(.Item("Pages")) = True, 0, .Item("Pages"))
                    Size.Text = IIf(IsDBNull(.Item("Size")) = True, 0, .Item("Size"))

                    ' Size.Text holds the raw byte count here, or 0 when the column is null; for
                    ' example 5000 becomes 4.88 KB.
                    Dim iSize As Long = Size.Text
                    If iSize < 1024 Then
                        Size.Text = iSize & " Byte"
                    ElseIf iSize < 1024 * 1024 Then
                        Size.Text = Math.Round(iSize / 1024, 2) & " KB"
                    ElseIf iSize < 1024L * 1024 * 1024 Then
                        Size.Text = Math.Round(iSize / (1024 * 1024), 2) & " MB"
                    Else
                        ' Example: 3221225472 bytes is at least 1024^3, so it is divided by
                        ' 1073741824 and shows as 3 GB.
                        Size.Text = Math.Round(iSize / (1024 * 1024 * 1024), 2) & " GB"
                    End If
                End With
            End If
        End If

        Finally
            ' The Finally block closes the connection even when a lookup or conversion above
            ' throws.
            cn.Close()
        End Try

        ' The image frame gets the raw CID text from the query string, not the converted iCID.
        IFRAME_Img.Attributes.Add("src", "ProImage.aspx?ItemID=" & Request.QueryString("CID"))
    End Sub

End Class
