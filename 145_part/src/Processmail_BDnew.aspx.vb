Partial Class ProcessMail_ProcessMail_BDnew
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Stores the uploaded file's bytes against the PMID from the query string, then answers the
    ''' calling window with a script.
    ''' </summary>
    Protected Sub butSumbit_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSumbit.ServerClick

        Dim objSession As New ClsPub
        Dim objData As SqlClient.SqlConnection
        objData = objSession.cnQuatatix
        Try

            Dim objBack As New ZaltaTro.ClTo_P.Cls_ProcessModelFormInfo()

            objBack.Operation = "Update"
            ' Non-numeric PMID text makes CLng throw, which the Catch below reports as an alert.
            objBack.PMID = CLng(Request.QueryString("PMID"))
            objBack.Size = Me.FileUpload1.FileBytes.Length
            objBack.Content = Me.FileUpload1.FileBytes
            objBack.Description = ""

            If Not objBack.ProcessModelFormInfo(objData) Is Nothing Then
                ' The dialog's return value is the uploaded byte count, written only when the call
                ' returns an object.
                Response.Write("<Script>window.returnValue=" & Me.FileUpload1.FileBytes.Length & ";window.close();</Script>")
            End If
        Catch ex As Exception
            ' Err.Description carries the caught exception's message, escaped so it cannot end the
            ' alert's quoted string.
            Response.Write("<Script>alert('" & ToScriptString(Err.Description) & "')</Script>")
        End Try

        ' Runs after both success and failure, so the connection is closed either way.
        If Not objData Is Nothing Then
            objData.Close()
        End If

    End Sub

    Private Shared Function ToScriptString(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
End Class
