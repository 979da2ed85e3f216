' Lets the signed-in operator set up, view or cancel a mail agent, which is a user who handles
' their mail for a date-and-time range with a subject line. On first load it fetches the
' operator's current agent record and fills the form from it. Button1 saves a new record from the
' form, and Button2 cancels the existing one. CHID and CHName convert between the displayed user
' name and the numeric user ID. Every database call gets its own connection from ClsPub and closes
' it straight after.
Imports System.Data
Imports System.Data.SqlClient

Public Class ProcessMail_MailAgent
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Loading only on the first request keeps user edits from being overwritten on postback.
        If Page.IsPostBack = False Then
            Dim clspub As New ClsPub()

            Dim cnQuatatix As SqlConnection = clspub.cnQuatatix()
            Dim dt As DataTable
            Dim get_MailAgent As New ZaltaTro.ClTo_G.Cls_GetMailAgent
            get_MailAgent.CUID = clspub.Gca.OperationUid
            get_MailAgent.OperationUid = clspub.Gca.OperationUid
            get_MailAgent.Password = clspub.Gca.Password
            get_MailAgent.State = 0
            dt = get_MailAgent.GetMailAgent(cnQuatatix)
            ' Only the first row is used; with no rows the fields stay empty and CheckSet is not
            ' emitted.
            If dt.Rows.Count > 0 Then
                Meg.Value = dt.Rows(0)("subject")
                Text1.Value = CHName(dt.Rows(0)("AUID"))
                ' Each stored DateTime is split into a date field and a time field; Button1 joins
                ' them again with a space.
                BTime.Value = dt.Rows(0)("FromTime").ToShortDateString
                Text2.Value = dt.Rows(0)("FromTime").ToShortTimeString
                ETime.Value = dt.Rows(0)("ToTime").ToShortDateString
                Text3.Value = dt.Rows(0)("ToTime").ToShortTimeString
                ' The emitted script runs the client-side CheckSet(true) when the page renders.
                Label1.Text = "<script>CheckSet(true);</script>"
            End If
            cnQuatatix.Close()
        End If

    End Sub

    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim clspub As New ClsPub()

        Dim add_MailAgent As New ZaltaTro.ClTo_A.Cls_AddMailAgent
        add_MailAgent.CUID = clspub.Gca.OperationUid
        ' An unknown name yields 0, which is saved as the agent ID.
        add_MailAgent.AUID = CHID(Text1.Value)
        add_MailAgent.Subject = Meg.Value
        add_MailAgent.OperationUid = clspub.Gca.OperationUid
        add_MailAgent.Password = clspub.Gca.Password
        ' CDate throws on empty or unparsable input, before any connection is opened.
        add_MailAgent.FromTime = CDate(BTime.Value + " " + Text2.Value)
        add_MailAgent.ToTime = CDate(ETime.Value + " " + Text3.Value)
        Dim cnQuatatix As SqlConnection = clspub.cnQuatatix()
        add_MailAgent.AddMailAgent(cnQuatatix)
        cnQuatatix.Close()
        ' Response.End stops the rest of the page from rendering after the close script.
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub
    Private Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Function CHID(ByVal Name As String) As Integer

        Dim get_Users As New ZaltaTro.ClTo_G.Cls_GetUsers
        Dim clspub As New ClsPub
        get_Users.OperationUid = clspub.Gca.OperationUid
        get_Users.Password = clspub.Gca.Password
        get_Users.Mode = 1
        Dim dt As DataTable
        Dim cnQuatatix As SqlConnection = clspub.cnQuatatix()
        dt = get_Users.GetUsers(cnQuatatix)
        cnQuatatix.Close()
        Dim r() As DataRow
        ' Doubling quotes keeps names like O'Neil valid in the filter (CName='O''Neil'); the first
        ' match wins.
        r = dt.Select("CName='" + Replace(Name, "'", "''") + "'")
        If r.Length > 0 Then CHID = CInt(r(0)("UID")) Else CHID = 0
    End Function
    Function CHName(ByVal id As Integer) As String
        Dim clspub As New ClsPub
        Dim get_UserName As New ZaltaTro.ClTo_G.Cls_GetUserName
        Dim cnQuatatix As SqlConnection = clspub.cnQuatatix()
        get_UserName.OperationUid = id
        get_UserName.GetUserName(cnQuatatix)
        cnQuatatix.Close()
        ' Keeps the text after the first backslash, so "DOMAIN\Li" gives "Li"; with no backslash,
        ' InStr returns 0 and the whole name is kept.
        CHName = Mid(get_UserName.UserCName, InStr(1, get_UserName.UserCName, "\") + 1)
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim clspub As New ClsPub()

        Dim cnQuatatix As SqlConnection = clspub.cnQuatatix()
        Dim cancel_MailAgent As New ZaltaTro.ClTo_C.Cls_CancelMailAgent
        cancel_MailAgent.OperationUid = clspub.Gca.OperationUid
        cancel_MailAgent.Password = clspub.Gca.Password
        cancel_MailAgent.CUID = clspub.Gca.OperationUid
        cancel_MailAgent.CancelMailAgent(cnQuatatix)
        cnQuatatix.Close()
        Text1.Value = ""
        BTime.Value = ""
        ETime.Value = ""
        Meg.Value = ""
        ' The client marks the agent as unset, shows a termination alert, then closes the window.
        Label1.Text = "<script>CheckSet(false);alert('流程已经被终止!');window.close();</script>"
    End Sub
End Class
