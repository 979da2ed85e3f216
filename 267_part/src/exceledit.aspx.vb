Imports System.Web
Imports System.Web.UI
Imports SOAOfficeX
Imports soacs = SOAOfficeX


Partial Public Class soacsharp_ExcelEdit
    Inherits Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' True only when the system parameter SOAOfficeSeal reads "on" in any letter case; it is
    ''' recomputed on every page load.
    ''' </summary>
    Public SOAOfficeSeal As Boolean = False
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sys As New GARRAVEX.System.GetQuatatix_Sys
        SOAOfficeSeal = sys.GetSysPara("SOAOfficeSeal").ToLower = "on"
        Dim sPath, sTitle, sURL As String
        ' Each forwarded value is URL-encoded so an ampersand or equals sign inside it cannot
        ' split the query, and the same query goes to both the open and save pages so they address
        ' the same item.
        Dim sQuery As String = "ItemID=" + HttpUtility.UrlEncode(Request.QueryString("ItemID")) + "&BatchX=" + HttpUtility.UrlEncode(Request.QueryString("BatchX")) + "&SequenceX=" + HttpUtility.UrlEncode(Request.QueryString("SequenceX"))
        sURL = "MailExtSave.aspx?" + sQuery
        sPath = "MailExtOpen.aspx?" + sQuery
        Dim strUsername As String = Request.QueryString("user")

        Dim oOffice As New SOAOfficeCtrl
        ' An unmatched suffix such as "pdf" keeps these defaults: PowerPoint mode with a Word
        ' title.
        Dim officetype As soaWorkMode = soaWorkMode.WebSaveAsPPT
        sTitle = "Word.Document"
        Select Case Request.QueryString("Suffix").ToLower
            Case "doc", "docx"
                officetype = soaWorkMode.WebSaveAsWord
                sTitle = "Word.Document"
            Case "xls", "xlsx"
                officetype = soaWorkMode.WebSaveAsExcel
                sTitle = "Excel.Sheet"
            Case "pptx", "ppt"
                officetype = soaWorkMode.WebSaveAsPPT
                sTitle = "PowerPoint.Show"
        End Select
        ' Authority is the request's host plus any non-default port, while the control's port is
        ' set separately.
        oOffice.Server = Request.Url.Authority
        oOffice.ServerPort = "4357"
        oOffice.SaveDocURL = sURL
        oOffice.Titlebar = False
        oOffice.Menubar = False
        oOffice.Toolbars = True
        ' WebOpen runs after every property is set, so the document loads from sPath and saves to
        ' SaveDocURL.
        oOffice.WebOpen(sPath, officetype, strUsername, sTitle)
    End Sub
End Class
