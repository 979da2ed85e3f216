' Serves a statistics page that builds its report tables from user controls and returns them as
' HTML, either to client script or as a spreadsheet download. On the first load the page fills a
' year list and a default one-year date range. These values and two other selects become the
' filters. GetTableHTML picks a user control by table name, copies the four filters into it and
' has CountViewManager load the control into a new holder page and render it. The Excel button
' calls GetTableHTML with the form's current values and writes the resulting HTML straight to the
' response.
Imports Ajax
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TWInfoManagement_Recount_recount
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
#Region " Web Form Designer Generated Code "

    Protected WithEvents Select1 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Select3 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Select2 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents StartTime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EndTime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ExcelButton As System.Web.UI.WebControls.Button
    Protected WithEvents AjaxFileList As System.Web.UI.HtmlControls.HtmlForm
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registration runs on every request, postbacks included, so the Ajax library can expose
        ' GetTableHTML to client script.
        Ajax.Utility.RegisterTypeForAjax(GetType(TWInfoManagement_Recount_recount))
        ' Binding only on the first request keeps the user's posted choices from being overwritten
        ' on postback.
        If Not Page.IsPostBack Then
            Select2Bind()
            DateBind()
        End If
    End Sub

    Public Sub Select2Bind()
        Select2.Items.Clear()
        ' The range includes both ends, so in 2024 this adds 25 years, from 2000 to 2024.
        For i As Integer = 2000 To Now.Year
            Select2.Items.Add(New ListItem(i.ToString(), i.ToString()))
        Next
        Select2.Value = Now.Year.ToString()
    End Sub

    Public Sub DateBind()
        ' The default range runs from one year ago to today, with both dates formatted by the
        ' current culture's short date pattern.
        StartTime.Value = Now.AddYears(-1).ToShortDateString()
        EndTime.Value = Now.ToShortDateString()
    End Sub

    ''' <summary>
    ''' Client script can call this method with read-write access to the session.
    ''' </summary>
    <AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetTableHTML(ByVal TableName As String, ByVal StTime As String, ByVal EnTime As String, ByVal Year As String, ByVal Area As String) As String
        Dim strhtml As String = String.Empty
        ' The name is matched without regard to case, so "tzxm" also selects TZXM. An unknown name
        ' matches no case and returns an empty string.
        Select Case TableName.ToUpper
            Case "TZXM"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_TZXM)
                Dim c As TWInfoManagement_Recount_TZXM = view.LoadViewControl("~/TWInfoManagement/Recount/TZXM.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                ' Every case follows the same steps: load the control, copy the four filter
                ' strings unchanged, then render.
                strhtml = view.RenderView(c)
            Case "ZZQY"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_ZZQY)
                Dim c As TWInfoManagement_Recount_ZZQY = view.LoadViewControl("~/TWInfoManagement/Recount/ZZQY.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                strhtml = view.RenderView(c)
            Case "XZTZ"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_XZTZ)
                Dim c As TWInfoManagement_Recount_XZTZ = view.LoadViewControl("~/TWInfoManagement/Recount/XZTZ.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                strhtml = view.RenderView(c)
            Case "TZQY"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_TZQY)
                Dim c As TWInfoManagement_Recount_TZQY = view.LoadViewControl("~/TWInfoManagement/Recount/TZQY.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                strhtml = view.RenderView(c)
            Case "TSTZ"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_TSTZ)
                Dim c As TWInfoManagement_Recount_TSTZ = view.LoadViewControl("~/TWInfoManagement/Recount/TSTZ.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                strhtml = view.RenderView(c)
            Case "TBDJ"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_TBDJ)
                Dim c As TWInfoManagement_Recount_TBDJ = view.LoadViewControl("~/TWInfoManagement/Recount/TBDJ.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                strhtml = view.RenderView(c)
            Case "TZDJ"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_TZDJ)
                Dim c As TWInfoManagement_Recount_TZDJ = view.LoadViewControl("~/TWInfoManagement/Recount/TZDJ.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                strhtml = view.RenderView(c)
            Case "TSAJ"
                Dim view As New CountViewManager(Of TWInfoManagement_Recount_TSAJ)
                Dim c As TWInfoManagement_Recount_TSAJ = view.LoadViewControl("~/TWInfoManagement/Recount/TSAJ.ascx")
                c.StTime = StTime
                c.EnTime = EnTime
                c.Year = Year
                c.Area = Area
                strhtml = view.RenderView(c)
        End Select
        Return strhtml
    End Function

    Protected Sub ExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelButton.Click
        Dim filename As String = "测试.xls"
        Dim stringWrite As New System.IO.StringWriter()
        Dim htmlWrite As New System.Web.UI.HtmlTextWriter(stringWrite)
        ' This is a direct server-side call to GetTableHTML, using the posted values of the table,
        ' date, year and area controls.
        htmlWrite.Write(GetTableHTML(Select1.Value, StartTime.Value, EndTime.Value, Select2.Value, Select3.Value).ToString())
        Response.ContentType = "application/vnd.ms-excel"
        ' The file name is URL-encoded as UTF-8 so that its non-ASCII characters can be carried in
        ' the header.
        Response.AppendHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(filename, System.Text.Encoding.UTF8))
        EnableViewState = False
        Response.Write(stringWrite)
        ' Response.End stops the request here, so none of the page's own markup is appended to the
        ' spreadsheet content.
        Response.End()
    End Sub
End Class
''' <summary>
''' LoadViewControl must run before RenderView, because RenderView renders whatever page the control
''' is attached to.
''' </summary>
Public Class CountViewManager(Of T As UserControl)
    ''' <summary>
    ''' This field is replaced on each load, so it refers only to the most recently loaded control's
    ''' holder.
    ''' </summary>
    Private m_pageHolder As Page
    Public Function LoadViewControl(ByVal path As String) As T
        ' Each call makes a new holder page, the loaded control's own.
        m_pageHolder = New Page()
        ' The cast through Object fails at run time if the .ascx file at the path is not of type
        ' T.
        Return DirectCast(CObj(m_pageHolder.LoadControl(path)), T)
    End Function
    Public Function RenderView(ByVal control As T) As String
        Dim stringWriter As New System.IO.StringWriter()
        ' The control has to be in the holder page's control tree, or executing that page would
        ' render nothing from it.
        control.Page.Controls.Add(control)
        ' Server.Execute runs the holder page as a child request and captures its output in the
        ' writer. Passing False clears the current request's form and query string collections for
        ' that child request.
        HttpContext.Current.Server.Execute(control.Page, stringWriter, False)
        Return stringWriter.ToString()
    End Function
End Class
