Imports GARRAVEX
Partial Class ProcessMail_MailStart
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Retries mail creation with the same query string, so a failed attempt can be resubmitted
    ''' from the form.
    ''' </summary>
    Protected Sub Submit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Submit.Click
        AddNewMail()

    End Sub

    ''' <summary>
    ''' On the first request mail creation starts at once and a success redirects away. The form
    ''' below is only filled and shown when creation fails, and postbacks do not repeat it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            AddNewMail()
        End If

    End Sub
    ''' <summary>
    ''' Fills the read-only catalog fields from the first returned row, so the CID must match at
    ''' least one catalog row. FileDate must hold a date value for the cast to succeed.
    ''' </summary>
    Sub Get_cat_mes()
        Dim Cat As New GARRAVEX.Catalog.CatalogBase
        Dim dt As DataTable = Cat.GetCatalog(Request.QueryString("CID"))
        Subject.Text = dt.Rows(0)("Subject").ToString
        Author.Text = dt.Rows(0)("Author").ToString
        Tag.Text = dt.Rows(0)("Tag").ToString
        MJId.Text = dt.Rows(0)("Mj").ToString
        Emy.Text = dt.Rows(0)("Emergency").ToString
        Dim strDate As DateTime = CType(dt.Rows(0)("FileDate"), DateTime)
        FileDate.Text = strDate.ToLongDateString
        Dim suffixImg As New GARRAVEX.ICO.GetCreat
        '***********读档案附加档图示**************
        SuffixPhoto.ImageUrl = suffixImg.GetSufImgPath(CType(dt.Rows(0)("suffix"), String), 0, 0, 0, "", "32", False)
        '***********读档案附加档图示**************
    End Sub
    'Get File Attch
    Sub Get_Mail_Att()
        ' When OldBatch is given, the grid shows that earlier batch's attachments; otherwise it
        ' shows the catalog's own file list.
        If Request.QueryString("OldBatch") <> "" Then

            '可能转发往来，需取得往来附件档
            Dim Att As New GARRAVEX.ProcessMail.MailBase
            Dim dt As DataTable = Att.GetMail_Attach(Request.QueryString("CID"), CType(Request.QueryString("OldBatch"), Short), 0)
            File_Ext.DataSource = dt

        Else
            Dim CatAtt As New GARRAVEX.Catalog.CatalogBase
            Dim dt As DataTable = CatAtt.GetFile_List(Request.QueryString("CID"))
            File_Ext.DataSource = dt
        End If

        File_Ext.DataBind()
        ' The pager is hidden when all rows fit on one page.
        If File_Ext.PageCount = 1 Then
            File_Ext.PagerStyle.Visible = False

        Else
            File_Ext.PagerStyle.Visible = True
        End If
    End Sub
    '**********************Bind Emy DropDounList******************************
    Sub BindEmy()
        Dim Emy As New GARRAVEX.MisTable.Emergency
        MailEmy.DataSource = Emy.Emy_Get
        MailEmy.DataTextField = "Emergency"
        MailEmy.DataValueField = "Emergency"
        MailEmy.DataBind()
        MailEmy.SelectedIndex = MailEmy.Items.Count - 1 '默认为空白
    End Sub
    ''' <summary>
    ''' Chooses forward ("zf"), borrow or a new mail from the type parameter. Each call returns a
    ''' string array whose first three entries become the batch ID, sequence and mail ID.
    ''' </summary>
    Sub AddNewMail()
        Dim cat As New GARRAVEX.Catalog.CatalogBase
        Dim dtCat As DataTable = cat.GetCatalog(Request.QueryString("CID"))
        Dim M As New GARRAVEX.ProcessMail.NewMail
        Dim sBatChid, sCid, sMail, sSequence As String
        Dim sr As String()
        Dim MJId As String = dtCat.Rows(0)("Mj").ToString
        Try
            If Request.QueryString("type") = "zf" Then
                Dim Subject As String = String.Empty
                ' A forwarded mail's subject is the catalog subject with a forwarding prefix.
                Subject = "转发_" & dtCat.Rows(0)("Subject").ToString
                sr = M.ReturnMail(Request.QueryString("CID"), 12, 24, CType(Request.QueryString("OldMail"), Long), MJId, Subject)
            ElseIf Request.QueryString("type") = "Borrow" Then
                sr = M.BorrowMail(Request.QueryString("CID"), MJId)
            Else
                sr = M.AddNewMail(Request.QueryString("CID"), 12, 24, 0, MJId)
            End If
            ' A non-numeric CID throws here and ends up in the Catch block.
            sCid = Convert.ToInt64(Request.QueryString("CID"))
            sBatChid = CType(sr(0), Integer)
            sSequence = CType(sr(1), Integer)
            sMail = CType(sr(2), Integer)
            Response.Redirect("MailView_new.aspx?Cid=" & sCid & "&BatChID=" & sBatChid & "&Sequence=" & sSequence & "&MailID=" & sMail)
        Catch ex As Exception
            ' Repopulates the catalog details, attachment grid and emergency list, so the page can
            ' show the catalog details and be submitted again.
            Get_cat_mes()
            Get_Mail_Att()
            BindEmy()
            ' The message is JavaScript-encoded so quotes or line breaks in it cannot break the
            ' alert script.
            Response.Write("<script>alert('建立邮件失败!" + System.Web.HttpUtility.JavaScriptStringEncode(ex.Message) + "')</script>")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the 16-size icon path for a suffix; Get_cat_mes requests the 32 size.
    ''' </summary>
    Function GetICO(ByVal Suffix As String) As String
        Dim ico As New GARRAVEX.ICO.GetCreat
        Dim icoPath As String = ico.GetSufImgPath(Suffix, 0, 0, 0, "", "16", False)
        Return icoPath
    End Function
    Protected Sub File_Ext_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles File_Ext.PageIndexChanged
        ' The new index must be set before rebinding, because Get_Mail_Att binds the grid again
        ' from the data source.
        File_Ext.CurrentPageIndex = e.NewPageIndex
        Get_Mail_Att()

    End Sub
End Class
