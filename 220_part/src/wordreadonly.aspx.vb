' Opens a requested document read-only through a SOAOfficeX control. Page_Load copies ItemID,
' BatchX and SequenceX from the query string into a save URL and an open URL. It then picks a read
' work mode and type library from the Suffix parameter, sets the control's server, port, save URL
' and hidden title bar, menus and toolbars, and finally calls WebOpen.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail

Public Class soacsharp_WordReadOnly
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''Head1 控件。
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''form1 控件。
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile 属性。
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance 属性。
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim LinkURL2 As String, TypeLib As String, UrlX1 As String
        ' The same three query values feed both URLs, so the save and open pages receive identical
        ' item keys. A missing value becomes an empty string in the URL.
        UrlX1 = "MailExtSave.aspx?ItemID=" & Request.QueryString("ItemID") & _
                "&BatchX=" & Request.QueryString("BatchX") & _
                "&SequenceX=" & Request.QueryString("SequenceX")
        LinkURL2 = "MailExtOpen.aspx?ItemID=" & Request.QueryString("ItemID") & _
                                       "&BatchX=" & Request.QueryString("BatchX") & _
                                       "&SequenceX=" & Request.QueryString("SequenceX")
        Dim oOffice As New SOAOfficeX.SOAOfficeCtrl()
        Dim wmode As SOAOfficeX.soaWorkMode
        ' These Word defaults stay in force when Suffix matches no case, so "pdf" opens in soaRead
        ' with Word.Document.
        wmode = SOAOfficeX.soaWorkMode.soaRead
        TypeLib = "Word.Document"
        ' Suffix must be present, because an absent key returns Nothing and ToLower then throws.
        ' Matching ignores case, so "DOCX" takes the Word branch.
        Select Case Request.QueryString("Suffix").ToLower
            Case "doc", "docx"
                wmode = SOAOfficeX.soaWorkMode.soaRead
                TypeLib = "Word.Document"
            Case "xls", "xlsx"
                wmode = SOAOfficeX.soaWorkMode.soaExcelRead
                TypeLib = "Excel.Sheet"
            Case "pptx", "ppt"
                wmode = SOAOfficeX.soaWorkMode.soaPPTRead
                TypeLib = "PowerPoint.Show"
        End Select

        ' Authority gives the current request's host, plus its port when that is not the default.
        oOffice.Server = Request.Url.Authority
        oOffice.ServerPort = "4357"
        oOffice.SaveDocURL = UrlX1
        oOffice.Titlebar = False
        oOffice.Menubar = False
        oOffice.Toolbars = False
        ' The open URL, the chosen work mode and the type library are passed together here, while
        ' the save URL was set earlier through SaveDocURL.
        oOffice.WebOpen(LinkURL2, wmode, "User", TypeLib)

    End Sub

End Class
