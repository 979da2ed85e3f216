Option Strict On
Option Explicit On

Partial Public Class GeogMap_Add_point

    Protected WithEvents GeogText As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents Select1 As Global.System.Web.UI.HtmlControls.HtmlSelect

    Protected WithEvents Button1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
