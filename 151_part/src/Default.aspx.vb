' Serves a search start page whose find button redirects the typed keyword to the search page. On
' load it reads on/off system parameters through gDbInfo and, for each, wires the matching
' search-type elements to the client chFindType handler or hides them. sDbInfo writes such a
' parameter.
Imports ZaltaTro.ClTo_U
Imports ZaltaTro.ClToMod
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.HtmlControls.HtmlControl
Imports System.Web.SessionState
Imports System.Data.SqlClient

Partial Class Search_Default
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState



    Protected Sub FindButton_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindButton.ServerClick
        ' The keyword is URL-encoded so characters such as & or spaces stay inside the wd value of
        ' the query string.
        Response.Redirect("SearchPage.aspx?UrlCode=True&wd=" & HttpUtility.UrlEncode(KeyWord.Value))
    End Sub


    '设置数据库系统参数
    Public Sub sDbInfo(ByVal InfoName As String, ByVal Value As String)
        Dim conn As GARRAVEX.UserConn.UserConn
        Dim sysparaPara As Cls_UpdateQuatatix_Sys
        Dim ConnOCX As SqlConnection

        conn = New GARRAVEX.UserConn.UserConn

        ConnOCX = conn.GetSqlDBconn

        '设置系统参数
        sysparaPara = New Cls_UpdateQuatatix_Sys

        sysparaPara.InfoName = InfoName
        sysparaPara.InfoValue = Value
        ' The operator ID and password come from the same connection object that supplies the SQL
        ' connection, so that object must be built first.
        sysparaPara.OperationUid = conn.UserUID
        sysparaPara.Password = (conn.UserPsw)
        sysparaPara.RightCode = 4096

        sysparaPara.UpdateQuatatix_Sys(ConnOCX)

        ConnOCX.Close()

    End Sub

    '数据库布尔值参数返回
    Public Function gDbInfo(ByVal InfoName As String) As Boolean
        Dim GetQuatatix_Sys As GARRAVEX.System.GetQuatatix_Sys
        Dim str As String

        GetQuatatix_Sys = New GARRAVEX.System.GetQuatatix_Sys
        str = GetQuatatix_Sys.GetSysPara(InfoName)

        ' Matching ignores case through ToUpper, so "on" gives True, while an unlisted value such
        ' as "yes" falls to Case Else and gives False.
        Select Case str.ToUpper
            Case "", "0", "OFF", "FALSE"
                Return False
            Case "1", "ON", "TRUE"
                Return True
            Case Else
                Return False
        End Select
    End Function


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '读取商机情况
        Dim Bus, File, email As Boolean
        Bus = gDbInfo("MisClientManage")
        File = gDbInfo("MisInfoBox")
        email = gDbInfo("MisMailBox")

        ' A disabled feature is hidden with display:none, so its element stays on the page but is
        ' not shown.
        If Bus = True Then
            Me.MisCM.Attributes.Add("Onclick", "chFindType(this);")
        Else
            Me.MisCM.Style.Add("display", "none")
        End If

        ' One flag controls both file-box elements together.
        If File = True Then
            Me.MisFileBox_ZJ.Attributes.Add("Onclick", "chFindType(this);")
            Me.MisFileBox.Attributes.Add("Onclick", "chFindType(this);")
        Else
            Me.MisFileBox_ZJ.Style.Add("display", "none")
            Me.MisFileBox.Style.Add("display", "none")
        End If
    End Sub

End Class
