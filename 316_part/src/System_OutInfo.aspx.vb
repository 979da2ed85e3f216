Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports ZaltaTro
Imports ZaltaTro.ClTo_S
Imports GARRAVEX.UserConn
''' <summary>
''' Adds one record carrying the text typed in TextArea1, stamped with the current time, through
''' Cls_SL_KQUpdateInfo. Page_Load only shows the current date and time; the button click picks the
''' target user, fills and saves the record, then refreshes the calling page and closes this window.
''' </summary>
Public Class QKSystem_OutInfo
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Time As System.Web.UI.WebControls.Label
    Protected WithEvents TextArea1 As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim userConn As New GARRAVEX.UserConn.UserConn()
        Dim uid As Long = 0
        ' An absent or empty Uid query value falls back to the logged-in user, so ?Uid=42 records
        ' for user 42.
        If Request.QueryString("Uid") Is Nothing Then
            uid = userConn.UserUID
        Else
            If Request.QueryString("Uid").ToString() <> "" Then
                uid = Request.QueryString("Uid")
            Else
                uid = userConn.UserUID
            End If
        End If
        Dim sq As New Cls_SL_KQUpdateInfo()
        sq.CheckTime = Now
        sq.Createtime = Now
        sq.Description = TextArea1.Value
        sq.InorOut = 70
        sq.OHour = 0
        sq.Operation = "Add"
        ' The operator and password always come from the logged-in user, even when UID names
        ' someone else.
        sq.OperationUid = userConn.UserUID
        sq.Password = userConn.UserPsw
        sq.PlanHour = 0
        sq.UID = uid
        sq.VHour = 0
        sq.Whour = 0
        sq.WorkDate = Now
        Dim conn As SqlConnection
        conn = userConn.GetSqlDBconn()
        ' If the save throws, the connection still closes, but the script below never runs.
        Try
            sq.SL_KQUpdateInfo(conn)
        Finally
            conn.Close()
        End Try
        ' Resubmits the first form of the page that supplied dialogArguments, then closes this
        ' window.
        Response.Write("<script>dialogArguments.document.forms[0].submit();window.close();</script>")
        Response.End()
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Time.Text = Now.ToLongDateString & " " & Now.ToLongTimeString
    End Sub
End Class
