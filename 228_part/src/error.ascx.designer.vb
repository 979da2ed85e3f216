Option Strict On
Option Explicit On


Partial Public Class Web_Control_Error

    Protected WithEvents Meg As Global.System.Web.UI.WebControls.Label

End Class
