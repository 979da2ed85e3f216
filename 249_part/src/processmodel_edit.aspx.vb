' Serves one page that creates a process template, edits one, or saves an existing mail as one,
' with the mode chosen by the "type" query value. On first load the matching *Load routine fills
' the name box and the owner dropdown, and points the embedded frames at their list pages. On
' postback the OK click dispatches on the same "type" value to AddMode, UpDateMode or SaveMode.
' Every database helper gets a connection from a user object, runs one Cls_ request with the
' current user's UID and password, and closes the connection.
Imports System.Data
Imports System.Data.SqlClient
Imports GARRAVEX.UserConn
Imports GARRAVEX.ProcessMail
Imports ZaltaTro.ClToMod
Imports GARRAVEX.Base
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_S
Imports ZaltaTro.ClTo_U
Imports GARRAVEX.UserManage
Public Class ProcessMail_ProcessModel_Edit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Turns a database null into an empty string so a null Subject can be put into the name box.
    ''' </summary>
    Private Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString
        End If
    End Function

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Postbacks skip reloading, so rebinding the owner dropdown does not overwrite the
        ' selection that the OK handler reads.
        If Me.Page.IsPostBack Then
            Return
        End If
        Dim Type As String = Request.QueryString("type")

        Select Case Type
            Case "save"
                Me.titleText.Text = "存为流程模板"
                SaveLoad()
            Case "edit"
                Me.titleText.Text = "修改流程模板"
                EditLoad()
            ' A missing or unknown "type" value falls through to new-template mode, and
            ' OK_ServerClick does the same.
            Case Else
                Me.titleText.Text = "新建流程模板"
                AddLoad()
        End Select
    End Sub

    ''' <summary>
    ''' Creates the record through UpDateMode with id 0, then reloads this page in edit mode for the
    ''' new id so the frames can be filled.
    ''' </summary>
    Private Sub AddMode()
        Dim PMId As Long = UpDateMode(0)
        Response.Redirect("ProcessModel_Edit.aspx?type=edit&pmid=" & PMId.ToString)
    End Sub
    Private Sub SaveMode(ByVal MailID As Int64)
        Dim cUser As GARRAVEX.UserConn.UserFunction = New GARRAVEX.UserConn.UserFunction()
        Dim cpmod As New Cls_SaveToProcessModel
        cpmod.Desc = ""
        cpmod.MailID = MailID
        cpmod.OperationUid = cUser.UserUID()
        cpmod.Password = cUser.UserPsw
        ' The last dropdown item is always the author, appended by BingOwerList, so its value
        ' becomes PMUID. The selected item becomes UID.
        Dim pmuid As Integer = Me.Ower.Items(Ower.Items.Count - 1).Value
        cpmod.PMUID = pmuid
        cpmod.Subject = Me.Name.Value
        cpmod.Tag = ""
        Dim uid As Integer = Me.Ower.Value
        cpmod.UID = uid
        Dim md As SqlConnection = cUser.GetSqlDBconn()
        cpmod.SaveToProcessModel(md)
        md.Close()
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub
    Private Function UpDateMode(ByVal PMId As Int64) As Int64
        Dim cUser As GARRAVEX.UserConn.UserFunction = New GARRAVEX.UserConn.UserFunction()
        Dim cpmod As New Cls_UpdateProcessModel
        cpmod.Desc = ""
        cpmod.OperationUid = cUser.UserUID()
        cpmod.Password = cUser.UserPsw
        cpmod.PMID = PMId
        Dim pmuid As Integer = Me.Ower.Items(Ower.Items.Count - 1).Value
        cpmod.PMUID = pmuid
        cpmod.Subject = Me.Name.Value
        cpmod.Tag = ""
        Dim uid As Integer = Me.Ower.Value
        cpmod.UID = uid
        Dim md As SqlConnection = cUser.GetSqlDBconn()
        Dim dt As DataTable = cpmod.UpdateProcessModel(md)
        md.Close()
        ' A nonzero id means an edit. The page asks the opener (or its first frame) to run
        ' SubmitTpl, closes itself and ends the response, so the Return below runs only for id 0.
        If PMId <> 0 Then
            Response.Write("<script>if(window.opener.SubmitTpl!=undefined){window.opener.SubmitTpl();}else{window.opener.frames[0].SubmitTpl();}</script>")
            Response.Write("<script>window.close();</script>")
            Response.End()
        End If
        ' For a new record the id comes from the PMID column of the first returned row.
        Return Convert.ToInt64(dt.Rows(0).Item("PMID"))
    End Function
    Private Sub AddLoad()
        Dim cUser As New GARRAVEX.UserConn.UserConn()
        BingOwerList(cUser.UserUID, cUser.UserUID)
        Me.OK.Value = "新建模板"
        ' In new mode both the form and template sections are disabled, because they are enabled
        ' only after the record exists and the page reloads in edit mode.
        Me.BiaoDanDiv.Disabled = True
        Me.MoBanDiv.Disabled = True
    End Sub
    Private Sub SaveLoad()
        Dim MailID As Int64 = CLng(Request.QueryString("Mid"))
        Dim cMail As New GARRAVEX.ProcessMail.MailBase
        Dim dt As DataTable = cMail.GetMailTo(MailID)
        ' The mail's Cid and Batch values are taken from the first row, and they select the
        ' recipient list shown in the MailToList frame.
        Dim CID As Int64 = CLng(dt.Rows(0).Item("Cid"))
        Dim BID As Int64 = CLng(dt.Rows(0).Item("Batch"))
        BingOwerList(cMail.UserUID, cMail.UserUID)
        Me.OK.Value = "存为模板"
        Me.BiaoDanDiv.Visible = False
        Me.MailToList.Attributes.Add("src", "ProcessModel_MailToList.aspx?cid=" & CID.ToString & "&Bid=" & BID.ToString)
    End Sub
    Private Sub EditLoad()
        Dim PMID As Integer = CInt(Request.QueryString("PMid"))
        Dim cmod As New Cls_GetProcessModel
        Dim cuser As New GARRAVEX.UserConn.UserFunction
        Dim md As SqlConnection = cuser.GetSqlDBconn()
        cmod.OperationUid = cuser.UserUID
        cmod.Password = cuser.UserPsw
        cmod.PMID = PMID
        Dim dt As DataTable = cmod.GetProcessModel(md)
        md.Close()
        Me.Name.Value = GetStr(dt.Rows(0).Item("Subject"))
        ' UID selects the current owner, and PMUID is appended as the author entry that later
        ' saves read back from the end of the list.
        BingOwerList(dt.Rows(0).Item("UID"), dt.Rows(0).Item("PMUID"))
        Me.OK.Value = "确认修改"

        Me.MailToList.Attributes.Add("src", "ProcessModel_MailToList.aspx?type=edit&PMid=" & PMID.ToString)
        Me.MailBdList.Attributes.Add("src", "ProcessModel_MailBiaoDan.aspx?type=edit&PMid=" & PMID.ToString)
    End Sub

    Private Function GetGroupList() As DataTable
        Dim cUser As New GARRAVEX.UserConn.UserConn
        Dim cget As New Cls_GetUsers
        cget.OperationUid = cUser.UserUID
        cget.Password = cUser.UserPsw
        cget.Mode = 4
        Dim md As SqlConnection = cUser.GetSqlDBconn()
        Dim dt As DataTable = cget.GetUsers(md)
        md.Close()
        Return dt
    End Function
    Private Function GetGroupMembers() As DataTable
        Dim cUser As New GARRAVEX.UserConn.UserConn
        Dim cget As New Cls_GetGroupMembers
        cget.GroupUid = -2
        cget.OperationUid = cUser.UserUID
        cget.Password = cUser.UserPsw
        Dim md As SqlConnection = cUser.GetSqlDBconn()
        Dim dt As DataTable = cget.GetGroupMembers(md)
        md.Close()
        Return dt
    End Function
    ''' <summary>
    ''' Admins get a leading entry with value 0, followed by every row from the Mode 4 user query.
    ''' Other users get only the group-member rows. For example, if an admin edits a template with
    ''' UID 0 and PMUID 57, the list ends with user 57 and entry 0 stays selected.
    ''' </summary>
    Private Sub BingOwerList(ByVal OwerID As Integer, ByVal AuthorID As Integer)
        Dim cUser As New GARRAVEX.UserConn.UserConn
        If cUser.IsAdmin() Then
            Me.Ower.Items.Clear()
            Me.Ower.Items.Add(New ListItem("所有用户共享", 0))
            Dim dt As DataTable = GetGroupList()
            For Each dr As DataRow In dt.Rows
                Me.Ower.Items.Add(New ListItem(dr.Item("CName"), dr.Item("Uid")))
            Next
        Else
            Me.Ower.Items.Clear()
            Dim dt As DataTable = GetGroupMembers()
            For Each dr As DataRow In dt.Rows
                Me.Ower.Items.Add(New ListItem(dr.Item("CName"), dr.Item("Uid")))
            Next
        End If
        Dim cfun As New GARRAVEX.UserConn.UserFunction
        ' If the author already appears in the list, this entry adds a duplicate, and it is always
        ' the last one.
        Me.Ower.Items.Add(New ListItem(cfun.CTo_CName(AuthorID), AuthorID))
        Me.Ower.Value = OwerID
    End Sub

    Protected Sub OK_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.ServerClick
        Dim MailID As Int64
        Dim PMId As Int32
        Dim Type As String = Request.QueryString("type")
        Select Case Type
            Case "save"
                MailID = Convert.ToInt64(Request.QueryString("Mid"))
                SaveMode(MailID)
            Case "edit"
                PMId = CInt(Request.QueryString("PMid"))
                UpDateMode(PMId)
            Case Else
                AddMode()
        End Select
    End Sub
End Class
