Option Explicit On
Imports ZaltaTro
Imports GARRAVEXLibrary

Partial Class ArchiveNoUpdate
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs at Init, ahead of Page_Load, only to call the empty designer method above.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页面的用户代码
        'Put user code to initialize the page here
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        Dim GARRAVEXPublic As GARRAVEX_Public
        Dim Table As DataTable
        GARRAVEXPublic = New GARRAVEX_Public
        ' The path and the catalog row are both looked up by the same CID query value, parsed as
        ' Int64.
        Path.Text = GARRAVEXPublic.P_GetPath(Convert.ToInt64(Request.QueryString("CID")))
        Table = GARRAVEXPublic.P_GetCatalog(Convert.ToInt64(Request.QueryString("CID")))
        ' Only the first row is read, so the catalog lookup must return at least one row for this
        ' CID.
        ArchiveNO.Text = Table.Rows(0).Item("ArchiveNO").ToString
        Subject.Text = Table.Rows(0).Item("subject").ToString
    End Sub

    ''' <summary>
    ''' Rereads the current archive number from the catalog as the "from" value rather than trusting
    ''' the label, then renames it to the trimmed textbox value. It is reached by a direct click or
    ''' by the confirm script that Button2_Click writes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim updateArchiveNO As New ClTo_U.Cls_UpdateArchiveNO
        Dim GARRAVEXPublic As GARRAVEX_Public = New GARRAVEX_Public
        Dim Conn As SqlClient.SqlConnection = GARRAVEXPublic.U_GetSqlDBconn
        Dim fromArchiveNO As String
        Dim Table As DataTable
        Table = GARRAVEXPublic.P_GetCatalog(Convert.ToInt64(Request.QueryString("CID")))
        fromArchiveNO = Table.Rows(0).Item("ArchiveNO").ToString
        If TextBox1.Text <> "" Then
            updateArchiveNO.FromArchiveNO = fromArchiveNO
            updateArchiveNO.CID = Convert.ToInt64(Request.QueryString("CID"))
            updateArchiveNO.ToArchiveNO = Trim(TextBox1.Text)
            updateArchiveNO.UpdateArchiveNO(Conn)
            ' Passes the CID and the server and database names to subHide on the window that
            ' opened this dialog, then closes the dialog.
            Response.Write("<script>window.dialogArguments.parent.top.left.frames[0].subHide(" & updateArchiveNO.CID & ",'" & GARRAVEXPublic.SerSVName & "','" & GARRAVEXPublic.SerDBName & "');</script>")
            Response.Write("<script>window.close();</script>")
            Conn.Close()
            ' Response.End stops the request here, so the two lines after End If run only when the
            ' textbox was empty.
            Response.End()
        Else
            Response.Write("<script>alert('新档号不能为空');</script>")
        End If
        Conn.Close()
        Conn = Nothing
    End Sub
    ''' <summary>
    ''' Repeats Button1_Click step for step; Button2_Click calls it directly when no duplicate is
    ''' found.
    ''' </summary>
    Public Sub UpDateA()
        Dim updateArchiveNO As New ClTo_U.Cls_UpdateArchiveNO
        Dim GARRAVEXPublic As GARRAVEX_Public = New GARRAVEX_Public
        Dim Conn As SqlClient.SqlConnection = GARRAVEXPublic.U_GetSqlDBconn
        Dim fromArchiveNO As String
        Dim Table As DataTable
        Table = GARRAVEXPublic.P_GetCatalog(Convert.ToInt64(Request.QueryString("CID")))
        fromArchiveNO = Table.Rows(0).Item("ArchiveNO").ToString
        If TextBox1.Text <> "" Then
            updateArchiveNO.FromArchiveNO = fromArchiveNO
            updateArchiveNO.CID = Convert.ToInt64(Request.QueryString("CID"))
            updateArchiveNO.ToArchiveNO = Trim(TextBox1.Text)
            updateArchiveNO.UpdateArchiveNO(Conn)
            Response.Write("<script>window.dialogArguments.parent.top.left.frames[0].subHide(" & updateArchiveNO.CID & ",'" & GARRAVEXPublic.SerSVName & "','" & GARRAVEXPublic.SerDBName & "');</script>")
            Response.Write("<script>window.close();</script>")
            Conn.Close()
            Response.End()
        Else
            Response.Write("<script>alert('新档号不能为空');</script>")
        End If
        Conn.Close()
        Conn = Nothing
    End Sub

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        If Me.TextBox1.Text = "" Then
            Response.Write("<script>alert('新档号不能为空');</script>")
        Else
            Dim myClsAN As New ClTo_A.Cls_ArchiveNoFound
            Dim iFound As Short
            Dim GARRAVEXPublic As GARRAVEX_Public = New GARRAVEX_Public
            Dim Conn As SqlClient.SqlConnection = GARRAVEXPublic.U_GetSqlDBconn
            myClsAN.ArchiveNO = Me.TextBox1.Text
            ' A result of 1 is handled as a duplicate; any other value lets the rename go ahead at
            ' once.
            iFound = myClsAN.ArchiveNoFound(Conn)
            Conn.Close()
            If iFound = 1 Then
                ' No update happens on this postback; if the user accepts the prompt, the browser
                ' clicks Button1, whose handler renames without checking for duplicates again.
                Js.Text = "<script>if(confirm(""档号重复，是否继续？""))" & "{document.getElementById(""Button1"").click();}</script>"
            Else
                UpDateA()
            End If
        End If

    End Sub


End Class
