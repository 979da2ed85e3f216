''' <summary>
''' On button click, reads the "gARCpreID" system parameter as a target ID, calls MoveCatalog once
''' per comma-separated ID in "CIDs" using the query string's server and database, then writes
''' script that sets a flag on the opener's right window, resubmits its form and closes the dialog.
''' </summary>
Public Class File_ToArcBox
    Inherits System.Web.UI.Page

    Dim clpub As New ClsPub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SysPara As New ZaltaTro.ClTo_G.Cls_GetSysPara
        Dim ARCpreID As Integer
        Dim MoveSvrIDs As Object
        Dim iloop As Integer
        Dim FileMoveClass As New ZaltaTro.ClTo_M.Cls_MoveCatalog
        Dim sqlConn As SqlClient.SqlConnection = clpub.cnQuatatix

        Try
        SysPara.SysPara = "gARCpreID"

        ' Read once before the loop, so every listed ID gets the same target.
        ARCpreID = SysPara.GetSysPara(sqlConn)
        MoveSvrIDs = Request.QueryString.Item("CIDs")
        ' A "CIDs" value of "3,7" yields two elements, so the loop runs twice.
        MoveSvrIDs = Split(MoveSvrIDs, ",")

        With FileMoveClass
            .FromServerName = Request.QueryString.Item("SV")
            .FromDatabaseName = Request.QueryString.Item("DB")
            .ToCID = ARCpreID
            .State = 9
            For iloop = 0 To UBound(MoveSvrIDs)
                ' Only FromCID changes per pass; the properties set above carry over to each call.
                .FromCID = MoveSvrIDs(iloop)
                .MoveCatalog(sqlConn)
            Next
        End With
        Finally
            ' If any call throws, the connection still closes, but the exception skips the script
            ' lines below.
            sqlConn.Close()
        End Try
        Response.Write("<script>window.dialogArguments.GetRightWindow().document.all('AddFlag').value = 1;</script>")
        Response.Write("<script>window.dialogArguments.GetRightWindow().document.forms[0].submit();</script>")
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub
End Class
