Imports System.Web.UI
Imports System.IO

Public Class TWInfoManagement_Recount_SaveExcel
    Inherits System.Web.UI.Page

    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Select1 As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents AjaxFileList As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents TextArea1 As Global.System.Web.UI.HtmlControls.HtmlTextArea

    ''' <summary>
    ''' Copies the text area's raw value through an HtmlTextWriter into a StringWriter and sends it
    ''' with the Excel content type; Response.End stops the rest of the page from rendering, so the
    ''' body holds only that text.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sw As System.IO.StringWriter = New System.IO.StringWriter
        Dim ht As HtmlTextWriter = New HtmlTextWriter(sw)
        ht.Write(TextArea1.Value)
        Response.ContentType = "application/vnd.ms-excel"
        Response.Write(sw)
        Response.Flush()
        Response.End()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs before the postback check, so the Ajax proxy is registered on every request.
        Ajax.Utility.RegisterTypeForAjax(GetType(TWInfoManagement_Recount_SaveExcel))

        If IsPostBack Then Return
        Dim SysInfo As New GARRAVEX.System.GetQuatatix_Sys
        ' GetCatalog must return at least one row, because the root entry is read from its first
        ' row.
        Dim CId As Int64 = SysInfo.GetSysPara("mireMexTWInfoRid")
        Dim Catalog As New GARRAVEX.Catalog.CatalogBase()
        Dim dt As DataTable = Catalog.GetCatalog(CId)
        Select1.Items.Add(New System.Web.UI.WebControls.ListItem(dt.Rows(0)("Subject"), dt.Rows(0)("Id")))
        Select1Bind(CId, 0)

    End Sub

    ''' <summary>
    ''' Walks child categories depth-first, recursing only into rows whose Suffix starts with "#",
    ''' so each child is listed directly under its parent.
    ''' </summary>
    Public Sub Select1Bind(ByVal Id As Int64, ByVal i As Int32)


        Dim Catalog As New GARRAVEX.Catalog.CatalogBase()

        Dim dt As DataTable = Catalog.OpenCategory(Id, 0, "")

        For Each dr As DataRow In dt.Rows
            If dr("Suffix").ToString.StartsWith("#") Then
                Dim strCname As String = dr("Subject")
                ' Adds i+1 "├" marks, so depth 0 gets one mark and a grandchild (i=1) gets two.
                For k As Int32 = 0 To i
                    strCname = "├" + strCname
                Next
                Select1.Items.Add(New System.Web.UI.WebControls.ListItem(strCname, dr("Id")))
                Select1Bind(dr("Id"), i + 1)
            End If

        Next

    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function SaveFile(ByVal Subject As String, ByVal Html As String, ByVal CId As Int64) As String
        Dim AddFile As New GARRAVEX.Catalog.AddFile()
        AddFile.Cat_Subject = Subject
        AddFile.Cat_Suffix = ".xls"
        AddFile.Cat_ToFolderID = CId
        AddFile.NewFile(Html)
        Return "True"
    End Function


End Class
