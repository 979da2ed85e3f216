''' <summary>
''' The week's work periods of the page's user (XUID) as the attendance pages (121, 138, 218, 334) declare it:
''' WorkTimeInfoImg.ascx shows this part's page, WorkTimeInfoImg.aspx, in a frame.
''' </summary>
Public Class QKSystem_WorkTimeInfoImg
    Inherits System.Web.UI.UserControl
End Class
