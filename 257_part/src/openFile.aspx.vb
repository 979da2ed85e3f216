' On first load, the page builds a ReadFile.aspx address from the query string into src and reads
' the catalog subject for the given cid into strT.
Imports ZaltaTro.ClTo_G.Cls_GetCatalog
Public Class File_openFile
    Inherits System.Web.UI.Page

    Public src As String
    Public strT As String

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not (Page.IsPostBack) Then

            Dim sv As String = Request.QueryString("sv")
            Dim db As String = Request.QueryString("db")
            Dim cid As String = Request.QueryString("cid")

            ' Each value is URL-encoded, so separators in it can't break the address; the BatChID
            ' key still matches BatchID because ASP.NET query-string keys ignore case.
            src = "ReadFile.aspx?sv=" & Server.UrlEncode(sv) & "&db=" & Server.UrlEncode(db) & "&cid=" & Server.UrlEncode(cid) & "&BatchID=" & Server.UrlEncode(Request.QueryString("BatChID")) & "&Sequence=" & Server.UrlEncode(Request.QueryString("Sequence")) & "&inline=true"

            Dim ca As New ZaltaTro.ClTo_G.Cls_GetCatalog
            Dim ClsPub As New ClsPub
            Dim cn As SqlClient.SqlConnection = ClsPub.cnQuatatix
            ' For "12|34", only 12 is looked up.
            If cid.IndexOf("|") > -1 Then
                ca.CID = cid.Split("|"c)(0) '給大於一個id的時候。
            Else
                ca.CID = cid
            End If
            ' Finally closes the connection even when the lookup throws or returns no rows.
            Try
                strT = ca.GetCatalog(cn).Rows(0).Item("subject").ToString
            Finally
                cn.Close()
            End Try
        End If
    End Sub

End Class
