' On every request, postbacks included, the page load turns off the editor's copy, cut, paste and
' mode buttons and sets its height to 250.
Imports HtmlEdit_EditControl

Partial Class ProcessMail_MailToList_New
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        EditControl1.Button_Copy = False
        EditControl1.Button_Cut = False
        EditControl1.Button_Paste = False
        EditControl1.Button_setMode = False
        EditControl1.ControlHeight = 250

    End Sub

End Class
