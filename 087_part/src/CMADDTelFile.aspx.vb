Imports GARRAVEXLibrary
Imports System.Web.SessionState
Imports ZaltaTroWeb
Imports System.Data.SqlClient
Imports GARRAVEX.UserConn
Imports ZaltaTro.ClTo_U

''' <summary>
''' Page that pre-fills contact fields from a catalog record, then creates an .htm file from the
''' editor content and any uploaded files in the folder given by the ID query value.
''' </summary>
Public Class Client_Management_CMADDTelFile
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected WithEvents [Type] As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Path As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Subject As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents LDR As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DWMC As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GeogID As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EditControl1 As HtmlEdit_EditControl
    Protected WithEvents JavaScript As System.Web.UI.WebControls.Label
    Protected WithEvents ImageButton1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.EditControl1.Button_Portrait = False
        Me.EditControl1.Button_Usualphrase = False

        Dim myGARRAVEX As New GARRAVEX_Table
        Dim dtable As DataTable
        Dim drow As DataRow


        ' The folder path comes from the ID query value. It is also set as the tooltip so that a
        ' long path can be read in full.
        Path.Value = myGARRAVEX.P_GetPath(Request.QueryString("ID"))
        Path.Attributes.Add("title", Path.Value)
        ' The client click runs AttachSubmit first, then posts back as ImageButton1. It then
        ' disables the button with a busy label so it cannot be submitted twice.
        Me.ImageButton1.Attributes.Add("onclick", "AttachSubmit();" & Page.ClientScript.GetPostBackEventReference(ImageButton1, "Click") & ";this.disabled=true; this.value='提交中...';")
        dtable = myGARRAVEX.P_GetCatalog(Request.QueryString("PID"))
        ' Pre-filling happens only on the first request, so the user's edits survive a postback.
        ' When PID matches no catalog row, the inputs stay empty.
        If IsPostBack OrElse dtable.Rows.Count = 0 Then Exit Sub

        drow = dtable.Rows(0)

        ' Only the first catalog row is used. The catalog's Subject column goes into DWMC, and the
        ' Subject input is left for the user.
        Me.LDR.Value = drow.Item("Author").ToString
        Me.DH.Value = drow.Item("ZTC").ToString
        Me.GeogID.Value = drow.Item("GeogID").ToString
        Me.DWMC.Value = drow.Item("Subject").ToString
    End Sub

    Private Sub ImageButton1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageButton1.ServerClick
        Dim myAddfile As New GARRAVEX.Catalog.AddFile

        myAddfile.Cat_Subject = Me.Subject.Value
        myAddfile.Cat_Suffix = ".htm"
        ' The target folder is the same ID query value that Page_Load used to show Path.
        myAddfile.Cat_ToFolderID = Request.QueryString("ID")
        Dim fileid As Long
        ' The returned id is the key under which the four extra fields below are stored.
        fileid = myAddfile.NewFile_Html(Me.EditControl1.content_innerHTML, Request.Files)

        ' Each call gets its own connection and writes one named value for the new file. The Long
        ' id is narrowed to the Integer parameter of Otherfield.
        Call Otherfield(fileid, "来电人", Me.LDR.Value)
        Call Otherfield(fileid, "电话", Me.DH.Value)
        Call Otherfield(fileid, "客户名称", Me.DWMC.Value)
        Call Otherfield(fileid, "地址", Me.GeogID.Value)

        ' Hands the new file id back to the opening window through returnValue and closes this
        ' one. Response.End stops any further page output.
        Response.Write("<Script>window.returnValue='" & fileid & "';window.close()</Script>")
        Response.End()
    End Sub

    ''' <summary>
    ''' Stores one named value against file Id, using the current user's UID and password from
    ''' UserConn.
    ''' </summary>
    Public Sub Otherfield(ByVal Id As Integer, ByVal Name As String, ByVal Value As String)
        Dim myUpdateOtherField As New Cls_UpdateOtherField
        Dim myUserConn As New GARRAVEX.UserConn.UserConn
        Dim sqlConnect As SqlConnection

        sqlConnect = myUserConn.GetSqlDBconn

        myUpdateOtherField.CID = Id
        myUpdateOtherField.OperationUid = myUserConn.UserUID
        myUpdateOtherField.Password = myUserConn.UserPsw
        myUpdateOtherField.Name = Name
        ' Every field written through this method uses OfType "1" and SubItems "0".
        myUpdateOtherField.OfType = "1"
        myUpdateOtherField.SubItems = "0"
        myUpdateOtherField.Value = Value
        myUpdateOtherField.UpdateOtherField(sqlConnect)
    End Sub

End Class
