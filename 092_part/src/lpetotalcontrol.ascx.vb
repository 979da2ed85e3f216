Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Public Class MisFrame_LPEtotalControl
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' With EndTime, this starts as a window covering the past year up to today.
    ''' </summary>
    Protected WithEvents StartTime As HtmlInputText
    Protected WithEvents EndTime As HtmlInputText

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registering this type on each load lets client script call GetLPEData through the Ajax
        ' library.
        Ajax.Utility.RegisterTypeForAjax(GetType(MisFrame_LPEtotalControl))
        If Page.IsPostBack Then
        Else
            ' Defaults are set only on first load, so a postback keeps the user's dates.
            StartTime.Value = Now().AddYears(-1).ToShortDateString
            EndTime.Value = Now().ToShortDateString

        End If
    End Sub
    ''' <summary>
    ''' Ajax callers get read/write session access here; the method loads a fresh LPEtotal_All
    ''' control, sets its date range and returns what RenderView produces as a string.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetLPEData(ByVal mStartTime As String, ByVal mEndTime As String) As String
        Dim pageManager As New ViewManager(Of MisFrame_LPEtotal_All)()
        Dim mctrl As MisFrame_LPEtotal_All = pageManager.LoadViewControl("~/MisFrame/LPEtotal_All.ascx")

        ' CDate throws if the text is not a date; appending 0:00 starts the range at the very
        ' beginning of the start day.
        mctrl.StarTime = CDate(mStartTime & " 0:00")
        ' Appending 23:59 keeps the end day in range up to its last minute.
        mctrl.EndTime = CDate(mEndTime & " 23:59")
        Return pageManager.RenderView(mctrl)
    End Function

End Class
