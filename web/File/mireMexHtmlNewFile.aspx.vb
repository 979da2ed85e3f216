''' <summary>
''' Written for 046's 新建 and 332's 网页文件 (no part holds it): a new HTML file, its title and the editor's page,
''' in the folder ID, through GARRAVEX.Catalog.AddFile as 106 and 080 write theirs.
''' </summary>
Partial Public Class File_mireMexHtmlNewFile
    Inherits System.Web.UI.Page
    Protected WithEvents Subject As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EditControl1 As HtmlEdit_EditControl
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Button1.Attributes.Add("onclick", "EditSave();")
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Subject.Value.Trim = "" Then
            Response.Write("<script>alert('请输入标题');</script>")
            Return
        End If
        Dim NewFile As New AddFile(CLng(Request.QueryString("ID")))
        NewFile.Subject = Subject.Value.Trim
        NewFile.Cat_Suffix = ".htm"
        Dim nID As Long = NewFile.Add_Catalog()
        NewFile.NewFile_Html(nID, EditControl1.GetInnerHTML_hasImg(nID))
        Response.Write("<script>try{(window.dialogArguments||window.opener).document.forms[0].submit();}catch(e){}window.close();</script>")
        Response.End()
    End Sub
End Class
