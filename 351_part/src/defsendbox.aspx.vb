' Shows a path for the CID query value when the page loads. On button click it writes a script
' that passes the server name, database name and CID to the dialog's caller, then closes the
' window.
Partial Class DefSendBox
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim o_pub As New GARRAVEXLibrary.GARRAVEX_Public
        Path.Text = o_pub.P_GetPath(Request.QueryString("CID"))
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim DBName, SVName, CID As String
        Dim o_User As New GARRAVEXLibrary.GARRAVEX_UserConn
        SVName = o_User.SerSVName
        DBName = o_User.SerDBName

        CID = Request.QueryString("CID")

        Dim cidNumber As Double
        Dim cidLiteral As String
        ' The CID is written bare only when it parses as an invariant-culture number, so "42"
        ' becomes 42. Anything else goes through JsString, and a missing CID becomes "".
        If CID IsNot Nothing AndAlso Double.TryParse(CID, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, cidNumber) Then
            cidLiteral = CID
        Else
            cidLiteral = JsString(CID)
        End If

        Response.Write("<script>" & vbCrLf)
        ' The script expects the page to be open as a modal dialog whose arguments object has
        ' setState.
        Response.Write("var rpWin =  window.dialogArguments;" & vbCrLf)
        Response.Write("rpWin.setState(" & JsString(SVName) & "," & JsString(DBName) & "," & cidLiteral & ",107)" & vbCrLf)
        Response.Write("window.close();" & vbCrLf)
        Response.Write("</script>")
    End Sub

    Private Shared Function JsString(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder("""")
        If value IsNot Nothing Then
            For Each c As Char In value
                Dim code As Integer = Convert.ToInt32(c)
                If (code < 128 AndAlso Char.IsLetterOrDigit(c)) OrElse c = " "c OrElse c = "."c OrElse c = "_"c OrElse c = "-"c Then
                    sb.Append(c)
                Else
                    sb.Append("\u").Append(code.ToString("x4"))
                End If
            Next
        End If
        sb.Append("""")
        Return sb.ToString()
    End Function
End Class
