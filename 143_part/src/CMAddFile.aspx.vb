Imports System.IO
Imports System.Web.ui.HtmlControls
Partial Public Class Client_Management_CMAddFile
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    ''' <summary>
    ''' Adds a file to the folder given by the ID query-string value. On first load the page fills
    ''' the path, author, date and two dropdowns from GARRAVEX_Table. On submit the button click
    ''' builds a GARRAVEX_Add_File from the form and stores an uploaded file, HTML or plain text.
    ''' The ID is then handed back through window.returnValue and the window closes.
    ''' </summary>
    Protected WithEvents path As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Subject As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Author As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' When no file is uploaded, "1" here selects HTML storage and any other value selects plain
    ''' text.
    ''' </summary>
    Protected WithEvents Type As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Tag As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents FileDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MjID As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Emy As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Description As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents UPDataFile As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents Txt As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Htm As System.Web.UI.WebControls.HyperLink
    Protected WithEvents TxtBox As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents JavaScript As System.Web.UI.WebControls.Label
    Protected WithEvents ImageButton1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        Txt.Attributes.Add("onclick", "emode();")
        Htm.Attributes.Add("onclick", "hightmode();")
        ImageButton1.Attributes.Add("onclick", "setTextValue();")
        If Not Page.IsPostBack Then
            Load_page()
        End If
        ' This is set on every request, postbacks included, so the client always starts in
        ' hightmode.
        JavaScript.Text = "<script>hightmode();</script>"
    End Sub
    Sub Load_page()
        Dim Table As New GARRAVEXLibrary.GARRAVEX_Table
        ' CLng throws if ID is missing or not numeric; the same ID later becomes the target
        ' folder.
        path.Value = Table.P_GetPath(CLng(Request.QueryString("ID")))
        path.Attributes.Add("title", path.Value)
        Author.Value = Table.UserCName
        FileDate.Value = Now().ToShortDateString
        Dim DT1 As DataTable
        DT1 = Table.T_MiJi_Get
        MjID.DataSource = DT1
        MjID.DataTextField = "Name"
        MjID.DataValueField = "MjID"
        MjID.DataBind()
        ' Each dropdown defaults to the last row of its table; an empty table gives index -1.
        MjID.SelectedIndex = MjID.Items.Count - 1
        Dim DT2 As DataTable
        DT2 = Table.T_Emy_Get()
        Emy.DataSource = DT2
        Emy.DataTextField = "Emergency"
        Emy.DataValueField = "Emergency"
        Emy.DataBind()
        Emy.SelectedIndex = Emy.Items.Count - 1
    End Sub

    Private Sub ImageButton1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.ServerClick
        Dim File As New GARRAVEXLibrary.GARRAVEX_Add_File
        File.Cat_Subject = Subject.Value
        ' The suffix is always .htm, whichever of the three branches stores the content.
        File.Cat_Suffix = ".htm"
        File.Cat_ToFolderID = CLng(Request.QueryString("ID"))
        File.Catalog.Author = Author.Value
        File.Catalog.FileDate = FileDate.Value
        ' CShort throws on an empty or out-of-range value.
        File.Catalog.MjID = CShort(MjID.Value)
        File.Catalog.Emergency = Emy.Value
        File.Catalog.Tag = Tag.Value
        File.Catalog.Description = Description.Value
        ' A chosen upload wins over the text box, so Type is read only when no file was picked.
        If UPDataFile.Value <> "" Then '文件上传
            File.AF_NewFile_InputFile(Request.Files("UPDataFile"))
        ElseIf Type.Value = "1" Then '超文本
            File.AF_NewFile_Html(Request("TxtBox"), Request.Files)
        Else '文本
            File.AF_NewFile_Txt(Request("TxtBox"))
        End If
        ' QueryString lookup ignores case, so "Id" reads the same value as "ID"; Response.End
        ' stops further processing.
        Response.Write("<Script>window.returnValue='" & Request.QueryString("Id") & "';window.close()</Script>")
        Response.End()
    End Sub

End Class
