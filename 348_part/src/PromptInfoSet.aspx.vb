''' <summary>
''' Lets a user create or edit a reminder for a catalog entry named by the CID query value, where a
''' non-empty ID query value picks an existing reminder to edit. On first load, Page_Load fills in
''' the current user's name and phone, the entry's details, its attached files and the entry's
''' existing reminders, then loads the chosen reminder through Set_Value in edit mode. Button1 posts
''' back into Set_Prompt, which reads the form controls and sends an ADD or UPDATE through the same
''' PromptInfo call that the GET paths use. The public functions at the end format reminder fields
''' as display strings.
''' </summary>
Public Class PromptInfo_PromptInfoSet
    Inherits System.Web.UI.Page

    Protected WithEvents Path As System.Web.UI.WebControls.Label
    Protected WithEvents Subject As System.Web.UI.WebControls.Label
    Protected WithEvents Author As System.Web.UI.WebControls.Label
    Protected WithEvents Tag As System.Web.UI.WebControls.Label
    Protected WithEvents FileDate As System.Web.UI.WebControls.Label
    Protected WithEvents MiJi As System.Web.UI.WebControls.Label
    Protected WithEvents Emergency As System.Web.UI.WebControls.Label
    Protected WithEvents File_Ext_DL As System.Web.UI.WebControls.DataList
    Protected WithEvents Datalist2 As System.Web.UI.WebControls.DataList
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Holds the period code stored as Promint1; Set_Value fills it and Set_Prompt reads it back.
    ''' </summary>
    Protected WithEvents TXZQ As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents StDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents StTime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Des As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents EndDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EndTime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button2 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Stored as Promint2, where checked saves 1 and unchecked saves 0.
    ''' </summary>
    Protected WithEvents SMS As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents RequiredFieldValidator5 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button5 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button6 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents SPPone As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Phone As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Span1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loads only on the first request, so a postback from Button1 keeps the user's edits in
        ' the controls instead of reloading stored values.
        If Not Page.IsPostBack Then
            Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
            text1.Value = GARRAVEX.UserCName

            Dim User As New ZaltaTro.ClTo_G.Cls_GetUsers
            Dim dt As DataTable
            With User
                .OperationUid = GARRAVEX.UserUID
                .Password = GARRAVEX.UserPsw
                .Mode = GARRAVEX.UserUID
                .Name = ""
                Dim conn = GARRAVEX.U_GetSqlDBconn
                dt = .GetUsers(conn)
                conn.Close()
            End With
            ' Reads row 0, so GetUsers must return at least one row; a null Tel leaves the phone
            ' box empty.
            If Not IsDBNull(dt.Rows(0)("Tel")) Then
                Phone.Value = dt.Rows(0)("Tel")
            End If

            ' The order matters: Get_File_Mes sets both date boxes to today, and Set_Value runs
            ' after it so that in edit mode the stored dates overwrite those defaults.
            Get_File_Mes()
            Get_File_Ext()
            GetMail_To()
            ' A non-empty ID means edit mode, which hides Button6; add mode hides Button5 instead.
            If Request.QueryString("ID") <> "" Then
                Set_Value()
                Button6.Attributes.Add("style", "display:none")
            Else
                Button5.Attributes.Add("style", "display:none")

            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs a GET with CID but no ID, using the fixed 1999-1-1 start and end values, and binds the
    ''' returned reminders to Datalist2.
    ''' </summary>
    Sub GetMail_To()
        Dim PromData As New ZaltaTro.ClTo_P.Cls_PromptInfo
        With PromData
            Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
            .Action = "GET"
            .StartTime = CDate("1999-1-1")
            .EndTime = CDate("1999-1-1")
            .CID = Request.QueryString("CID")
            .OperUID = GARRAVEX.UserUID
            .OperationUid = GARRAVEX.UserUID
            .Password = GARRAVEX.UserPsw
            .AdminUID = GARRAVEX.UserUID
            Dim conn As System.Data.SqlClient.SqlConnection = GARRAVEX.U_GetSqlDBconn
            Dim Dt As New DataTable
            Dt = .PromptInfo(conn)
            conn.Close()
            Datalist2.DataSource = Dt
            Datalist2.DataBind()
        End With
    End Sub
    ''' <summary>
    ''' Runs the same GET as GetMail_To but adds the ID, then copies row 0 of the result into the
    ''' form controls.
    ''' </summary>
    Sub Set_Value()

        Dim PromData As New ZaltaTro.ClTo_P.Cls_PromptInfo
        With PromData
            Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
            .Action = "GET"
            .StartTime = CDate("1999-1-1")
            .EndTime = CDate("1999-1-1")
            .CID = Request.QueryString("CID")
            .ID = Request.QueryString("ID")
            Dim StartTime, EndTimeValue As DateTime

            .OperUID = GARRAVEX.UserUID
            .OperationUid = GARRAVEX.UserUID
            .Password = GARRAVEX.UserPsw
            .AdminUID = GARRAVEX.UserUID
            Dim conn As System.Data.SqlClient.SqlConnection = GARRAVEX.U_GetSqlDBconn
            Dim Dt As New DataTable
            Dt = .PromptInfo(conn)
            conn.Close()

            TXZQ.Value = Dt.Rows(0)("Promint1")

            StartTime = Dt.Rows(0)("StartTime")
            EndTimeValue = Dt.Rows(0)("EndTime")
            ' The short date and time strings use the current culture. Set_Prompt joins them with
            ' a space and parses them with Date.TryParse, which uses the same culture, so the
            ' values read back unchanged.
            StDate.Value = StartTime.ToShortDateString
            EndDate.Value = EndTimeValue.ToShortDateString
            StTime.Value = StartTime.ToShortTimeString
            EndTime.Value = EndTimeValue.ToShortTimeString
            ' Codes 1 and 9 tick SMS and show the phone spans, while 0 and any other code hide
            ' them. Set_Prompt only writes 1 or 0, so saving a record that had code 9 stores 1.
            Select Case CInt(Dt.Rows(0)("Promint2"))
                Case 0
                    SMS.Checked = False
                    SPPone.Style.Add("display", "none")
                    Span1.Style.Add("display", "none")
                Case 1
                    SMS.Checked = True
                    SPPone.Style.Add("display", "")
                    Span1.Style.Add("display", "")
                Case 9
                    SMS.Checked = True
                    SPPone.Style.Add("display", "")
                    Span1.Style.Add("display", "")
                Case Else
                    SMS.Checked = False
                    SPPone.Style.Add("display", "none")
                    Span1.Style.Add("display", "none")
            End Select
            ' A stored phone replaces the user's own phone from Page_Load only when the stored
            ' value is not null.
            If Not IsDBNull(Dt.Rows(0)("PromCHR2")) Then Phone.Value = Dt.Rows(0)("PromCHR2")


            ' ToString turns a DBNull description into an empty string rather than throwing.
            Des.Value = Dt.Rows(0)("Decription").ToString
            'I could Delete Next Line. But i'd Like prove that AdminUID is Man who make this Prompt..
            text1.Value = GARRAVEX.P_CTo_CName(Dt.Rows(0)("AdminUID"))
        End With
    End Sub
    ''' <summary>
    ''' Reads row 0 of the catalog record for CID, so the entry must exist. Subject and filedate are
    ''' read without a null guard.
    ''' </summary>
    Sub Get_File_Mes()
        Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_File
        Dim GARRAVEX_Der As New GARRAVEXLibrary.GARRAVEX_Table
        Dim FM As System.Data.DataTable = GARRAVEX.P_GetCatalog(Request.QueryString("CID"))
        Subject.Text = FM.Rows(0)("Subject")
        Author.Text = FM.Rows(0)("Author").ToString
        Tag.Text = FM.Rows(0)("tag").ToString
        ' Any exception while looking up the MiJi name leaves that label as it was, so a missing
        ' row does not stop the page from loading.
        Try
            MiJi.Text = GARRAVEX_Der.T_MiJi_Get(FM.Rows(0)("MjID")).Rows(0)("Name")
        Catch q As Exception

        End Try
        Dim dt As Date = FM.Rows(0)("filedate")
        FileDate.Text = dt.ToLongDateString
        Emergency.Text = FM.Rows(0)("Emergency").ToString

        Path.Text = GARRAVEX.P_GetPath(Request.QueryString("CID"))

        ' These are defaults only; Set_Value replaces them when an ID is present.
        StDate.Value = Now.ToShortDateString
        EndDate.Value = Now.ToShortDateString
    End Sub
    Public Sub Get_File_Ext()
        Dim File As New GARRAVEXLibrary.GARRAVEX_File
        ' Binds the entry's file list, fetched with the "List" mode argument, to File_Ext_DL.
        Dim ReFile As DataTable = File.F_GetFile_htm(Request.QueryString("CID"), "List")
        File_Ext_DL.DataSource = ReFile
        File_Ext_DL.DataBind()
    End Sub

    ''' <summary>
    ''' Uses -1 as the add-mode marker. A non-numeric ID throws when it is converted to Integer, and
    ''' an ID of "-1" would be saved as an ADD.
    ''' </summary>
    Sub Set_Prompt()
        If Request.QueryString("ID") <> "" Then
            Set_Prompt(Request.QueryString("ID"))
        Else
            Set_Prompt(-1)
        End If
    End Sub
    Sub Set_Prompt(ByVal Id As Integer)

        Dim PromData As New ZaltaTro.ClTo_P.Cls_PromptInfo
        With PromData
            Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
            If Not Id = -1 Then
                .Action = "UPDATE"
                .ID = Id
            Else
                .Action = "ADD"
            End If
            .CID = Request.QueryString("CID")


            .OperUID = GARRAVEX.UserUID
            .OperationUid = GARRAVEX.UserUID
            .Password = GARRAVEX.UserPsw

            ' Response.End stops the request right after the alert script, so nothing is saved
            ' when no reminder user is given.
            If text1.Value = "" Then
                Response.Write("<script>alert('没有提醒人');</script>")
                Response.End()
            End If
            If SMS.Checked = True Then
                .Promint2 = 1
            Else
                .Promint2 = 0
            End If
            .PromCHR2 = Phone.Value
            ' 'I will delete it. This Line.. But I'd like choose Who will do this Prompting.. :)
            .AdminUID = (GARRAVEX.P_CTo_UID(text1.Value))
            .Decription = Des.Value
            Dim StVal, EndVal As Date
            ' Both the start pair and the end pair must parse. If either fails, the response ends
            ' with an alert before StartTime or EndTime is set.
            If Not Date.TryParse(StDate.Value & " " & StTime.Value, StVal) OrElse Not Date.TryParse(EndDate.Value & " " & EndTime.Value, EndVal) Then
                Response.Write("<script>alert('日期或时间格式不正确');</script>")
                Response.End()
            End If
            .StartTime = StVal
            .EndTime = EndVal
            .Promint1 = TXZQ.Value
            Dim conn = GARRAVEX.U_GetSqlDBconn()
            ' Finally closes the connection even when PromptInfo throws.
            Try
                .PromptInfo(conn)
            Finally
                conn.Close()
            End Try
        End With
    End Sub


    ''' <summary>
    ''' In edit mode, Response.Redirect ends the response, so the window-closing script is only sent
    ''' after an add.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Set_Prompt()
        If Request.QueryString("ID") <> "" Then
            Response.Redirect("PromptInfoService.aspx?CID=" & Request.QueryString("CID") & "&ID=" & Request.QueryString("ID"))
        End If
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub

    ''' <summary>
    ''' Converts a user UID to a display name with the same call Set_Value uses for AdminUID.
    ''' </summary>
    Public Function GetUCname(ByVal Uid As Integer) As String
        Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
        Dim SS As String = GARRAVEX.P_CTo_CName(Uid)
        Return SS
    End Function
    ''' <summary>
    ''' Returns an empty string for DBNull. Any other value is converted to a Date and shown as the
    ''' short date and short time joined by a space.
    ''' </summary>
    Public Function GetDate(ByVal PDate) As String
        Dim SS As String
        If IsDBNull(PDate) Then
            SS = ""
        Else
            Dim pdt As Date = PDate
            SS = pdt.ToShortDateString & " " & pdt.ToShortTimeString
        End If

        Return SS
    End Function
    ''' <summary>
    ''' Maps the period codes 1 to 6 and 9 to display labels, and returns an empty string for any
    ''' other code.
    ''' </summary>
    Public Function GetZQ(ByVal Promint1 As String) As String
        Dim SS As String = String.Empty
        Select Case Promint1
            Case "1"
                SS = "每天提醒"
            Case 2
                SS = "每周提醒"
            Case "3"
                SS = "每月提醒"
            Case "4"
                SS = "每两月提醒"
            Case "5"
                SS = "每季提醒"
            Case "6"
                SS = "每年提醒"
            Case "9"
                SS = "仅提醒一次"
        End Select
        Return SS
    End Function
    ''' <summary>
    ''' Builds an edit link only when St is 0 and EndTime is later than Now. For example, St 0 with
    ''' an EndTime after the current time gives the link, while St 1 or a past EndTime gives "-".
    ''' The link passes PromptSet.aspx with CID and Id, plus 430 and 320, to the client-side fGhzw
    ''' function.
    ''' </summary>
    Public Function SetString(ByVal Id As String, ByVal St As Integer, ByVal EndTime As DateTime) As String
        Dim SS As String
        If St = 0 And EndTime.CompareTo(Now) > 0 Then
            Dim CIDS As String = Request.QueryString("CID")
            SS = "<a href='#' onclick=fGhzw('PromptSet.aspx?CID=" + EncodeUrlArg(CIDS) + "&Id=" + EncodeUrlArg(Id) + "',430,320) target='_self'>" + "[修改]" + "</a>"
        Else
            SS = "-"
        End If
        Return SS
    End Function
    ''' <summary>
    ''' UrlEncode leaves apostrophes as they are, so they are replaced with %27 to keep the value
    ''' from ending the single-quoted string in the onclick text. Nothing becomes an empty string.
    ''' </summary>
    Private Function EncodeUrlArg(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return Server.UrlEncode(value).Replace("'", "%27")
    End Function
    ''' <summary>
    ''' Edit mode redirects back to PromptInfoService.aspx with the same CID and ID. Add mode writes
    ''' a window-closing script without ending the response.
    ''' </summary>
    Private Sub Button5_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.ServerClick
        If Request.QueryString("ID") <> "" Then
            Response.Redirect("PromptInfoService.aspx?CID=" & Request.QueryString("CID") & "&ID=" & Request.QueryString("ID"))
        Else
            Response.Write("<script>window.close()</script>")
        End If
    End Sub

    ''' <summary>
    ''' Repeats the first-load fill from Page_Load except the phone lookup, so any unsaved edits are
    ''' replaced by the stored or default values.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Public
        text1.Value = GARRAVEX.UserCName

        Get_File_Mes()
        Get_File_Ext()
        GetMail_To()
        If Request.QueryString("ID") <> "" Then
            Set_Value()
            Button6.Attributes.Add("style", "display:none")
        Else
            Button5.Attributes.Add("style", "display:none")
        End If
    End Sub
End Class
