Imports System.Web.UI.WebControls
Imports ZaltaTro

''' <summary>
''' ProcessMail/ProcessModel_MailToList.aspx (written), the steps frame (MailToList) of 155's save.aspx and 249's
''' ProcessModel_Edit.aspx: ?cid=&amp;Bid= a mail's steps (GetMailTo), ?type=edit&amp;PMid= a template's (GetProcessMMailto),
''' each with 删除 (DelProcessMMailto). A step as 280 lists it: sequence-receiver(process).
''' </summary>
Public Class ProcessMail_ProcessModel_MailToList
    Inherits System.Web.UI.Page

    Protected WithEvents StepList As DataGrid

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not IsPostBack Then BindSteps()
    End Sub

    Private Sub BindSteps()
        Dim Edit As Boolean = Request.QueryString("type") = "edit"
        Dim dt As DataTable
        If Edit Then
            Dim cuser As New GARRAVEX.UserConn.UserFunction
            Dim cn As SqlClient.SqlConnection = cuser.GetSqlDBconn()
            Dim mtp As New ClTo_G.Cls_GetProcessMMailto
            mtp.PMID = CInt(Request.QueryString("PMid"))
            dt = mtp.GetProcessMMailto(cn)
            cn.Close()
        Else
            dt = New GARRAVEX.ProcessMail.MailBase().GetMailTo(CLng(Request.QueryString("cid")), CShort(Request.QueryString("Bid")))
        End If
        dt.Columns.Add("Step", GetType(String))
        For Each dr As DataRow In dt.Rows
            dr("Step") = dr("Sequence") + IIf(Edit, 1, 0) & "-" & dr("Receiver") & "(" & dr("Process") & ")"
        Next
        StepList.DataKeyField = IIf(Edit, "PMMID", "MailID")
        StepList.Columns(1).Visible = Edit
        StepList.DataSource = New DataView(dt, "", "Sequence", DataViewRowState.CurrentRows)
        StepList.DataBind()
    End Sub

    Private Sub StepList_DeleteCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles StepList.DeleteCommand
        Dim cuser As New GARRAVEX.UserConn.UserFunction
        Dim cn As SqlClient.SqlConnection = cuser.GetSqlDBconn()
        Dim del As New ClTo_D.Cls_DelProcessMMailto
        del.PMMID = CInt(StepList.DataKeys(e.Item.ItemIndex))
        del.DelProcessMMailto(cn)
        cn.Close()
        BindSteps()
    End Sub
End Class
