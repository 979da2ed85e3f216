' Checks whether the name passed in the "Name" query string is free and shows the verdict as an
' icon plus a label message. The name is trimmed and rejected if empty or a single character.
' Otherwise it is sent with action "GET" to the "MingChengInfo" stored procedure. An empty result
' means the name is free, and any row means it is taken. Mess is the one place where both the
' image and the text are set.
Imports System.Web.SessionState
Imports System.Data.SqlClient
Imports ASClass

Partial Class Web_ValmenixWeb_CheckName
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' 显示的图标
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Ico
        Err = 1
        OK = 2
        Qu = 3
    End Enum

    ''' <summary>
    ''' 显示消息和图片
    ''' </summary>
    ''' <param name="IcoPic">图片</param>
    ''' <param name="MessString">消息字符串</param>
    ''' <remarks></remarks>
    Public Sub Mess(ByVal IcoPic As Ico, ByVal MessString As String)
        Select Case IcoPic
            Case Ico.Err
                Img.Src = "Images/Security_Firewall_OFF64.png"
            Case Ico.OK
                Img.Src = "Images/Security_Firewall_ON64.png"
            Case Ico.Qu
                Img.Src = "Images/Security_Question64.png"
            ' Any value outside the three members leaves the previous image source in place, but
            ' the label text is still replaced.
            Case Else
        End Select
        Label1.Text = MessString
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Dating expiry in the past and sending no-cache headers makes each check reach the server
        ' instead of reusing a cached verdict for the same query.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        ' A missing "Name" parameter becomes an empty string, so Trim never runs on Nothing.
        ' Surrounding spaces are dropped, so " ab " is checked as "ab".
        Dim MingCheng As String = If(Request.QueryString.Item("Name"), String.Empty).Trim

        If MingCheng = String.Empty Then
            Mess(Ico.Err, "名字不能为空！")
            Exit Sub
        End If

        ' Empty input was handled above, so this catches exactly one character. "ab" passes on to
        ' the lookup.
        If MingCheng.Length <= 1 Then
            Mess(Ico.Err, "名字太短啦！")
            Exit Sub
        End If

        Dim Ws As New ZaltaTro.ClTo_C.Cls_ConnectDb
        Dim ConnectToMingCheng As New SqlConnection

        With Ws
            .ServerName = DbConn.SvName
            .DatabaseName = "MingCheng"
            .User_uid = DbConn.RoleName
            .User_Pwd = DbConn.RolePsw
            ConnectToMingCheng = .Connect(Nothing)
        End With

        Dim MySqlCmd As SqlCommand
        Dim MysqlDa As SqlDataAdapter

        MySqlCmd = New SqlCommand

        With MySqlCmd
            .CommandText = "MingChengInfo"
            .CommandType = CommandType.StoredProcedure
            .Connection = ConnectToMingCheng
            ' Fourteen parameters are declared, but only @Action and @MingCheng receive values
            ' below.
            .Parameters.Add(New SqlParameter("@Action", SqlDbType.VarChar, 255))
            .Parameters.Add(New SqlParameter("@MingCheng", SqlDbType.VarChar, 10))
            .Parameters.Add(New SqlParameter("@XingMing", SqlDbType.Char, 10))
            .Parameters.Add(New SqlParameter("@ShuoMing", SqlDbType.VarChar, 255))
            .Parameters.Add(New SqlParameter("@NianLing", SqlDbType.TinyInt))
            .Parameters.Add(New SqlParameter("@XingBie", SqlDbType.VarChar, 2))
            .Parameters.Add(New SqlParameter("@ZhiYe", SqlDbType.VarChar, 20))
            .Parameters.Add(New SqlParameter("@WenHuaChengDu", SqlDbType.VarChar, 10))
            .Parameters.Add(New SqlParameter("@SuoZaiShengFen", SqlDbType.VarChar, 10))
            .Parameters.Add(New SqlParameter("@LianXiDiZhi", SqlDbType.VarChar, 50))
            .Parameters.Add(New SqlParameter("@YouZhengBianMa", SqlDbType.Char, 6))
            .Parameters.Add(New SqlParameter("@LianXiDianHua", SqlDbType.VarChar, 50))
            .Parameters.Add(New SqlParameter("@DianZiYouXiang", SqlDbType.VarChar, 50))
            .Parameters.Add(New SqlParameter("@TiJiaoIP", SqlDbType.VarChar, 50))
            .Parameters("@Action").Value = "GET"
            .Parameters("@MingCheng").Value = MingCheng
        End With

        Dim MysqlDt As DataTable

        MysqlDa = New SqlDataAdapter
        MysqlDa.SelectCommand = MySqlCmd
        MysqlDt = New DataTable
        ' The Finally block closes the connection even when Fill throws, and the exception still
        ' propagates out of Page_Load.
        Try
            MysqlDa.Fill(MysqlDt)
        Finally
            ConnectToMingCheng.Close()
        End Try

        ' The check looks only at the row count, not at the row contents.
        If MysqlDt.Rows.Count = 0 Then
            Mess(Ico.OK, "该名字可用！")
            Exit Sub
        Else
            Mess(Ico.Err, "名字已经重复！")
            Exit Sub
        End If
    End Sub

End Class
