Imports System.Data.SqlClient
Imports GARRAVEXLibrary
Imports ZaltaTro
Imports GARRAVEX.UserConn

Partial Class PromptInfo_PromptInfoService
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' On the first request only, this fills the file details, the attachment list and the prompt
    ''' description, then hides the ReSet link when the rights check for the CID says CanBorrow is
    ''' False; postbacks skip all of this.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            Call Get_File_Mes()
            Call Get_File_Ext()
            Call Get_Des()
            '得到对象访问权限
            Dim C As New ZaltaTro.ClTo_G.Cls_GetRight
            Dim U_Conn As New UserConn
            Dim SqlDBConn As SqlConnection = U_Conn.GetSqlDBconn
            C.ID = Request.QueryString("CID")
            C.GetRight(SqlDBConn)
            SqlDBConn.Close()
            If C.CanBorrow = False Then
                Me.ReSet.Visible = False
            End If
        End If
        ' Setting NavigateUrl to "#" keeps the link from navigating, so the onclick handler opens
        ' PromptSet.aspx through fGhzw at 360 by 360, and this is reapplied on every request.
        Me.ReSet.NavigateUrl = "#"
        Me.ReSet.Attributes.Add("onclick", "fGhzw('PromptSet.aspx?CID=" & UrlQueryValue(Request.QueryString("CID")) & "&Id=" & UrlQueryValue(Request.QueryString("ID")) & "',360,360)")
    End Sub

    ''' <summary>
    ''' Encodes a query value so it can sit inside the single-quoted script string; a missing key
    ''' (Nothing) becomes empty, so the URL gets "CID=" instead of an error.
    ''' </summary>
    Private Shared Function UrlQueryValue(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        ' UrlEncode leaves apostrophes alone, so they are replaced by hand: "a'b c" becomes
        ' "a'b+c", then "a%27b+c", which cannot end the script string early.
        Return System.Web.HttpUtility.UrlEncode(value).Replace("'", "%27")
    End Function

    ''' <summary>
    ''' Reads only the first catalog row for the CID, so an empty result throws here; ToString turns
    ''' DBNull into empty text, but Subject and filedate are converted directly and throw on DBNull.
    ''' </summary>
    Sub Get_File_Mes()
        Dim x_file As New GARRAVEX_File
        Dim T_OBJ As New GARRAVEX_Table
        Dim dt As DataTable = x_file.P_GetCatalog(Request.QueryString("CID"))
        Me.Subject.Text = dt.Rows(0)("Subject")
        Me.Author.Text = dt.Rows(0)("Author").ToString
        Me.Tag.Text = dt.Rows(0)("tag").ToString
        '密级显示
        Me.MiJi.Text = T_OBJ.T_MiJi_Get(dt.Rows(0)("MjID")).Rows(0)("Name")
        Dim file_date As DateTime = dt.Rows(0)("filedate")
        Me.FileDate.Text = file_date.ToLongDateString
        Me.Emergency.Text = dt.Rows(0)("Emergency").ToString
        Me.Path.Text = x_file.P_GetPath(Request.QueryString("CID"))
    End Sub

    ''' <summary>
    ''' Any failure, including CLng on a missing or non-numeric CID, hides the attachment panel
    ''' instead of breaking the page.
    ''' </summary>
    Sub Get_File_Ext()
        '查看是否有附件
        Try
            Dim x_file As New GARRAVEX_File
            Dim dt_ext As DataTable = x_file.F_GetFile_htm(CLng(Request.QueryString("CID")), "List")
            Me.File_Ext_DL.DataSource = dt_ext
            Me.File_Ext_DL.DataBind()

        Catch Ex As Exception
            Me.FileExt.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs the "GET" action for this CID and ID with the current user's UID and password, then
    ''' turns the first returned row into display text.
    ''' </summary>
    Sub Get_Des()
        '显示提醒描述
        Dim PI As New ClTo_P.Cls_PromptInfo
        Dim dbpub As New GARRAVEX_Public
        Dim dt As DataTable
        Dim Stime, Etime As DateTime
        PI.Action = "GET"
        PI.StartTime = "1999-1-1"
        PI.EndTime = "1999-1-1"
        PI.CID = Request.QueryString("CID")
        PI.ID = Request.QueryString("ID")
        PI.OperUID = dbpub.UserUID
        PI.OperationUid = dbpub.UserUID
        PI.Password = dbpub.UserPsw
        PI.AdminUID = dbpub.UserUID

        Dim Myconn As SqlConnection = dbpub.U_GetSqlDBconn
        dt = PI.PromptInfo(Myconn)
        Myconn.Close()

        ' Promint1 maps 1 to daily through 6 to yearly, and 9 to once only; any other code leaves
        ' TXZQ unchanged.
        Select Case CInt(dt.Rows(0)("Promint1"))
            Case 1
                Me.TXZQ.Text = "每天提醒"
            Case 2
                Me.TXZQ.Text = "每周提醒"
            Case 3
                Me.TXZQ.Text = "每月提醒"
            Case 4
                Me.TXZQ.Text = "每两月提醒"
            Case 5
                Me.TXZQ.Text = "每季提醒"
            Case 6
                Me.TXZQ.Text = "每年提醒"
            Case 9
                Me.TXZQ.Text = "仅提醒一次"
        End Select
        Stime = dt.Rows(0)("StartTime")
        Etime = dt.Rows(0)("EndTime")
        Me.Stime.Text = Stime.ToShortDateString & " " & Stime.ToShortTimeString
        Me.Etime.Text = Etime.ToShortDateString & " " & Etime.ToShortTimeString
        ' Promint2 of 0 means no SMS, while 1 and 9 both show that SMS is included; other codes
        ' leave the text unchanged.
        Select Case CInt(dt.Rows(0)("Promint2"))
            Case 0
                Me.SMS.Text = "无短信提示"
            Case 1
                Me.SMS.Text = "含短信提示"
            Case 9
                Me.SMS.Text = "含短信提示"
        End Select
        Me.DesC.Value = dt.Rows(0)("Decription").ToString
    End Sub

    ''' <summary>
    ''' Sends the "OK" action for this ID, and Status is set only when one is passed, so Nothing
    ''' leaves PI.Status at whatever it was.
    ''' </summary>
    Sub Set_Prom(ByVal Status)
        Dim PI As New ClTo_P.Cls_PromptInfo
        Dim dbpub As New GARRAVEX_Public
        Dim dt As DataTable

        PI.Action = "OK"
        PI.ID = Request.QueryString("ID")
        PI.OperUID = dbpub.UserUID
        PI.OperationUid = dbpub.UserUID
        PI.Password = dbpub.UserPsw
        PI.AdminUID = dbpub.UserUID
        PI.StartTime = "1999-1-1"
        PI.EndTime = "1999-1-1"
        If Status Is Nothing = False Then
            PI.Status = CInt(Status)
        End If

        Dim Myconn As SqlConnection = dbpub.U_GetSqlDBconn
        dt = PI.PromptInfo(Myconn)
        Myconn.Close()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Option "1" sends no status, option "3" sends status 9, and option "2" sends nothing.
        If Me.Select1.Value = "1" Then
            Call Set_Prom(Nothing)
        Else
            If Me.Select1.Value = "2" Then
            Else
                If Me.Select1.Value = "3" Then
                    Call Set_Prom(9)
                End If
            End If
        End If
        ' If the opener's AddFlag ptype is not "fl", the script sets AddFlag to 2 and submits the
        ' opener's form; any script error just closes the window. Response.End means only this
        ' script is returned.
        Response.Write("<script>try{var type=window.opener.document.all(""AddFlag"").getAttribute(""ptype"");" & vbCrLf)
        Response.Write("if(type!=""fl""){window.opener.document.all(""AddFlag"").value=2;" & vbCrLf)
        Response.Write("window.opener.document.forms[0].submit();}" & vbCrLf)
        Response.Write("}catch(e){window.close();}window.close();</script>")
        Response.End()
    End Sub

    ''' <summary>
    ''' Reloads the three displays on a postback, which Page_Load skips, but it does not rerun the
    ''' rights check.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Call Get_File_Mes()
        Call Get_File_Ext()
        Call Get_Des()
    End Sub

End Class
