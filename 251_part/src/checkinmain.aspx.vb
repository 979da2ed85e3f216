Imports System.Web.UI

Public Class QKSystem_CheckinMain
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Cat_Name As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Time As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents DateInput As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ifright As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Button3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button2 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents UserCName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Week As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SZBM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DRZW As Global.System.Web.UI.WebControls.Label
    Protected WithEvents WorkId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents InputWeek As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents IFRAME1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tongji As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Button4 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile 属性。
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance 属性。
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Runs on every request, postbacks included, because there is no IsPostBack check, so the date
    ''' fields are reset to today each time. The user is identified only by the XUID query value.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 启用 Ajax 注册
        Ajax.Utility.RegisterTypeForAjax(GetType(QKSystem_CheckinMain))

        DateInput.Value = Now.ToShortDateString
        InputWeek.Value = Now.ToShortDateString
        ' Both the date and the time come from the server clock and are formatted with the server
        ' culture.
        Time.Value = Date.Now.ToShortDateString + " " + Date.Now.ToLongTimeString
        Week.Text = "&nbsp;&nbsp;&nbsp;" + WeekDayOfCN(Now)
        Dim UserInfo As New GARRAVEX.KQSystem.UserInfo
        Dim UserInfoTable As DataTable
        ' CInt throws if XUID is not numeric, so the page fails before any label is filled.
        UserInfoTable = UserInfo.UserInfoGetUid(CInt(Request.QueryString("XUID")))
        Dim UserClass As New GARRAVEX.UserConn.UserFunction
        ' Only the first returned row is read. With no row, the three labels keep their markup
        ' defaults.
        If UserInfoTable.Rows.Count > 0 Then
            WorkId.Text = GetRowStr(UserInfoTable.Rows(0).Item("WorkerId"))
            SZBM.Text = GetRowStr(UserInfoTable.Rows(0).Item("SZBM"))
            DRZW.Text = GetRowStr(UserInfoTable.Rows(0).Item("DRZW"))
        End If
        ' The name lookup runs whether or not the info row was found.
        UserCName.Text = UserClass.CTo_CName(CInt(Request.QueryString("XUID")))
        ifright.Attributes.Add("src", "PerSonDateInfo.aspx?DateTime=" + Now.ToShortDateString)
        ' Both frames get today's date. XUID is appended exactly as received in the query string.
        IFRAME1.Attributes.Add("src", "WorkTimeInfoImg.aspx?DateTime=" + Now.ToShortDateString + "&XUID=" + Request.QueryString("XUID"))
    End Sub

    ''' <summary>
    ''' DayOfWeek is 0 for Sunday, so it indexes the array directly. For example, a Wednesday gives
    ''' 3, and the result is "星期三".
    ''' </summary>
    Public Function WeekDayOfCN(ByVal dt As Date) As String
        Dim str As String() = New String(6) {"日", "一", "二", "三", "四", "五", "六"}
        Return "星期" + str(dt.DayOfWeek)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDateString() As String
        Return Now.ToShortDateString
    End Function

    ''' <summary>
    ''' CDate parses Datestr with the server culture and throws on text it cannot read. The day
    ''' count can be negative, so i = -1 returns the previous day as a short date string.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDate(ByVal Datestr As String, ByVal i As Integer) As String
        Dim dt As Date
        dt = CDate(Datestr)
        Return dt.AddDays(i).ToShortDateString
    End Function

    ''' <summary>
    ''' Nothing and DBNull both become an empty string, so callers never see a null. Any other value
    ''' goes through CStr, which turns numbers into text.
    ''' </summary>
    Public Function GetRowStr(ByVal Row As Object) As String
        If Row Is Nothing Then
            Return ""
        End If
        If IsDBNull(Row) = True Then
            Return ""
        Else
            Return CStr(Row)
        End If
    End Function

    ''' <summary>
    ''' CheckIn.aspx receives InOrOut=1 from this button and InOrOut=2 from Button2.
    ''' </summary>
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Response.Redirect("CheckIn.aspx?InOrOut=1")
    End Sub

    Protected Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        Response.Redirect("CheckIn.aspx?InOrOut=2")
    End Sub
End Class
