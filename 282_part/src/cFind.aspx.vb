' Search dialog page for files under the catalog entry named by the CID query value. On first
' load, Page_Load shows that entry's path, puts the current user's name in the writer box and sets
' today as the end date. Button1_Click checks the dates, fills a ProcessStatesValue with the
' chosen criteria, then writes a script that sends the opener's right frame to the file list in
' SearchSP mode and closes the dialog.
Imports GARRAVEX
Imports GARRAVEX.Catalog
Imports GARRAVEX.Catalog.Account
Imports GARRAVEXLibrary


Public Class File_Find_cFind
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Path As Global.System.Web.UI.WebControls.Label
    Protected WithEvents writer As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents startdate As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents enddate As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Category As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Entry As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Pzed As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents NoPz As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents el1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents el2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents el3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents el4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents el5 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents el6 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Jyed As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Jying As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A blank end date means today, so only the start date must be typed.
        If enddate.Value = "" Then enddate.Value = Now.ToShortDateString()
        ' If either date is invalid, the method returns without writing a script, so the dialog
        ' stays open.
        If Not IsDate(enddate.Value) OrElse Not IsDate(startdate.Value) Then Exit Sub
        Dim file As New GARRAVEX_File
        Dim UserSP As New ProcessStatesValue

        With UserSP
            .CateGory = Category.Checked
            .Entry = Entry.Checked
            .CID = Request.QueryString("CID")
            .CName = writer.Value
            ' Moves the end to midnight after the chosen day, so the 5th becomes the 6th at 00:00.
            .EndDate = CDate(enddate.Value).AddDays(1)
            .Entry = Entry.Checked
            .Jyed = Jyed.Checked
            .Jying = Jying.Checked
            ' NoPz zeroes both flags; otherwise Pzing takes the raw R1 request value as it stands.
            If NoPz.Checked Then
                .Pzed = 0
                .Pzing = 0
            Else
                .Pzed = IIf(Pzed.Checked, 1, 0)
                .Pzing = Request("R1")
            End If
            .StartDate = startdate.Value
        End With

        ' dialogArguments is the window that opened this modal dialog.
        Response.Write("<script>window.dialogArguments.top.right.location.href='../../Filelist/FileList.aspx?SV=" + file.SerSVName + "&DB=" + file.SerDBName + "&Type=SearchSP&CID=" + EncodeQueryValue(Request.QueryString("CID")) + "';window.close();</script>")

    End Sub

    ''' <summary>
    ''' Returns an empty string for Nothing. It also turns apostrophes into %27, because UrlEncode
    ''' leaves them and the value sits in a single-quoted script string.
    ''' </summary>
    Private Function EncodeQueryValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return Server.UrlEncode(value).Replace("'", "%27")
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Postbacks skip this so values the user has edited are kept.
        If Page.IsPostBack Then Exit Sub

        Dim file As New GARRAVEX_File

        Path.Text = file.P_GetPath(Request.QueryString("CID"))
        writer.Value = file.UserCName
        enddate.Value = Now.ToShortDateString()
    End Sub

End Class
