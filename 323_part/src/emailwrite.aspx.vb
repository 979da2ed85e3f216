Imports System.Web
Imports GARRAVEXLibrary
Imports GARRAVEX.UserConn
Imports GARRAVEX.Catalog

''' <summary>
''' Builds the page for composing a mail into the folder named by the query string ID. On first load
''' it fills the two dropdowns and sets default values for author, date and path. On submit, NewFile
''' first saves the message as a catalog file, and AddNewMail then creates the mail record from that
''' file's ID. The browser is then redirected to a view page. Both Page_Load and the click handler
''' call GetID, which stops the response when the ID is unusable.
''' </summary>
Public Class ProcessMail_EmailWrite
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents path As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Subject As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Author As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Tag As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents FileDate As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MjID As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Emy As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Description As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents File1 As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents EditControl1 As Global.HtmlEdit_EditControl
    Protected WithEvents JavaScript As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        EditControl1.ControlHeight = 280
        Dim aID As Int64 = GetID()
        Dim Table As New GARRAVEXLibrary.GARRAVEX_Table
        If Not Page.IsPostBack Then
            MjID.DataSource = Table.T_MiJi_Get()
            MjID.DataTextField = "Name"
            MjID.DataValueField = "MjID"
            MjID.DataBind()

            Emy.DataSource = Table.T_Emy_Get()
            Emy.DataTextField = "Emergency"
            Emy.DataValueField = "Emergency"
            Emy.DataBind()

            ' Each list defaults to its last bound item.
            Emy.SelectedIndex = Emy.Items.Count - 1
            MjID.SelectedIndex = MjID.Items.Count - 1


            ' The table object is cast to read the current user's name, and CType throws if that
            ' conversion is not valid.
            Author.Value = CType(Table, GARRAVEXLibrary.GARRAVEX_UserConn).UserCName
            FileDate.Value = Now.ToShortDateString
            Dim P As New GARRAVEXLibrary.GARRAVEX_Public
            path.Value = P.P_GetPath(aID)
        End If

        ' The client click runs AttachSubmit, then posts back, then disables and relabels the
        ' button so a second click cannot submit twice.
        Button1.Attributes.Add("onclick", "AttachSubmit();" + Page.ClientScript.GetPostBackEventReference(Button1, "Click") + ";this.disabled=true; this.value='提交中...';")

    End Sub

    Protected Sub ImageButton1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ID As Int64
        Dim NewMail As New GARRAVEX.ProcessMail.NewMail
        Dim Para() As String
        Dim EM As New GARRAVEX.UserConn.UserConn
        ' The file must exist first, because its ID is what the mail record is tied to.
        ID = NewFile(GetID())

        ' The display text of the selected MjID item is used here, while NewFile stores its value;
        ' Para(0) to Para(2) feed the redirect.
        Para = NewMail.AddNewMail(ID, Request("Mode"), 24, 0L, MjID.Items(MjID.SelectedIndex).Text)
        Response.Redirect("MailView_new.aspx?SV=" & EM.SerSVName & "&DB=" & EM.SerDBName & "&CID=" & ID & "&BatChID=" & Para(0) & "&Sequence=" & Para(1) & "&MailID=" & Para(2))

    End Sub

    Public Function GetID() As Int64
        Dim aID As Int64 = -1
        ' A missing or zero ID writes an alert script, and Response.End stops the page. A
        ' non-numeric ID throws on the numeric comparison.
        If Request.QueryString("ID") = "" OrElse Request.QueryString("ID") = 0 Then
            Response.Write("<script>alert('你没有发件箱!');window.close();</script>")
            Response.End()
        Else
            aID = Request.QueryString("ID")
            ' Negative IDs get the same alert and stop.
            If aID < 0 Then
                Response.Write("<script>alert('你没有发件箱!');window.close();</script>")
                Response.End()
            End If
        End If
        Return aID
    End Function


    '创建新NewFile
    Public Function NewFile(ByVal CID As Int64) As Int64
        Dim Catalog As New AddFile
        Catalog.Cat_Subject = Subject.Value
        Catalog.Cat_Suffix = ".htm"
        Catalog.Cat_ToFolderID = CID
        Catalog.Catalog.Author = Author.Value
        Catalog.Catalog.FileDate = FileDate.Value
        ' CShort throws if the selected value is not a number in Int16 range.
        Catalog.Catalog.MjID = CShort(MjID.Value)
        Catalog.Catalog.Emergency = Emy.Value
        Catalog.Catalog.Tag = Tag.Value
        Catalog.Catalog.Description = Description.Value

        ' Without an upload, the catalog row is added first so its ID B can key the editor HTML.
        ' With an upload, the editor content is not used.
        If File1.Value = "" Then
            Dim B As Int64
            B = Catalog.Add_Catalog()
            Catalog.NewFile_Html(B, EditControl1.GetInnerHTML_hasImg(B))
            Return B
        Else
            Return Catalog.NewFile_InputFile(File1.PostedFile)
        End If
    End Function

End Class
