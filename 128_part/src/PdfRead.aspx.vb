' On each page load, passes the ItemID, BatchX and SequenceX query values to a SOAPDFX control,
' which is pointed at the host that served this request and asked to open the matching
' MailExtOpen.aspx page.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web

Imports System.Web.UI
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports SOAPDFX
Imports System.Drawing.Printing
Imports System.Web.SessionState

Partial Public Class soacsharp_PdfRead
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Casts the context profile to the default profile type; CType throws if another profile type
    ''' is configured.
    ''' </summary>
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


        Dim MailExtEnd As String = "MailExtSave.aspx?ItemID=" & Request.QueryString("ItemID") & "&BatchX=" & Request.QueryString("BatchX") & "&SequenceX=" & Request.QueryString("SequenceX")
        ' Missing query keys come back as Nothing and concatenate as empty text; with ItemID=5,
        ' BatchX=2 and SequenceX=7 this gives MailExtOpen.aspx?ItemID=5&BatchX=2&SequenceX=7.
        Dim MailExt As String = "MailExtOpen.aspx?ItemID=" & Request.QueryString("ItemID") & "&BatchX=" & Request.QueryString("BatchX") & "&SequenceX=" & Request.QueryString("SequenceX")
        Dim User As String = Request.QueryString("user")

        Dim SoapdfCtrl As New SOAPDFX.SOAPDFCtrl


        ' Authority is the host, plus the port when it is not the default, of the current request.
        SoapdfCtrl.Server = Request.Url.Authority
        SoapdfCtrl.ServerPort = "4357"
        SoapdfCtrl.Titlebar = False
        SoapdfCtrl.WebOpen(MailExt)


    End Sub


End Class
