Imports System.Web.Security

Partial Class UserManager_mireMexPassword
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Both branches disable the form, have the opener window's OPenDilog show the USB key unbind
    ''' page, then close this dialog.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '非外挂模式
        If Not Session.Item("USBKEYLOGIN") Is Nothing Then
            BodyTable.Disabled = True
            Response.Write("<script>window.dialogArguments.OPenDilog(""../UsbKey/UsbKeyUnBind.aspx"",620,400);window.close();</script>")
        ElseIf Session.Item("USBKEYLOGIN") = "false" Then '外挂模式
            BodyTable.Disabled = True
            Response.Write("<script>window.dialogArguments.OPenDilog(""../UsbKey/UsbKeyUnBind.aspx"",620,400);window.close();</script>")
        End If

        ' Labels show the current user's names from ClsPub shared fields.
        UserName.Text = ClsPub.curName
        UserCName.Text = ClsPub.curCName
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Pub As New ClsPub
        Dim Str As String
        ' The old password is MD5-hashed like the new one, so it can be compared with the stored
        ' hash.
        Str = FormsAuthentication.HashPasswordForStoringInConfigFile(Password1.Value, "MD5")
        If Str <> ClsPub.Password Then
            Response.Write("<script>alert('你输入的原密码错误,请重新输入!');</script>")
        Else
            ' Checked only after the old password matches; either mismatch stops before any
            ' database work.
            If Password2.Value <> Password3.Value Then
                Response.Write("<script>alert('你输入的新密码与新密码确认不相符,请重新输入!');</script>")
            Else
                Dim cn As SqlClient.SqlConnection
                Dim UP As New ZaltaTro.ClTo_U.Cls_UpdatePassword
                cn = Pub.cnQuatatix
                Try
                    Str = FormsAuthentication.HashPasswordForStoringInConfigFile(Password2.Value, "MD5")
                    UP.NewPassword = Str '密码
                    UP.UpdatePassword(cn)
                Finally
                    cn.Close()
                End Try
                ' Reached only if the update did not throw, keeping the cached hash in step.
                ClsPub.Password = Str
                ' The hash, not the plain text, goes to setpsw on the calling window.
                Response.Write("<script language='javascript' src='../Resources/js/ActiveX.js'></script><script>setpsw(window.dialogArguments,'" & Str & "');alert('密码修改成功');window.close();</script>")
            End If
        End If

    End Sub
End Class
