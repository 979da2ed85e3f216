' On load, searches category CatId for the pattern 第%%期 ordered by FileDate descending, takes the
' first hit, looks up its parent category and redirects to Archiverad.ashx with both ids;
' otherwise it writes an error message.
Imports ZaltaTro.ClTo_H
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_E
Imports System.Data.SqlClient


Public Class Web_Control_GazDefl
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Public, so a hosting page can set a different category before Load runs.
    ''' </summary>
    Public CatId As Integer = 1204

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Me.Context.Profile
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim S As New ASClass.Search

        Dim dt As DataTable = S.SuperSearch(CatId, "第%%期", False, False, False, True, True, False, 10, "FileDate Desc")
        If dt Is Nothing Then
            Response.Write("ErrLog:数据库没有设立期刊")
            ' Response.End stops the request here, so the row checks below never see Nothing.
            Response.End()
        End If
        If dt.Rows.Count > 0 Then
            Dim Cls As New Cls_GetUpCategoryID

            Dim conn As SqlConnection = ASClass.DbConn.GetConn
            Cls.CID = CInt(dt.Rows(0).Item("Id").ToString)
            Dim dtc As DataTable = Cls.GetUpCategoryID(conn)
            ' The connection is closed before Response.Redirect, because the redirect ends the
            ' response and later code would not run.
            conn.Close()

            Response.Redirect("Archiverad.ashx?CID=" & dt.Rows(0).Item("Id").ToString & "&Mid=" & dtc.Rows(0).Item("Id").ToString)
        Else
            Response.Write("ErrLog:数据库没有设立期刊")
        End If
    End Sub


End Class
