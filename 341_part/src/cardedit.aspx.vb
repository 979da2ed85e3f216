Imports Ajax
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRAVEXLibrary

Partial Public Class CardEdit
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Path As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Mess As System.Web.UI.WebControls.Label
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
    Protected WithEvents ArchiveNoName As System.Web.UI.WebControls.Label
    Protected WithEvents ArchiveNo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GDBHName As System.Web.UI.WebControls.Label
    Protected WithEvents GDBH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DescriptionName As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Ext_Add As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Ext_OK As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Linkbutton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Ext_Canceled As System.Web.UI.WebControls.LinkButton
    Protected WithEvents tabsB As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents GetDate As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' CId holds the catalog id once the first request has resolved it, so GetCID reads it on later
    ''' postbacks before it looks at the query string.
    ''' </summary>
    Protected WithEvents CId As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' ChTextBox is reset to "0" on every load and in Edit, and Linkbutton1's client onclick resets
    ''' it too; the grid text boxes call the client function ChText() on each keyup.
    ''' </summary>
    Protected WithEvents ChTextBox As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Java As System.Web.UI.WebControls.Label
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

    '============编辑条目页面================
    Private EditDG As Boolean = False

    ''' <summary>
    ''' Every request resets ChTextBox, wires the hidden Linkbutton1 and registers the page so the
    ''' browser can call AjaxEdit and AjaxEditExt. Only the first GET checks rights, resolves the id
    ''' and fills the form. Postbacks rely on view state and their event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChTextBox.Value = "0"
        ' Linkbutton1 is hidden, so a save through it can only be started from client script.
        Linkbutton1.Attributes.Add("style", "display:none;")
        Linkbutton1.Attributes.Add("onclick", "document.getElementById('ChTextBox').value='0';")
        Utility.RegisterTypeForAjax(GetType(CardEdit))
        If Page.IsPostBack Then
        Else
            SetRight()
            Dim Id As Long = GetCID()
            ' An id of 0 means neither the hidden field nor the query string held one, so the form
            ' stays empty.
            If Id = 0 Then Exit Sub
            ' The id is stored in CId so that later postbacks and the grid's event handlers get it
            ' through GetCID without the query string.
            CId.Value = Id.ToString
            BIng(Id)
        End If
    End Sub
    ''' <summary>
    ''' The hidden field wins over the query string, and 0 is returned when both are empty. For
    ''' example, an empty CId and ?CID= 42 gives 42 after Trim. Non-numeric text makes
    ''' Convert.ToInt64 throw instead of returning 0.
    ''' </summary>
    Public Function GetCID() As Long
        Dim ID As Long = 0
        If CId.Value <> String.Empty Then
            ID = Convert.ToInt64(CId.Value)
        ElseIf Request.QueryString("CID") <> String.Empty Then
            ID = Convert.ToInt64(Request.QueryString("CID").ToString.Trim)
        End If
        Return ID
    End Function
    ''' <summary>
    ''' Reloads the whole form from the database for catalog Id: field captions, field values and
    ''' the attachment grid. Delete, Edit failures, GetDate and Linkbutton1 all call it again to
    ''' refresh the page after a change.
    ''' </summary>
    Public Sub BIng(ByVal Id As Long)
        Dim DBCF As New GARRAVEX_File
        Dim t As DataTable = DBCF.P_GetCatalog(Id)
        ' With no catalog row the method returns before touching any control, so the inputs keep
        ' whatever they showed before.
        If t Is Nothing Then Exit Sub
        If t.Rows.Count = 0 Then
            Exit Sub
        End If
        Path.Disabled = True
        GDBH.Disabled = True
        ArchiveNo.Disabled = True

        ' Kind is taken from the parent catalog's first row, so that parent row must exist or
        ' Rows(0) throws.
        Dim Pid As Long = t.Rows(0)("Pid")
        Dim Catl As New GARRAVEX.Catalog.CatalogBase
        Dim Kind As Int16
        Dim SqlDBConn As SqlClient.SqlConnection
        Kind = Catl.GetCatalog(Pid).Rows(0)("Kind")
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        SqlDBConn = UserConn.GetSqlDBconn

        ' HoldingType is 2 only when both Pid and Kind are 0. For example, Pid 0 with Kind 3 gives
        ' 1, and so does Pid 7 with Kind 0.
        Dim HoldingType As Int16 = IIf(Pid = 0 And Kind = 0, 2, 1)
        Dim getname As New ZaltaTro.ClToMod.Cls_ProName
        ' The Finally closes the connection from UserConn even when the caption lookup throws.
        Try
            getname.reshName(Kind, Pid, SqlDBConn, HoldingType)
            TagName.Text = getname.GetTName("Tag")
            FLHName.Text = getname.GetTName("FLH")
            AuthorName.Text = getname.GetTName("Author")
            FileDateName.Text = getname.GetTName("FileDate")
            SubjectName.Text = getname.GetTName("Subject")
            GeogIdName.Text = getname.GetTName("GeogId")
            DescriptionName.Text = getname.GetTName("Description")
            GDBHName.Text = getname.GetTName("GDBH")
            ArchiveNoName.Text = getname.GetTName("ArchiveNo")
            ' The Quantity input is captioned and filled from the Pages field, and Edit writes it
            ' back to Pages.
            QuantityName.Text = getname.GetTName("Pages")
        Finally
            SqlDBConn.Close()
        End Try

        ' Nullable columns are copied only when not null. On a refresh, a null column leaves the
        ' input holding its previous value rather than clearing it.
        If Not IsDBNull(t.Rows(0)("Description")) Then
            Description.Value = t.Rows(0)("Description")
        End If
        If Not IsDBNull(t.Rows(0)("GDBH")) Then
            GDBH.Value = t.Rows(0)("GDBH")
        End If
        If Not IsDBNull(t.Rows(0)("ArchiveNo")) Then
            ArchiveNo.Value = t.Rows(0)("ArchiveNo")
        End If
        If Not IsDBNull(t.Rows(0)("Pages")) Then
            Quantity.Value = t.Rows(0)("Pages")
        End If
        Path.Value = DBCF.P_GetPath(Id)
        If Not IsDBNull(t.Rows(0)("Tag")) Then
            Tag.Value = t.Rows(0)("Tag")
        End If
        If Not IsDBNull(t.Rows(0)("FLH")) Then
            FLH.Value = t.Rows(0)("FLH")
        End If
        If Not IsDBNull(t.Rows(0)("Author")) Then
            Author.Value = t.Rows(0)("Author")
        End If
        ' The date is shown in the short date format of the server's current culture, and Edit
        ' parses it back with CDate in that same culture.
        FileDate.Value = CDate(t.Rows(0)("FileDate")).ToShortDateString()
        Subject.Value = t.Rows(0)("Subject")
        If Not IsDBNull(t.Rows(0)("GeogId")) Then
            GeogId.Value = t.Rows(0)("GeogId")
        End If
        t = Nothing

        ' If the attachment query or bind throws, the Java label emits an alert script, and
        ' Ext_Add gets no onclick handler.
        Try
            t = DBCF.F_GetFile_htm(Id, "Ext")
            DataGrid1.DataSource = t
            DataGrid1.DataBind()
            ' The client function fGhzw opens the attach page for this item in a 440 by 245
            ' window.
            Ext_Add.Attributes.Add("onclick", "fGhzw('../file/Append_Attach.aspx?TypeX=File&ItemID=" & Id & "',440,245);")
        Catch ex As Exception
            Java.Text = "<script>alert('无法获取该条目的详细信息,请确认你有足够的权限阅读该文件!');</script>"
        End Try
    End Sub
    ''' <summary>
    ''' Re-reads everything from the database, so any unsaved edits in the form or the grid are
    ''' discarded.
    ''' </summary>
    Private Sub GetDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDate.Click
        Dim Id As Long = GetCID()
        If Id = 0 Then Exit Sub
        BIng(Id)
    End Sub

    ''' <summary>
    ''' Runs once per grid row during DataBind. It relies on a fixed column layout: cell 0 sequence
    ''' box, cell 1 subject box and Suffix span, cell 2 date box, cell 3 link text, cell 4 open
    ''' link, cell 5 delete button, cell 6 attachment ID and cell 7 sequence number.
    ''' </summary>
    Private Sub DataGrid1_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        Dim CIDint As String = GetCID.ToString
        Dim DBCF As New GARRAVEX_File
        If ((e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem)) And Not (e.Item.ItemType = ListItemType.EditItem) Then
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#f4f4f4'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")

            Dim OpenLink As HyperLink = CType(e.Item.Cells(4).Controls(1), HyperLink)
            ' The attachment's stored sequence from cell 7 identifies it to the exchange page,
            ' together with the catalog id.
            Dim Url As String = "../file/ExchangeZW.aspx?TypeX=Files_Ext&ItemID=" & CIDint & "&SequenceX=" & e.Item.Cells(7).Text
            OpenLink.Attributes.Add("onclick", "fGhzw('" & Url & "',410,280);")

            Dim Del As LinkButton = CType(e.Item.Cells(5).Controls(0), LinkButton)
            Del.Attributes.Add("onclick", "return confirm('你真的要删除吗?');")

            ' Cell 3's text is replaced by the HTML that F_GetLinkSubject builds for the
            ' attachment's Suffix and sequence.
            e.Item.Cells(3).Text = DBCF.F_GetLinkSubject(e.Item.DataItem("Suffix"), "", CInt(CIDint), "", 0, e.Item.Cells(7).Text, "浏览", 0)
        End If
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' HtmlSubject is read from the bound DataTable by row index, which only works while
            ' DataSource is that table during BIng's bind. The value is cut to its first tag. For
            ' example, "<img src='a.gif'>Report" becomes "<img src='a.gif'>", and text with no '>'
            ' becomes an empty string.
            Dim CS As String = CType(Me.DataGrid1.DataSource, DataTable).Rows.Item(e.Item.ItemIndex).Item("HtmlSubject")
            CS = CS.Substring(0, CS.IndexOf(">") + 1)
            Dim SInnerHtml As HtmlControls.HtmlGenericControl = CType(e.Item.Cells(1).FindControl("Suffix"), HtmlControls.HtmlGenericControl)
            ' The link opens ReadFile in a new window and passes the server name, database name,
            ' catalog id and sequence.
            SInnerHtml.InnerHtml = "<a href ='" & _
            Request.ApplicationPath & "/file/ReadFile.aspx?sv=" & DBCF.SerSVName & "&db=" & DBCF.SerDBName & "&CID=" & CIDint & "&Sequence=" & e.Item.Cells(7).Text & _
             "' target='_blank' border='0'>" & CS & "</a>"
        End If
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim Ch As TextBox
            Ch = CType(e.Item.Cells(0).FindControl("Seq"), TextBox)
            Ch.Attributes.Add("onkeyup", "ChText();")
            Ch = CType(e.Item.Cells(1).FindControl("Subject"), TextBox)
            Ch.Attributes.Add("onkeyup", "ChText();")
            Ch = CType(e.Item.Cells(2).FindControl("Date"), TextBox)
            Ch.Attributes.Add("onkeyup", "ChText();")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the attachment whose sequence is in cell 7, using the current user's credentials,
    ''' then rebinds the page so the grid and fields show the result.
    ''' </summary>
    Private Sub DataGrid1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.DeleteCommand
        Dim Id As Long = GetCID()
        Dim Del As New ZaltaTro.ClTo_D.Cls_DelFile_Ext_No
        Dim UserConn As New GARRAVEX_UserConn
        Dim SqlDBConn As SqlClient.SqlConnection = UserConn.U_GetSqlDBconn
        Del.CID = Id
        Del.OperationUid = UserConn.UserUID
        Del.Password = UserConn.UserPsw
        Del.Sequence = CInt(e.Item.Cells(7).Text)
        Try
            Del.DelFile_Ext_No(SqlDBConn)
        Finally
            SqlDBConn.Close()
        End Try
        BIng(Id)
    End Sub

    ''' <summary>
    ''' IIf evaluates both conversions whichever branch it keeps, so a bad value in either CId or
    ''' the query string ends in the alert. Otherwise the page saves and redirects to CardExt with
    ''' the id.
    ''' </summary>
    Private Sub Ext_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ext_OK.Click
        Dim Id As Long
        Try
            Id = IIf(CId.Value <> String.Empty, Convert.ToInt64(CId.Value), Convert.ToInt64(Request.QueryString("CID")))
        Catch ex As Exception
            Java.Text = "<script>alert('请选择条目!!');</script>"
            Exit Sub
        End Try
        Edit()
        Response.Redirect("CardExt.aspx?CID=" & Id.ToString)
    End Sub
    ''' <summary>
    ''' Collects every grid row, sorts the rows by the sequence the user typed and rewrites them
    ''' numbered 1 to n. It then saves the header fields. For example, typed sequences 5, 2 and 9
    ''' are stored as 2, 1 and 3. An unparseable sequence becomes 0 and sorts first, and an
    ''' unparseable date becomes the current time.
    ''' </summary>
    Public Sub Edit()
        Dim Id As Long = GetCID()
        If Id = 0 Then Exit Sub
        ChTextBox.Value = "0"
        Dim List As New ArrayList
        Dim a As Integer = 0
        Do While a <= DataGrid1.Items.Count - 1
            Dim SeqText As TextBox = CType(DataGrid1.Items.Item(a).Cells(0).FindControl("Seq"), TextBox)
            Dim SubjectText As TextBox = CType(DataGrid1.Items.Item(a).Cells(1).FindControl("Subject"), TextBox)
            Dim DateText As TextBox = CType(DataGrid1.Items.Item(a).Cells(2).FindControl("Date"), TextBox)
            ' Cell 6 holds the attachment row ID that UpdateExt uses to address the record.
            Dim Idint As Long = CType(DataGrid1.Items.Item(a).Cells(6).Text, Integer)
            Dim SeqInt As Integer
            Dim DateObj As Date
            Try
                SeqInt = CType(SeqText.Text, Integer)
            Catch ex As Exception
                SeqInt = 0
            End Try
            Try
                DateObj = CType(DateText.Text, Date)
            Catch ex As Exception
                DateObj = Now()
            End Try
            Dim Sd As New SeqShort(SeqInt)
            Sd.Id = Idint
            Sd.FileDate = DateObj
            Sd.Subject = SubjectText.Text
            List.Add(Sd)
            a = a + 1
        Loop
        ' ArrayList.Sort uses SeqShort.CompareTo and is not stable, so rows typed with the same
        ' sequence may come out in either order.
        List.Sort()
        Dim B As Integer = 0
        Dim Sds As SeqShort
        Do While B <= List.Count - 1
            Sds = List(B)
            ' The new sequence is the sorted position plus one, so gaps and duplicates in the
            ' typed numbers collapse into 1, 2, 3 and so on.
            UpdateExt(Sds.Id, B + 1, Sds.Subject, Sds.FileDate)
            B = B + 1
        Loop
        ' Each header field is written by its own call, so a later failure does not undo the
        ' fields already saved.
        Dim dbcp As New GARRAVEX_File
        dbcp.P_ReFieldValue(Id, "Tag", Tag.Value)
        dbcp.P_ReFieldValue(Id, "Subject", Subject.Value)
        dbcp.P_ReFieldValue(Id, "Author", Author.Value)
        dbcp.P_ReFieldValue(Id, "GeogID", GeogId.Value)
        dbcp.P_ReFieldValue(Id, "FLH", FLH.Value)
        dbcp.P_ReFieldValue(Id, "Description", Description.Value)
        dbcp.P_ReFieldValue(Id, "Pages", Quantity.Value)
        ' A bad FileDate only skips that one field. The alert is written straight into the
        ' response, and BIng reloads the form from the database.
        Try
            dbcp.P_ReFieldValue(Id, "FileDate", CDate(FileDate.Value).ToShortDateString())
        Catch ex As Exception
            Response.Write("<script>alert('日期格式有误,更新日期失败!')</script>")
            BIng(Id)
        End Try
    End Sub

    ''' <summary>
    ''' Browser-callable version of Edit's header save, for the same catalog fields except
    ''' Description and Pages. It returns an empty string on success, or the alert text when
    ''' FileDate cannot be parsed after the other five fields have been written.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function AjaxEdit(ByVal CIDint As Long, ByVal Tag As String, ByVal FLH As String, ByVal Subject As String, ByVal Author As String, ByVal GeogID As String, ByVal FileDate As String) As String
        Dim DBCP As New GARRAVEX_File
        DBCP.P_ReFieldValue(CIDint, "Tag", Tag)
        DBCP.P_ReFieldValue(CIDint, "Subject", Subject)
        DBCP.P_ReFieldValue(CIDint, "Author", Author)
        DBCP.P_ReFieldValue(CIDint, "GeogID", GeogID)
        DBCP.P_ReFieldValue(CIDint, "FLH", FLH)
        Try
            DBCP.P_ReFieldValue(CIDint, "FileDate", CDate(FileDate).ToShortDateString())
        Catch ex As Exception
            Return "日期格式有误,更新日期失败!"
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Mes packs the rows, separated by "*Mes*", and each row holds sequence, subject and date
    ''' separated by "*MesCat*". Segment a is paired with row a of F_GetFile_Ext by position, so the
    ''' client must send rows in that order. More segments than rows throws.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function AjaxEditExt(ByVal CIDint As Long, ByVal Mes As String) As String
        ' For example, "2*MesCat*Intro*MesCat*x" gives sequence 2 and subject Intro, and since "x"
        ' is not a date, the date falls back to Now.
        Dim Str() As String = Split(Mes, "*Mes*")
        Dim DBCF As New GARRAVEX_File
        Dim t As DataTable = DBCF.F_GetFile_Ext(CIDint)
        Dim List As New ArrayList
        Dim a As Integer
        For a = 0 To Str.Length - 1
            Dim StrCat() As String = Split(Str(a), "*MesCat*")
            Dim Idint As Long = CType(t.Rows(a)("ID"), Integer)
            Dim SeqInt As Integer
            Dim DateObj As Date
            Try
                SeqInt = CType(StrCat(0), Integer)
            Catch ex As Exception
                SeqInt = 0
            End Try
            Try
                DateObj = CType(StrCat(2), Date)
            Catch ex As Exception
                DateObj = Now()
            End Try

            Dim Sd As New SeqShort(SeqInt)
            Sd.Id = Idint
            Sd.FileDate = DateObj
            Sd.Subject = StrCat(1)
            List.Add(Sd)
        Next
        List.Sort()
        Dim B As Integer
        For B = 0 To List.Count - 1
            Dim Sds As SeqShort = List(B)
            ' The catalog id is passed explicitly because an Ajax call has no page controls from
            ' which to read CId.
            UpdateExt(Sds.Id, CIDint, B + 1, Sds.Subject, Sds.FileDate)
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Packs one attachment update into a catalog update call. The attachment ID goes into
    ''' Quantity, the new sequence into Pages and the short date string into FileDate. State is
    ''' fixed at -999, and Author, Emergency and Rela are sent empty.
    ''' </summary>
    Public Sub UpdateExt(ByVal ID As Long, ByVal CIDint As Integer, ByVal Seq As Integer, ByVal Subject As String, ByVal Filedate As Date)
        Dim C As New ZaltaTro.ClTo_U.Cls_UpdateCatalog
        Dim UserConn As New GARRAVEX_UserConn
        Dim SqlDBConn As SqlClient.SqlConnection = UserConn.U_GetSqlDBconn
        C.CID = CIDint
        C.Quantity = ID
        C.State = -999
        C.Subject = Subject
        C.FileDate = Filedate.ToShortDateString
        C.Pages = Seq
        C.OperationUid = UserConn.UserUID
        C.Password = UserConn.UserPsw
        C.Author = ""
        C.Emergency = ""
        C.Rela = ""
        Try
            C.UpdateCatalog(SqlDBConn)
        Finally
            SqlDBConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Postback overload that takes the catalog id from GetCID.
    ''' </summary>
    Public Sub UpdateExt(ByVal ID As Long, ByVal Seq As Integer, ByVal Subject As String, ByVal Filedate As Date)
        Dim Id1 As Long = GetCID()
        UpdateExt(ID, Id1, Seq, Subject, Filedate)
    End Sub

    ''' <summary>
    ''' Returns to CardExt, and keeps the catalog id in the query string only when one is known.
    ''' </summary>
    Private Sub Ext_Canceled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ext_Canceled.Click
        Dim Id As Long = GetCID()
        If Id = 0 Then
            Response.Redirect("CardExt.aspx")
        Else
            Response.Redirect("CardExt.aspx?CID=" & Id.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Asks the rights check whether the current user may write this catalog. If not,
    ''' Response.Redirect sends the user to the read view and ends the request, so the rest of
    ''' Page_Load does not run.
    ''' </summary>
    Public Sub SetRight()
        Dim Id As Long = GetCID()
        If Id = 0 Then Exit Sub

        Dim Gr As New ZaltaTro.ClTo_G.Cls_GetRight
        Dim UserConn As New GARRAVEX_UserConn
        Dim SqlDBConn As SqlClient.SqlConnection = UserConn.U_GetSqlDBconn
        Gr.ID = CInt(Id)
        Gr.OperationUid = UserConn.UserUID
        Gr.Password = UserConn.UserPsw
        Try
            Gr.GetRight(SqlDBConn)
        Finally
            SqlDBConn.Close()
        End Try
        If Gr.CanWrite = False Then
            Response.Redirect("CardExt.aspx?CID=" & Id.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Saves the form through Edit, reloads it from the database with BIng, then shows a success
    ''' alert. The alert is shown even when Edit reported a date error.
    ''' </summary>
    Private Sub Linkbutton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton1.Click
        Dim Id As Long = GetCID()
        If Id = 0 Then Exit Sub
        Edit()
        BIng(Id)
        Java.Text = "<script>alert('成功保存!');</script>"
    End Sub

    ''' <summary>
    ''' Holds one attachment row's edited values, so the rows can be sorted by the sequence the user
    ''' typed before they are renumbered.
    ''' </summary>
    Public Class SeqShort
        Implements IComparable
        Public newSeq As Integer
        Public Id As Long
        Public Subject As String
        Public FileDate As Date
        Sub New(ByVal MynewSeq As Integer)
            newSeq = MynewSeq
        End Sub
        ''' <summary>
        ''' Ordering is by newSeq alone. Passing anything other than a SeqShort makes the CType
        ''' throw.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim otherSeqShort As SeqShort = CType(obj, SeqShort)
            Return newSeq.CompareTo(otherSeqShort.newSeq)
        End Function
    End Class
End Class
