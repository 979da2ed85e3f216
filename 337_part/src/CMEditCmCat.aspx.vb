''' <summary>
''' Edits one catalog record whose ID comes from the CID query string. On the first request,
''' Page_Load reads the record and copies each non-null column into the matching form field. On
''' postback, the button handler writes every field back under the same ID, one column per call. It
''' then hands the ID back to the opening window and closes the page. Filling the fields only on the
''' first request is what keeps the user's edits intact for the save.
''' </summary>
Public Class Client_Management_CMEditCmCat
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''Subject 控件。
    '''</summary>
    Protected WithEvents Subject As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''GeogId 控件。
    '''</summary>
    Protected WithEvents GeogId As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Tag 控件。
    '''</summary>
    Protected WithEvents Tag As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Author 控件。
    '''</summary>
    Protected WithEvents Author As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''ZTC 控件。
    '''</summary>
    Protected WithEvents ZTC As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''FLH 控件。
    '''</summary>
    Protected WithEvents FLH As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Des 控件。
    '''</summary>
    Protected WithEvents Des As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''ImageButton1 控件。
    '''</summary>
    Protected WithEvents ImageButton1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Form1 控件。
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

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

    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPageNoCache()
        ' The fields are filled only on the first request; reloading them on postback would
        ' overwrite the user's edits before the click handler reads them.
        If Page.IsPostBack = False Then
            Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
            Dim dt As DataTable
            dt = GARRAVEX.P_GetCatalog(Request.QueryString("CID"))
            ' If no record matches CID, the fields are left empty and nothing else is loaded.
            If dt.Rows.Count = 0 Then Exit Sub
            ' Each column is checked for DBNull because converting DBNull to the String Value
            ' would throw.
            If IsDBNull(dt.Rows(0).Item("Subject")) = False Then
                Subject.Value = dt.Rows(0).Item("Subject")
            End If
            If IsDBNull(dt.Rows(0).Item("GeogId")) = False Then
                GeogId.Value = dt.Rows(0).Item("GeogId")
            End If
            If IsDBNull(dt.Rows(0).Item("Tag")) = False Then
                Tag.Value = dt.Rows(0).Item("Tag")
            End If
            If IsDBNull(dt.Rows(0).Item("Author")) = False Then
                Author.Value = dt.Rows(0).Item("Author")
            End If
            If IsDBNull(dt.Rows(0).Item("ZTC")) = False Then
                ZTC.Value = dt.Rows(0).Item("ZTC")
            End If
            If IsDBNull(dt.Rows(0).Item("FLH")) = False Then
                FLH.Value = dt.Rows(0).Item("FLH")
            End If
            If IsDBNull(dt.Rows(0).Item("Description")) = False Then
                Des.Value = dt.Rows(0).Item("Description")
            End If
        End If

    End Sub


    Private Sub ImageButton1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.ServerClick
        ' An empty Subject blocks the whole save; no field is written.
        If Me.Subject.Value <> "" Then
            Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
            Dim ID As Long
            ' The CID string is implicitly converted to Long, so a missing or non-numeric CID
            ' throws here.
            ID = Request.QueryString("CID")
            ' Each column is written by its own call, so all seven values, including empty ones,
            ' overwrite the stored record.
            GARRAVEX.P_ReFieldValue(ID, "Subject", Subject.Value)
            GARRAVEX.P_ReFieldValue(ID, "GeogId", GeogId.Value)
            GARRAVEX.P_ReFieldValue(ID, "Tag", Tag.Value)
            GARRAVEX.P_ReFieldValue(ID, "Author", Author.Value)
            GARRAVEX.P_ReFieldValue(ID, "Description", Des.Value)
            GARRAVEX.P_ReFieldValue(ID, "ZTC", ZTC.Value)
            GARRAVEX.P_ReFieldValue(ID, "FLH", FLH.Value)

            ' The ID becomes the dialog's return value before the window closes, and Response.End
            ' stops the rest of the page from rendering.
            Response.Write("<Script>window.returnValue=" & ID & ";window.close()</Script>")
            Response.End()
        Else
            ' On this path the page renders again with the posted values still in place, because
            ' Page_Load skips reloading on postback.
            Response.Write("<Script>alert('请输入客户名称!');</Script>")
        End If
    End Sub


End Class
