' Saves the mail named by the CID and BID query values through MailToInbox, may write file data
' for the result, then reports success to the parent window.
Imports ZaltaTro
Imports GARRAVEX
Imports System.Data
Imports System.Data.SqlClient

Public Class ProcessMail_SaveToMyInbox
    Inherits System.Web.UI.Page

    Protected Sub button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles button.Click

        Dim MyCls As New ClTo_M.Cls_MailToInbox
        Dim MyConn As New GARRAVEX.UserConn.UserConn()
        Dim rCn As SqlConnection
        Dim iDt As DataTable
        rCn = MyConn.GetSqlDBconn()
        Try
            MyCls.OperationUid = MyConn.UserUID
            MyCls.Password = MyConn.UserPsw
            MyCls.CID = Request.QueryString("CID")
            MyCls.Batch = Request.QueryString("BID")
            iDt = MyCls.MailToInbox(rCn)
        Finally
            ' Runs even if MailToInbox throws, so the connection is closed either way.
            rCn.Close()
        End Try


        Dim DrFs As New GARRAVEX.DbFun.DrFile
        ' When FileSysSW is set, the Id of the first returned row picks the file list to write.
        If DrFs.FileSysSW Then
            Dim DrFe As New GARRAVEX.DbFun.DrEdit
            DrFe.WirteTo(DrFe.GetFileList_Db(iDt.Rows(0)("Id")))
        End If
        ' Runs whether or not files were written.
        Response.Write("<script>alert('保存成功!');parent.closeWin();</script>")


    End Sub
End Class
