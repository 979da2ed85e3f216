''' <summary>
''' Serves a no-cache form page for adding a file entry under the folder whose ID comes from the
''' query string. On first load it fills the date box with today's date, reads that folder's catalog
''' row to get its Kind, and sets each field's caption from a name lookup that uses a database
''' connection, which it closes afterwards. When the button is clicked, its handler copies the form
''' values onto an add-file object and saves it into the same folder with an .htm suffix. It then
''' writes a script that passes the folder ID back to the opening window and closes the window, with
''' the ID escaped by JsString.
''' </summary>
Public Class BankCard_CardAddFile
    Inherits System.Web.UI.Page

    Protected WithEvents SubjectName As System.Web.UI.WebControls.Label
    Protected WithEvents Subject As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents AuthorName As System.Web.UI.WebControls.Label
    Protected WithEvents Author As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents TagName As System.Web.UI.WebControls.Label
    Protected WithEvents Tag As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents FLHName As System.Web.UI.WebControls.Label
    Protected WithEvents FLH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents FileDateName As System.Web.UI.WebControls.Label
    Protected WithEvents FileDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents QuantityName As System.Web.UI.WebControls.Label
    Protected WithEvents Quantity As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GeogIdName As System.Web.UI.WebControls.Label
    Protected WithEvents GeogId As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DescriptionName As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ImageButton1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These headers make the browser refetch the page every time, so the captions and default
        ' date are rebuilt on each visit.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        If IsPostBack Then

        Else
            FileDate.Value = Now.ToShortDateString
            '显示
            Dim intId As Long = CLng(Request.QueryString("ID"))
            Dim lCls As New GARRAVEX.Catalog.CatalogBase
            Dim dtb As DataTable = lCls.GetCatalog(intId)
            ' This reads row 0 without a check, so an ID with no catalog row raises an error here.
            Dim nKind As Short = dtb.Rows(0)("Kind")

            Dim uc As New GARRAVEX.UserConn.UserConn
            Dim uconn As SqlClient.SqlConnection = uc.GetSqlDBconn

            ' The type is 2 only when both the ID and the Kind are 0, for example ID=0 with
            ' Kind=0; any other combination gives 1.
            Dim [cType] As Short = 0
            If intId = 0 And nKind = 0 Then
                [cType] = 2
            Else
                [cType] = 1
            End If

            Dim lClass As New ZaltaTro.ClToMod.Cls_ProName
            lClass.reshName(nKind, intId, uconn, [cType])

            SubjectName.Text = lClass.GetTName("Subject", 2)
            AuthorName.Text = lClass.GetTName("Author", 2)
            TagName.Text = lClass.GetTName("Tag", 2)
            FLHName.Text = lClass.GetTName("FLH", 2)
            FileDateName.Text = lClass.GetTName("FileDate", 2)
            QuantityName.Text = lClass.GetTName("Pages", 2)
            GeogIdName.Text = lClass.GetTName("GeogId", 2)
            DescriptionName.Text = lClass.GetTName("Description", 2)

            uconn.Close()
        End If

    End Sub

    Private Sub ImageButton1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.ServerClick
        Dim addCls As New GARRAVEXLibrary.GARRAVEX_Add_File
        addCls.Cat_Subject = Subject.Value
        addCls.Cat_Suffix = ".htm"
        addCls.Cat_ToFolderID = CLng(Request.QueryString("ID"))

        addCls.Catalog.Author = Author.Value
        addCls.Catalog.FileDate = FileDate.Value
        ' An empty box leaves Pages unset, but text that is not a number makes CShort throw.
        If Quantity.Value <> "" Then
            addCls.Catalog.Pages = CShort(Quantity.Value)
        End If
        addCls.Catalog.MjID = 5 '文件
        addCls.Catalog.FLH = FLH.Value
        addCls.Catalog.Emergency = "普通"
        addCls.Catalog.Tag = Tag.Value
        addCls.Catalog.GeogID = GeogId.Value
        addCls.Catalog.Description = Description.Value
        addCls.AF_NewFile_Txt("")

        ' The client reads window.returnValue to learn which folder received the new file.
        Response.Write("<Script>window.returnValue='" & JsString(Request.QueryString("Id")) & "';window.close()</Script>")
        Response.End()

    End Sub

    Private Shared Function JsString(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each ch As Char In value
            Dim code As Integer = Convert.ToInt32(ch)
            If code < 128 AndAlso Char.IsLetterOrDigit(ch) Then
                sb.Append(ch)
            Else
                sb.Append("\u").Append(code.ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
End Class
