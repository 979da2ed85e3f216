Public Class TWInfoManagement_RecountHome
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents TopControl1 As Global.TWInfoManagement_TopControl

    Protected WithEvents BottomControl1 As Global.TWInfoManagement_BottomControl

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
