Partial Public Class UserManager_usrlist6
    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents UserTree1 As Control_UserTree_UserTree
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
End Class
