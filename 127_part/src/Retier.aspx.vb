' Clicking the button runs ReTier on the shared connection, alerts the outcome, then closes the
' window.
Partial Class File_ReTier
    Inherits System.Web.UI.Page
    Private clpub As New ClsPub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The client-side onclick shows the wait text before the postback starts.
        Button1.Attributes.Add("onclick", "s1.innerHTML ='<center>数据整理中,请耐心等待!</center>'")
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

        Dim objC As New ZaltaTro.ClTo_R.Cls_ReTier
        Dim N As Integer
        With objC
            N = .ReTier(clpub.cnQuatatix)
        End With
        ' Zero means failure; any other value means success.
        If N = 0 Then
            Response.Write("<script>alert('整理失败!!" & N & "');</script>")
        Else
            Response.Write("<script>alert('整理完毕!!');</script>")
        End If
        Response.Write("<script>window.close();</script>")
        ' Stops further page output after the scripts.
        Response.End()
    End Sub
End Class
