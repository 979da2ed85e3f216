' Changes the signed-in user's password by MD5-hashing the old and new entries typed into the
' form. It checks the old hash against Gca's stored hash and checks the new entry against its
' confirmation, then saves the new hash through Cls_UpdatePassword.
Imports System.Data.SqlClient

Partial Class MisFrame_InfoPassWord
    Inherits System.Web.UI.Page
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cls_UP As New ZaltaTro.ClTo_U.Cls_UpdatePassword
        Dim Gcls As New ClsPub
        Dim cnQuatatix As SqlConnection = Gcls.cnQuatatix
        ' The session and the user table hold the MD5 hash of a password (login.aspx): the typed ones are hashed alike.
        Dim oldPsw As String = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(YPSW.Value, "MD5")
        Dim newPsw As String = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(NPSW.Value, "MD5")

        ' The confirmation check compares the raw typed values rather than their hashes.
        If oldPsw = Gcls.Gca.Password And NPSW.Value = QPSW.Value Then
            cls_UP.OperationUid = Gcls.Gca.OperationUid
            cls_UP.NewPassword = Gcls.Gca.Password
            cls_UP.NewPassword = newPsw
            ' Finally closes the connection even when the update throws, before any success
            ' message is written.
            Try
                cls_UP.UpdatePassword(cnQuatatix)
            Finally
                cnQuatatix.Close()
            End Try
            ClsPub.Password = newPsw
            Response.Write("<script>alert('密码更新成功');</script>")
            Response.Write("<script>window.close();</script>")
            ' Ending the response stops the rest of the page from rendering after the closing
            ' script.
            Response.End()
        Else
            Response.Write("<script>alert('你的原密码或确认密码错误,无法跟改密码');</script>")
        End If
    End Sub
End Class
