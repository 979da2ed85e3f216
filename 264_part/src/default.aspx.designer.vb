Partial Class Text_Default

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
