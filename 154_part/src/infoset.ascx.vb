' Shows or hides a user's menu of links based on the XUID query value. If UserInfo grants rights
' for that id, five links point to pages that carry the same XUID (only the month link doesn't);
' otherwise rows tr1–tr4 and cell td1 are hidden. A second check then hides tr1, tr4 and td1 when
' XUID is "0" or the user's record has IsMember "1", even if the first check kept them visible.
Imports System.Data
Imports System.Web.Mail
Imports GARRAVEX.UserConn
Imports GARRAVEX.KQSystem

Partial Public Class QKSystem_InfoSet
    Inherits System.Web.UI.UserControl

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents tr1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents tr4 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents tr5 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents td1 As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents tr2 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HyperLink6 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents tr3 As System.Web.UI.HtmlControls.HtmlGenericControl


#End Region
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objUser As New UserInfo
        ' CInt throws when XUID is missing or not numeric, so the page needs a numeric XUID.
        If objUser.HasQuanXian_Uid(CInt(Request.QueryString("XUID"))) Then
            HyperLink4.NavigateUrl = "#"
            ' The link goes nowhere ("#"); clicking it calls the page script fGhzw with the
            ' user-info URL and the sizes 380 and 290.
            HyperLink4.Attributes.Add("Onclick", "fGhzw('UserInfo.aspx?XUID=" & Request.QueryString("XUID") & "',380,290)")
            HyperLink2.NavigateUrl = "Month.aspx"
            HyperLink2.Target = "_blank"
            HyperLink5.NavigateUrl = "SetWorkTimeInfo.aspx?XUID=" & Request.QueryString("XUID")
            HyperLink6.NavigateUrl = "TimeInfo_Info.aspx?XUID=" & Request.QueryString("XUID") & "&type=TimeInfo"
            HyperLink1.NavigateUrl = "DateInfo_Edit.aspx?XUID=" & Request.QueryString("XUID")
        Else
            tr1.Visible = False
            tr2.Visible = False
            tr3.Visible = False
            tr4.Visible = False
            td1.Visible = False
        End If
        ' This is a plain string comparison, so "00" does not match and goes on to the user
        ' lookup.
        If Request.QueryString("XUID") = "0" Then
            tr1.Visible = False
            tr4.Visible = False
            td1.Visible = False
        Else
            Dim obj As New GARRAVEX.UserConn.UserConn
            Dim dt As DataTable
            dt = obj.GetUser(CInt(Request.QueryString("XUID")))

            ' Only the first row is read; if GetUser returns an empty table, Rows(0) throws.
            If dt.Rows(0).Item("IsMember").ToString = "1" Then
                tr1.Visible = False
                tr4.Visible = False
                td1.Visible = False
            End If
        End If
    End Sub

End Class
