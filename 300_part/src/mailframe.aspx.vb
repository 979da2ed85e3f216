' Loads the mail frame by writing a deferred script into the Java control that points the first
' child frame at NewMail.aspx when Type is NewMail, otherwise at MailBox.aspx.
Imports System.Web.UI

Partial Class ProcessMail_InterNetMail_MailFrame
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing or differently cased Type falls through to the mailbox.
        If Request.QueryString("Type") = "NewMail" Then
            Java.Text = "<script language='javascript' type='text/javascript' defer>"
            ' JavaScriptStringEncode keeps quotes in MailTo from ending the single-quoted URL
            ' literal.
            Java.Text &= "function login(){window.frames[0].window.location='NewMail.aspx?MailTo=" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("MailTo")) & "';}login();"
            Java.Text &= "</script>"

        Else
            Java.Text = "<script language='javascript' type='text/javascript' defer>"
            Java.Text &= "function login(){window.frames[0].window.location='MailBox.aspx';}login();"
            Java.Text &= "</script>"
        End If
    End Sub

End Class
