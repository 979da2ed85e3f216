' Lets the user pick an author for the CID in the query string and returns the choice to the
' window that opened this page. A connection from ClsPub is opened on every request and closed in
' Page_Unload; the list is filled only on the first request.
Imports ZaltaTro
Imports System.Data.SqlClient

Partial Class Property_AuthorList
    Inherits System.Web.UI.Page
    Private cnn As SqlConnection

    ''' <summary>
    ''' The past expiry and no-cache headers make the browser reload the list each time.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SetPageNoCache()
        Me.butSubmit.Attributes.Add("class", "forbutton")
        ''建立連線
        Dim clAP As New ClsPub
        cnn = clAP.cnQuatatix

        If Not Page.IsPostBack Then
            Dim AP As New ClTo_G.Cls_GetAuthor
            ' CLng throws if CID is not numeric.
            AP.CID = CLng(Request.QueryString("CID"))
            Dim dt As DataTable = AP.GetAuthor(cnn)
            With Me.DropDL
                .DataSource = dt
                .DataTextField = "Author"
                ' Text and value are both Author, so SelectedValue is the name itself.
                .DataValueField = "Author"
                .DataBind()
            End With
        End If

    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub

    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click

        Dim strValue As String
        ' An empty list gives -1, so an empty string is returned.
        If Me.DropDL.SelectedIndex > -1 Then
            strValue = Me.DropDL.SelectedValue
        Else
            strValue = ""
        End If
        ' Encoding keeps a name like O'Brien from ending the script string early.
        Response.Write("<Script>window.returnValue='" & System.Web.HttpUtility.JavaScriptStringEncode(strValue) & "';window.close()</Script>")
        ' Only the script is sent; the page is not rendered.
        Response.End()

    End Sub
End Class
