Imports System
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Security

Partial Public Class ProcessMail_ReChPsw
    Inherits System.Web.UI.Page

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim uc As New GARRAVEX.UserConn.UserConn
        ' The stored value must be the uppercase hex MD5 string that
        ' HashPasswordForStoringInConfigFile returns, because the comparison is plain string
        ' equality.
        If uc.UserPsw = FormsAuthentication.HashPasswordForStoringInConfigFile(Password1.Value, "MD5") Then
            ' On a match, passes 'True' to the parent window and calls its closeWin.
            Label1.Text = "<script>parent.returnValue='True';parent.closeWin();</script>"
        Else
            ' On a mismatch, only an alert runs and the parent gets no return value.
            Label1.Text = "<script>alert('密码错误！');</script>"
        End If

    End Sub
End Class
