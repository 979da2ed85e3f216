''' <summary>
''' ASP.NET page class whose Load handler runs no code, so only the base Page behavior applies.
''' </summary>
Public Class ProcessMail_ProcessForm_TestPage
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
