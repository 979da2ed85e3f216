Imports System.Web

Imports GARRAVEX
Imports GARRAVEX.ProcessMail
Imports GARRAVEX.UserConn
Imports System.Data

Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_S  'Cls_SaveToProcessModel
Imports ZaltaTro.ClTo_U  'Cls_UpdateProcessModel
Imports ZaltaTro.ClTo_G  'Cls_GetProcessModel

Partial Public Class ProcessMail_ProcessModel_save
    Inherits System.Web.UI.Page


 
    ''' <summary>
    ''' Backs a dialog that saves a mail as a process template, edits an existing template, or
    ''' creates a new one, chosen by the "type" query value. On the first request Page_Load sets the
    ''' owner and author fields to the current user's name, enables Radio1 only for admins, and
    ''' fills the form and the MailToList iframe for the chosen mode. On OK, saveMode or UpDateMode
    ''' copies the form into a ZaltaTro model object and runs it on a connection from UserFunction.
    ''' The response then calls back into the opener through dialogArguments and closes the window.
    ''' selfName holds the display name read during that first load.
    ''' </summary>
    Public selfName As String
 
    Protected Sub OK_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.ServerClick
        ' Each branch ends with Response.End, so only the written script reaches the browser. An
        ' unknown type falls through and the page renders normally.
        Select Case Request.QueryString("type")
            Case "save"
                Call Me.saveMode()
                Response.Write("<script>window.close();</script>")
                Response.End()
            Case "edit"
                Dim Rtn() As Int64
                Dim Mid As Int64 = Convert.ToInt64(Request.QueryString("PMid"))
                Dim PRop As Int64 = Convert.ToInt64(Request.QueryString("PRop"))
                ' Rtn(1) is the template's Prop after the update, compared with the PRop the
                ' opener sent. For example, PRop=0 with a returned Prop of 1 writes
                ' MovMailTpl(Mid) and then ExpMailTpl1(1,1,true).
                Rtn = UpDateMode(Mid)
                Dim CPRop As Int64 = Rtn(1)
                If (PRop <> CPRop) Then
                    Response.Write("<script>dialogArguments.MovMailTpl(" & Mid & ");</script>")
                End If
                Response.Write("<script>dialogArguments.ExpMailTpl1(" & CPRop & ",1,true);</script>")
                Response.Write("<script>window.close();</script>")
                Response.End()
            Case "add"
                Dim Rtn() As Int64
                ' A PMID of 0 sends a new template through the same update path as an edit.
                Rtn = UpDateMode(0)
                Dim CPRop As Int64 = Rtn(1)
                Response.Write("<script>dialogArguments.ExpMailTpl1(" & CPRop & ",1,true);</script>")
                Response.Write("<script>window.close();</script>")
                Response.End()
        End Select
        
    End Sub
    
    ''' <summary>
    ''' The no-cache headers come before the postback check, so every response, postbacks included,
    ''' tells the browser not to cache it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        ' On postback the fields hold what the user typed, and rerunning the setup below would
        ' overwrite those edits.
        If Me.Page.IsPostBack Then Exit Sub

        Dim UserFn As New GARRAVEX.UserConn.UserConn
        Me.selfName = UserFn.UserCName
        '----------默认情况下显示登录用户----------
        Me.Ower.Value = Me.selfName
        Me.Author.Value = Me.selfName
        Radio1.Disabled = Not UserFn.IsAdmin  '管理员可以使用共享模板

        Select Case Request.QueryString("type")
            Case "save"
                Me.titleText.Text = "存为流程模板"
                Call BIngTable()
            Case "edit"
                Me.titleText.Text = "修改流程模板"
                Call EditTable()
            Case "add"
                Me.titleText.Text = "新建流程模板"
                Me.ProTab.Visible = False
        End Select
        ' Boolean.ToString writes "True" or "False", so client script compares the string and not
        ' a boolean.
        Response.Write("<script>var IsAdmin = '" & UserFn.IsAdmin.ToString & "';</script>")
    End Sub

    Public Sub saveMode()
        Dim UserFn As New GARRAVEX.UserConn.UserFunction    '默认构造函数
        Dim clsSave As ZaltaTro.ClTo_S.Cls_SaveToProcessModel
        clsSave = New ZaltaTro.ClTo_S.Cls_SaveToProcessModel() '需要引用 'ZaltaTro.ClTo_S  'Cls_SaveToProcessModel

        clsSave.Desc = Me.Des.Value
        ' The source mail id comes from "Mid". Edit mode reads "PMid" instead.
        clsSave.MailID = Convert.ToInt64(Me.Request.QueryString("Mid"))

        clsSave.OperationUid = UserFn.UserUID
        clsSave.Password = UserFn.UserPsw

        Dim PMUID As Integer = 0
        Try
            ' The author "本人" stands for the current user. If name-to-uid lookup throws, PMUID
            ' stays 0.
            PMUID = UserFn.CTo_UID(IIf(Me.Author.Value = "本人", UserFn.UserCName, Me.Author.Value))
        Catch ex As Exception
        End Try
        clsSave.PMUID = PMUID
        clsSave.Subject = Me.Name.Value
        clsSave.Tag = Me.Tag.Value

        Dim UID As Integer = 0
        Try
            ' "本人" maps to the current uid, "共享" to 0, and any other value is resolved as a user
            ' name. If resolution throws, UID stays 0, the same value as shared.
            Select Case Me.Ower.Value
                Case "本人"
                    UID = UserFn.UserUID
                Case "共享"
                    UID = 0
                Case Else
                    UID = UserFn.CTo_UID(Me.Ower.Value)
            End Select
        Catch ex As Exception
        End Try
        clsSave.UID = UID
        Dim MyCon As System.Data.SqlClient.SqlConnection
        MyCon = UserFn.GetSqlDBconn
        Try
            clsSave.SaveToProcessModel(MyCon)
        Finally
            MyCon.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a two-element array of PMID and Prop, read from the first row of the table that
    ''' UpdateProcessModel returns.
    ''' </summary>
    Public Function UpDateMode(ByVal PMId As Int64) As Int64()
        Dim UserFn As New GARRAVEX.UserConn.UserFunction    '默认构造函数
        Dim clsUpdate As ZaltaTro.ClTo_U.Cls_UpdateProcessModel
        clsUpdate = New ZaltaTro.ClTo_U.Cls_UpdateProcessModel

        clsUpdate.Desc = Me.Des.Value
        clsUpdate.OperationUid = UserFn.UserUID
        clsUpdate.Password = UserFn.UserPsw

        clsUpdate.PMID = PMId

        Dim PMUID As Integer = 0
        Try
            PMUID = UserFn.CTo_UID(IIf(Me.Author.Value = "本人", UserFn.UserCName, Me.Author.Value))
        Catch ex As Exception
        End Try
        clsUpdate.PMUID = PMUID
        clsUpdate.Subject = Me.Name.Value
        clsUpdate.Tag = Me.Tag.Value

        Dim UID As Integer = 0
        Try
            Select Case Me.Ower.Value
                Case "本人"
                    UID = UserFn.UserUID
                Case "共享"
                    UID = 0
                Case Else
                    UID = UserFn.CTo_UID(Me.Ower.Value)
            End Select
        Catch ex As Exception
        End Try
        clsUpdate.UID = UID
        Dim MyCon As System.Data.SqlClient.SqlConnection
        MyCon = UserFn.GetSqlDBconn
        Dim UpDatedTable As DataTable = Nothing
        Try
            UpDatedTable = clsUpdate.UpdateProcessModel(MyCon)
        Finally
            MyCon.Close()
        End Try
        ' In VB, Rtn(1) declares an upper bound of 1, so the array holds two elements.
        Dim Rtn(1) As Int64
        Rtn(0) = Convert.ToInt64(UpDatedTable.Rows(0)("PMID"))
        Rtn(1) = Convert.ToInt64(UpDatedTable.Rows(0)("Prop"))
        Return Rtn
    End Function

    Public Sub BIngTable()
        Dim Mid As Int64 = Me.Request.QueryString("Mid")
        Dim X As New GARRAVEX.ProcessMail.MailBase()
        Dim R, rtn As DataTable
        ' Finds the mail's recipient row, then looks up again by that row's Cid and Batch. The
        ' iframe gets the Cid and Batch from the first row of the second result.
        R = X.GetMailTo(Mid)
        rtn = X.GetMailTo(R.Rows(0)("Cid"), R.Rows(0)("Batch"))
        '!!!用iframe装载列表
        Me.MailToList.Attributes.Add("src", "ProcessModel_MailToList.aspx?cid=" & rtn.Rows(0)("Cid") & "&Bid=" & rtn.Rows(0)("Batch"))
    End Sub

    Public Sub EditTable()
        Dim Cls0 As New ZaltaTro.ClTo_G.Cls_GetProcessModel()
        '需要引用 Imports ZaltaTro.ClTo_G  'Cls_GetProcessModel 
        Dim UserFn As New GARRAVEX.UserConn.UserFunction    '默认构造函数
        Dim MyCon As System.Data.SqlClient.SqlConnection = UserFn.GetSqlDBconn
        Try
        Cls0.OperationUid = UserFn.UserUID
        Cls0.Password = UserFn.UserPsw
        Cls0.PMID = Me.Request.QueryString("PMid")
        Dim MyTable As DataTable = Cls0.GetProcessModel(MyCon)
        ' Prop "0", "1" and "2" each check a single radio. "0" also shows AuthorImg, and "1" shows
        ' both OwerImg and AuthorImg by removing their display style. Any other value leaves the
        ' radios as they were.
        Dim ModeProp As String = Me.GetStr(MyTable.Rows(0)("Prop"))
        Select Case ModeProp
            Case "0"
                Radio1.Checked = True
                Radio2.Checked = False
                Radio3.Checked = False
                AuthorImg.Style.Remove("display")
            Case "1"
                Radio1.Checked = False
                Radio2.Checked = True
                Radio3.Checked = False
                OwerImg.Style.Remove("display")
                AuthorImg.Style.Remove("display")
            Case "2"
                Radio1.Checked = False
                Radio2.Checked = False
                Radio3.Checked = True
        End Select
        Name.Value = Me.GetStr(MyTable.Rows(0)("Subject"))
        Tag.Value = Me.GetStr(MyTable.Rows(0)("Tag"))
        Des.Value = Me.GetStr(MyTable.Rows(0)("Desc"))
        ' A UID of 0 marks a shared template, matching the "共享" mapping used when saving.
        If MyTable.Rows(0)("UID") = 0 Then
            Ower.Value = "共享"
        Else
            Ower.Value = UserFn.CTo_CName(MyTable.Rows(0)("UID"))
        End If
        Author.Value = UserFn.CTo_CName(MyTable.Rows(0)("PMUID"))
        ' ASP.NET query string keys are case-insensitive, so "pmid" reads the same value as
        ' "PMid".
        Me.MailToList.Attributes.Add("src", "ProcessModel_MailToList.aspx?type=edit&PMid=" & Me.Request.QueryString("pmid"))
        Finally
            MyCon.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Turns a database value into text: DBNull becomes "" and anything else uses ToString.
    ''' </summary>
    Public Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString
        End If
    End Function

End Class
