' Written from its callers: the forum pages' footer (Forum/Forum_Foot.ascx), which they declare as
' Forum_Foot1 and use no member of.
Public Class Forum_Foot
    Inherits System.Web.UI.UserControl
End Class
