' Serves a dialog that reads CID from the query string and, on submit, passes the chosen tiers and
' radio flags to F_AutoTier_Sequence, then writes script that refreshes the opener's frames and
' closes the dialog.
Imports GARRAVEXLibrary
Partial Class File_AutoTier_Sequence
    Inherits System.Web.UI.Page
    Public Path As String
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cache headers make each opening of the dialog fetch the page anew rather than reuse a
        ' cached copy.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        Dim garravex_s As New GARRAVEX_Public
        Me.Path = garravex_s.P_GetPath(CLng(Request.QueryString("CID")))
        ' The postback call runs before the button is disabled, so one click still submits while
        ' later clicks are blocked.
        Me.Button1.Attributes.Add("onclick", "" & ClientScript.GetPostBackEventReference(Me.Button1, "Click") & ";this.disabled=true; this.value='提交中...';")
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim TIER1 As String = String.Empty
        Dim TIER2 As String = String.Empty
        Dim GARRAVEX_F As New GARRAVEX_File
        ' An unchecked box leaves its tier as an empty string.
        If Me.Checkbox1.Checked = True Then
            TIER1 = Me.Select1.Value
        End If
        If Me.Checkbox2.Checked = True Then
            TIER2 = Me.Select2.Value
        End If
        Dim CID As Long = CLng(Request.QueryString("CID"))
        GARRAVEX_F.F_AutoTier_Sequence(CID, TIER1, Me.Radio1.Checked, TIER2, Me.Radio3.Checked)
        ' If any opener call fails, returnValue is set to 'True' instead; the window closes either
        ' way.
        Response.Write("<script>try{window.dialogArguments.GetRightWindow().document.all('AddFlag').value=1;" & vbLf & vbCr)
        Response.Write("window.dialogArguments.GetRightWindow().document.forms[0].submit();")
        Response.Write("window.dialogArguments.top.left.frames[0].subHide(" & CID.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & GARRAVEX_F.SerSVName & "','" & GARRAVEX_F.SerDBName & "');}catch(e){window.returnValue='True';}")
        Response.Write("window.close();</script>")
    End Sub
End Class
