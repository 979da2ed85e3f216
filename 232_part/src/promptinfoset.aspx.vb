' Shows a catalog entry's attributes, attached files and existing reminders, and lets the user add
' or edit a reminder for it. The entry is chosen by the CID query value, and an ID value marks an
' edit. On first load Page_Load fills the recipient box. Get_File_Mes, Get_File_Ext and GetMail_To
' then fill the labels and lists, and Set_Value replaces the default dates when an ID is present;
' LinkButton1 repeats that reload. Button1 saves through Set_Prompt, which makes one PromptInfo
' call per comma-separated recipient entry of the form name, optionally followed by '#' and a
' phone number.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ZaltaTro

Partial Class PromptInfo_PromptInfoSet_
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Path As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Subject As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Author As Global.System.Web.UI.WebControls.Label
    Protected WithEvents FileDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Tag As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MiJi As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Emergency As Global.System.Web.UI.WebControls.Label
    Protected WithEvents File_Ext_DL As Global.System.Web.UI.WebControls.DataList
    Protected WithEvents logbutton As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents Datalist2 As Global.System.Web.UI.WebControls.DataList
    Protected WithEvents logdiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents TextArea1 As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents TXZQ As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Des As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents StDate As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents StTime As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EndDate As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EndTime As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents SMS As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Button5 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button6 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Gives typed access to the request's profile by casting Context.Profile.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Gives typed access to the running application object by casting Context.ApplicationInstance.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Builds the recipient text on the first request only. In Chat mode, Session("Promptuids")
    ''' holds comma-separated user IDs, and each non-empty ID becomes "CName" or "CName#Tel". For
    ''' example, "3,,7" skips the empty piece and gives "Name3,Name7#Tel7" when only user 7 has a
    ''' phone. In any other mode the current user is the only entry.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack = False Then
            Dim myCOM As New GARRAVEXLibrary.GARRAVEX_Public
            Dim Users As New ClTo_G.Cls_GetUsers
            Users.OperationUid() = myCOM.UserUID
            Users.Password() = myCOM.UserPsw
            Users.Name = ""
            Dim SqlDBconn As SqlClient.SqlConnection = myCOM.U_GetSqlDBconn
            Dim MailTo As DataTable
            ' The Finally block closes the shared connection even when a lookup throws, such as
            ' GetUsers returning no row so that Rows(0) fails.
            Try
            TextArea1.Value = ""
            If Request.QueryString("Type") = "Chat" Then
                For Each ob As String In Split(Session("Promptuids"), ",")
                    If ob = String.Empty Then Continue For
                    Users.Mode = CInt(ob)
                    Dim user As DataTable = Users.GetUsers(SqlDBconn)
                    If TextArea1.Value <> String.Empty Then TextArea1.Value += ","
                    TextArea1.Value += user.Rows(0)("CName")
                    If Not IsDBNull(user.Rows(0)("Tel")) Then
                        TextArea1.Value += "#" & user.Rows(0)("Tel")
                    End If
                Next
                ' In Chat mode the log area starts collapsed, and the anchor offers to show it.
                logbutton.InnerHtml = "[显示]"
                logdiv.Style.Add("display", "none")
            Else
                Users.Mode = myCOM.UserUID
                MailTo = Users.GetUsers(SqlDBconn)
                TextArea1.Value = myCOM.UserCName
                If Not IsDBNull(MailTo.Rows(0)("Tel")) Then
                    TextArea1.Value += "#" & MailTo.Rows(0)("Tel")
                End If
            End If
            Finally
            SqlDBconn.Close()
            End Try
            '获取文件属性信息
            Get_File_Mes()
            Get_File_Ext()
            GetMail_To()

            If Request.QueryString("ID") <> "" Then
                '修改操作
                Set_Value()
                ' When editing, Button6 is hidden; when adding, Button5 is hidden.
                Button6.Attributes.Add("style", "display:none")
            Else
                Button5.Attributes.Add("style", "display:none")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Fetches every reminder stored for this CID under the current user's credentials and binds
    ''' them to Datalist2. Unlike Set_Value, it sets no ID.
    ''' </summary>
    Public Sub GetMail_To()
        Dim sldpr As New ZaltaTro.ClTo_P.Cls_PromptInfo
        Dim myCOM As New GARRAVEXLibrary.GARRAVEX_Public
        sldpr.Action = "GET"

        sldpr.StartTime = "1999-1-1"
        sldpr.EndTime = "1999-1-1"

        sldpr.CID = Request.QueryString("CID")
        sldpr.OperUID = myCOM.UserUID
        sldpr.OperationUid = myCOM.UserUID
        sldpr.Password = myCOM.UserPsw
        sldpr.AdminUID = myCOM.UserUID


        Dim Mydbconn As SqlConnection = myCOM.U_GetSqlDBconn
        Dim dtPromptInfo As New DataTable
        dtPromptInfo = sldpr.PromptInfo(Mydbconn)
        Mydbconn.Close()
        Datalist2.DataSource = dtPromptInfo
        Datalist2.DataBind()

    End Sub
    ''' <summary>
    ''' Loads the reminder chosen by ID into the form and expects the query to return at least one
    ''' row. The stored start and end values are split into short date and short time strings, which
    ''' Set_Prompt later joins again with a space.
    ''' </summary>
    Public Sub Set_Value()
        Dim sldpr As New ZaltaTro.ClTo_P.Cls_PromptInfo
        Dim myCOM As New GARRAVEXLibrary.GARRAVEX_Public
        sldpr.Action = "GET"

        sldpr.StartTime = "1999-1-1"
        sldpr.EndTime = "1999-1-1"

        sldpr.CID = Request.QueryString("CID")
        sldpr.ID = Request.QueryString("ID")
        sldpr.OperUID = myCOM.UserUID
        sldpr.OperationUid = myCOM.UserUID
        sldpr.Password = myCOM.UserPsw
        sldpr.AdminUID = myCOM.UserUID


        Dim Mydbconn As SqlConnection = myCOM.U_GetSqlDBconn
        Dim dtPromptInfo As New DataTable
        dtPromptInfo = sldpr.PromptInfo(Mydbconn)
        Mydbconn.Close()
        TXZQ.Value = dtPromptInfo.Rows(0)("Promint1")
        Dim STRDate As Date = dtPromptInfo.Rows(0)("StartTime")
        Dim EndDate As Date = dtPromptInfo.Rows(0)("EndTime")
        StDate.Value = STRDate.ToShortDateString
        Me.EndDate.Value = EndDate.ToShortDateString
        StTime.Value = STRDate.ToShortTimeString
        Me.EndTime.Value = EndDate.ToShortTimeString
        ' A Promint2 of 1 or 9 ticks the SMS box, while 0 or any other value clears it. For
        ' example, a stored 9 shows as checked and a stored 2 as unchecked.
        Select Case CInt(dtPromptInfo.Rows(0)("Promint2"))
            Case 0
                SMS.Checked = False
            Case 1
                SMS.Checked = True
            Case 9
                SMS.Checked = True
            Case Else
                SMS.Checked = False
        End Select
        ' The recipient box is rebuilt as a single entry: the name for the stored AdminUID, plus
        ' "#" and PromCHR2 when a phone is stored.
        TextArea1.Value = myCOM.P_CTo_CName(dtPromptInfo.Rows(0)("AdminUID"))
        If IsDBNull(dtPromptInfo.Rows(0)("PromCHR2")) = False Then
            TextArea1.Value += "#" & dtPromptInfo.Rows(0)("PromCHR2")
        End If
        Des.Value = dtPromptInfo.Rows(0)("Decription").ToString
    End Sub
    ''' <summary>
    ''' Reads the catalog record for CID into the labels and expects that record to exist. The
    ''' classification name is looked up from MjID inside a Try, so any failure there leaves MiJi
    ''' unchanged. The method ends by presetting both date boxes to today.
    ''' </summary>
    Public Sub Get_File_Mes()
        Dim myfile As New GARRAVEXLibrary.GARRAVEX_File
        Dim mytable As New GARRAVEXLibrary.GARRAVEX_Table
        Dim dtFileMes As DataTable = myfile.P_GetCatalog(Request.QueryString("CID"))
        Subject.Text = dtFileMes.Rows(0)("Subject")
        Author.Text = dtFileMes.Rows(0)("Author").ToString
        Tag.Text = dtFileMes.Rows(0)("tag").ToString
        Try
            MiJi.Text = mytable.T_MiJi_Get(CInt(dtFileMes.Rows(0)("MjID"))).Rows(0)("Name")
        Catch ex As Exception
        End Try
        Dim FDate As Date = dtFileMes.Rows(0)("filedate")
        FileDate.Text = FDate.ToLongDateString
        Emergency.Text = dtFileMes.Rows(0)("Emergency").ToString
        '文件路径
        Path.Text = myfile.P_GetPath(Request.QueryString("CID"))
        StDate.Value = Now().ToShortDateString
        Me.EndDate.Value = Now().ToShortDateString

    End Sub
    ''' <summary>
    ''' Binds the entry's file list, fetched with the "List" mode, to File_Ext_DL.
    ''' </summary>
    Public Sub Get_File_Ext()
        Dim myfile As New GARRAVEXLibrary.GARRAVEX_File
        Dim dtFileExt As DataTable = myfile.F_GetFile_htm(Request.QueryString("CID"), "List")

        File_Ext_DL.DataSource = dtFileExt
        File_Ext_DL.DataBind()
    End Sub
    ''' <summary>
    ''' An ID in the query string means the reminder with that ID is updated; without one, -1
    ''' selects an add. The ID must convert to Integer.
    ''' </summary>
    Public Sub Set_Prompt()
        If Request.QueryString("ID") <> "" Then
            Set_Prompt(Request.QueryString("ID"))
        Else
            Set_Prompt(-1)
        End If
    End Sub
    ''' <summary>
    ''' One myPrompt object serves all recipients. CID, credentials, description, dates and period
    ''' are set once, and only AdminUID, Promint2 and PromCHR2 change per entry.
    ''' </summary>
    Public Sub Set_Prompt(ByVal Id As Integer)

        Dim myPrompt As New ZaltaTro.ClTo_P.Cls_PromptInfo
        Dim myCOM As New GARRAVEXLibrary.GARRAVEX_Public

        If Id <> -1 Then
            myPrompt.Action = "UPDATE"
            myPrompt.ID = Id
        Else
            myPrompt.Action = "ADD"
        End If

        myPrompt.CID = Request.QueryString("CID")
        myPrompt.OperUID = myCOM.UserUID
        myPrompt.OperationUid = myCOM.UserUID
        myPrompt.Password = myCOM.UserPsw

        '内容添加
        myPrompt.Decription = Des.Value
        ' The date and time text are joined with a single space; one that is no date stops the save.
        If Not IsDate(StDate.Value & " " & StTime.Value) OrElse Not IsDate(Me.EndDate.Value & " " & EndTime.Value) Then
            Response.Write("<script>alert('日期或时间格式不正确');</script>")
            ' Response.End stops the request, so nothing is saved when either date fails the
            ' check.
            Response.End()
        End If
        myPrompt.StartTime = StDate.Value & " " & StTime.Value
        myPrompt.EndTime = Me.EndDate.Value & " " & EndTime.Value
        ' The TXZQ value is the period code that GetZQ turns into text; CInt throws on a
        ' non-numeric value.
        myPrompt.Promint1 = CInt(TXZQ.Value)

        Dim sqldbconn As SqlClient.SqlConnection


        sqldbconn = myCOM.U_GetSqlDBconn
        Try

        ' In each comma-separated entry, the text before the first '#' is the name and the next
        ' piece is the phone. A non-empty name is turned into a user ID by P_CTo_UID. Promint2 is
        ' set to 1 with the phone only when the SMS box is ticked and the phone is non-empty. Each
        ' qualifying entry gets its own PromptInfo call, so an ADD stores one reminder per
        ' recipient.
        For Each ob As String In Split(TextArea1.Value, ",")
            If Split(ob, "#").Length > 2 Then
                Dim CName As String = Split(ob, "#")(0)
                Dim tel As String = Split(ob, "#")(1)
                If CName <> String.Empty Then
                    myPrompt.AdminUID = myCOM.P_CTo_UID(CName)
                    If SMS.Checked = True And tel <> String.Empty Then
                        '发送短信
                        myPrompt.Promint2 = 1
                        myPrompt.PromCHR2 = tel
                    Else
                        myPrompt.Promint2 = 0
                    End If
                    myPrompt.PromptInfo(sqldbconn)
                End If
            End If
        Next
        Finally
        sqldbconn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the form. When editing, Response.Redirect ends the response, so the window-close
    ''' script is only reached after an add.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Set_Prompt()
        If Request.QueryString("ID") <> "" Then
            Response.Redirect("PromptInfoService.aspx?CID=" & Request.QueryString("CID") & "&ID=" & Request.QueryString("ID"))
        End If

        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub
    Public Function GetUCname(ByVal Uid As Integer) As String
        Dim myCOM = New GARRAVEXLibrary.GARRAVEX_Public
        Return myCOM.P_CTo_CName(Uid)
    End Function
    ''' <summary>
    ''' A DBNull value gives an empty string. Any other value goes through CDate and comes back as
    ''' its short date, a space, then its short time.
    ''' </summary>
    Public Function GetDate(ByVal PDate) As String
        If IsDBNull(PDate) Then Return ""
        Dim pCDate As Date = CDate(PDate)
        Return pCDate.ToShortDateString & " " & pCDate.ToShortTimeString
    End Function
    ''' <summary>
    ''' Maps a period code to its label for codes 1 to 6 and 9; any other code returns an empty
    ''' string.
    ''' </summary>
    Public Function GetZQ(ByVal Promint1 As String) As String
        Dim TXZQ As String = String.Empty
        Select Case Promint1
            Case "1"
                TXZQ = "每天提醒"
            Case 2
                TXZQ = "每周提醒"
            Case "3"
                TXZQ = "每月提醒"
            Case "4"
                TXZQ = "每两月提醒"
            Case "5"
                TXZQ = "每季提醒"
            Case "6"
                TXZQ = "每年提醒"
            Case "9"
                TXZQ = "仅提醒一次"
        End Select
        Return TXZQ
    End Function
    ''' <summary>
    ''' Returns an edit link only when St is 0 and EndTime is later than now. For example, St 0 with
    ''' an end time of tomorrow gives the link, while St 1 or an end time already past gives "-".
    ''' CID and Id are URL-encoded, the URL is JavaScript-escaped inside the fGhzw call, and the
    ''' script is HTML-attribute encoded. These layers keep quotes in either value from ending the
    ''' string or the onclick attribute early.
    ''' </summary>
    Public Function SetString(ByVal Id As String, ByVal St As Integer, ByVal EndTime As Date) As String
        If St = 0 And EndTime.CompareTo(Now()) > 0 Then
            Dim CID As String = Request.QueryString("CID")
            Dim url As String = "PromptSet.aspx?CID=" & System.Web.HttpUtility.UrlEncode(CID) & "&Id=" & System.Web.HttpUtility.UrlEncode(Id)
            Dim script As String = "fGhzw('" & System.Web.HttpUtility.JavaScriptStringEncode(url) & "',430,320)"
            Return "<a href='#' onclick=""" & System.Web.HttpUtility.HtmlAttributeEncode(script) & """ target='_self'>[修改]</a>"
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' Button5 is visible only when editing. It returns to PromptInfoService for the same CID and
    ''' ID; without an ID it closes the window instead.
    ''' </summary>
    Private Sub Button5_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.ServerClick
        If Request.QueryString("ID") <> "" Then
            Response.Redirect("PromptInfoService.aspx?CID=" & Request.QueryString("CID") & "&ID=" & Request.QueryString("ID"))
        Else
            Response.Write("<script>window.close()</script>")
        End If
    End Sub

    ''' <summary>
    ''' Repeats the first-load data fill but does not rebuild the recipient box, so typed recipients
    ''' are kept. Because Get_File_Mes runs again, the dates in add mode reset to today.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Dim myCOM As New GARRAVEXLibrary.GARRAVEX_Public
        '获取文件属性信息
        Get_File_Mes()
        Get_File_Ext()
        GetMail_To()
        If Request.QueryString("ID") <> "" Then
            '修改操作
            Set_Value()
            Button6.Attributes.Add("style", "display:none")
        Else
            Button5.Attributes.Add("style", "display:none")
        End If
    End Sub
End Class
