Imports ZaltaTro.ClTo_U

Partial Class UserManager_PswSet
    Inherits System.Web.UI.Page
    Private Sub ButSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSubmit.Click
        ' If the first password field equals this fixed asterisk string, the user is asked for a
        ' new password and nothing is updated.
        If Request.Form("Psw1") = "**********" Then
            Response.Write("<script>alert(""请输入新密码!"");</script>")
        Else
            Dim UserID As Integer = Request.QueryString("UID")
            If Request.Form("Psw1") = Request.Form("Psw2") And UserID > 0 Then
                Dim PubCls As New ClsPub '码表类
                Dim strPsw1 As String
                Dim uSUser As New Cls_UpdateUser
                strPsw1 = Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Request.Form("Psw1"), "MD5")
                uSUser.Address = "UPDATEPW"
                uSUser.UserPassword = strPsw1
                Dim WebID As String = Request.QueryString("UName")
                Dim sErr As String = String.Empty
                Dim vGARRAVEX As New GARRAVEX.System.SvDb
                Dim uf As New GARRAVEX.UserConn.UserFunction
                Dim dtPwSysDB As DataTable = vGARRAVEX.GetDbList("")
                Dim uconn As New GARRAVEX.UserConn.UserConn
                Dim svname As String = uconn.SerSVName
                Dim dbname As String = uconn.SerDBName

                ' Each row names one server and database pair. The connection is re-pointed to it,
                ' the update runs, and one success or failure line is appended to sErr.
                For Each drDB As DataRow In dtPwSysDB.Rows
                    Dim strPwServerName As String = drDB("ServerName")
                    Dim strPwDatabaseName As String = drDB("DataBaseName")
                    uconn.ReSet(strPwServerName, strPwDatabaseName)
                    Dim sqlconn As SqlClient.SqlConnection = uconn.GetSqlDBconn
                    uSUser.Uid = uf.CTo_UID(WebID)
                    Dim dtUPUser As DataTable = Nothing
                    Try
                        dtUPUser = uSUser.UpdateUser(sqlconn)
                    Finally
                        sqlconn.Close()
                    End Try
                    If Not dtUPUser Is Nothing Then
                        ' "\n\r" is not an escape in VB. It reaches the browser as backslash text,
                        ' and the JavaScript alert reads it as a line break.
                        sErr += "更新" & drDB("Description") & "密码(服务器:" & strPwServerName & ",数据库:" & strPwDatabaseName & "):成功!\n\r"
                    Else
                        sErr += "更新" & drDB("Description") & "密码(服务器:" & strPwServerName & ",数据库:" & strPwDatabaseName & "):失败!\n\r"
                    End If
                Next
                ' With no rows listed, only the connection's current database is updated.
                If dtPwSysDB.Rows.Count = 0 Then
                    uSUser.Uid = uf.CTo_UID(WebID)
                    Dim sqlconn As SqlClient.SqlConnection = uconn.GetSqlDBconn
                    Dim dtUPUser As DataTable = Nothing
                    Try
                        dtUPUser = uSUser.UpdateUser(sqlconn)
                    Finally
                        sqlconn.Close()
                    End Try
                    If Not dtUPUser Is Nothing Then
                        sErr += "更新密码(服务器:" + uconn.SerSVName + ",数据库:" + uconn.SerDBName + "):成功!\n\r"
                    Else
                        sErr += "更新密码(服务器:" + uconn.SerSVName + ",数据库:" + uconn.SerDBName + "):失败!\n\r"
                    End If
                Else
                    ' When the edited user matches the connection's user name (case-insensitive),
                    ' the connection's stored password becomes the new hash.
                    If LCase(WebID) = LCase(uconn.UserName) Then uconn.UserPsw = strPsw1
                    uconn.ReSet(svname, dbname)
                End If
                Response.Write("<script>alert(""" & sErr & """);window.close();</script>")
            Else
                Response.Write("<script>alert('密码确认输入错误，请重输！')</script>")
            End If
        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The expiry in the past and the no-cache headers make the browser fetch this page fresh
        ' each time.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
End Class
