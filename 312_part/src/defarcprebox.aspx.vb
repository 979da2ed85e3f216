' Shows a path looked up from the CID query-string value, and on button click writes a script that
' hands the server name, database name and CID to a frame reached through the dialog's arguments,
' then closes the window.
Imports GARRAVEXLibrary
Imports System.Web.UI

Partial Class DefArcPreBox
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim GARRAVEXPubli As New GARRAVEXLibrary.GARRAVEX_Public
        ' CLng throws when CID is missing or not numeric, so the page load fails instead of
        ' showing a path.
        Path.Text = GARRAVEXPubli.P_GetPath(CLng(Request.QueryString("CID")))
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim CID As String
        Dim Con As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim DBName As String
        Dim SVName As String = Con.SerSVName
        DBName = Con.SerDBName
        ' Converting through CLng and back to an invariant-culture string means only a plain
        ' integer reaches the script, where it is written unquoted.
        CID = CLng(Request.QueryString("CID")).ToString(System.Globalization.CultureInfo.InvariantCulture)

        Response.Write("<script>" & vbCrLf)
        Response.Write("var rpWin = window.dialogArguments.top.left.frames[0];" & vbCrLf)
        ' The server and database names are emitted as quoted script strings, and 39 is passed
        ' through unchanged.
        Response.Write("rpWin.setState(""" & SVName & """,""" & DBName & """," & CID & ",39)" & vbCrLf)
        Response.Write("window.close();" & vbCrLf)
        Response.Write("</script>")
    End Sub
End Class
