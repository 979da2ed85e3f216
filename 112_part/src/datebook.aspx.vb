' Fills the page's date, the current user's name and, when available, the SZBM value of the first
' row from Cls_GetUsers into page elements on each load.
Imports System.Web.UI.MasterPage
Imports System.Data.SqlClient

Public Class File_DateBook
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim cuser As GARRAVEXLibrary.GARRAVEX_Public = New GARRAVEXLibrary.GARRAVEX_Public
        Time.InnerHtml = Now.ToShortDateString
        Name.InnerHtml = cuser.UserCName

        Dim userTable As DataTable
        ' The lookup is parameterised with the current user's UID and password, with Mode also set
        ' to the UID and Name left empty.
        Dim loadUser As ZaltaTro.ClTo_G.Cls_GetUsers = New ZaltaTro.ClTo_G.Cls_GetUsers
        loadUser.OperationUid = cuser.UserUID
        loadUser.Password = cuser.UserPsw
        loadUser.Mode = cuser.UserUID
        loadUser.Name = ""

        Dim conn As SqlConnection = cuser.U_GetSqlDBconn
        userTable = loadUser.GetUsers(conn)
        conn.Close()
        ' When no rows come back or SZBM is DBNull, bumen keeps its markup content.
        If userTable.Rows.Count > 0 AndAlso Not IsDBNull(userTable.Rows(0)("SZBM")) Then
            bumen.InnerHtml = userTable.Rows(0)("SZBM")
        End If

    End Sub

End Class
