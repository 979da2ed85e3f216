Imports GARRAVEXLibrary
Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Builds a group add/edit form from query-string parameters, filling its inputs from either posted
''' values or a stored record. Page_Load first makes the response non-cacheable, then reads UID,
''' UsrN, action and pid. The action value picks the title text held in tl and where the fields come
''' from.
''' </summary>
Public Class UserManager_usergroup
    Inherits System.Web.UI.Page

    Protected WithEvents GroupRegName As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GroupCName As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Address As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Zip As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Tel As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Email As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Explanation As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents pid As System.Web.UI.HtmlControls.HtmlInputHidden

    Dim tempDBcon As SqlClient.SqlConnection 'SQL数据库连接

    Public action As Byte '定义变量用于确定操作类型，1表示增，2表示改
    Public uid As Integer
    Public usrn As String
    Public tl As String
    Dim clsPub As New ClsPub
    Dim garravex As GARRAVEX_UserConn

    '设置页面不缓存
    Private Sub SetPageNoCache()
        Response.Buffer = True
        ' Setting expiry a second in the past, together with the No-Cache headers, makes browsers
        ' and proxies refetch the page rather than show stale form values.
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPageNoCache()

        uid = CInt(Request.QueryString("UID"))
        usrn = Request.QueryString("UsrN")
        action = CByte(Request.QueryString("action"))
        pid.Value = Request.QueryString("pid")

        ' Only action 2 gets the edit title; every other value, including 0, shows the add title.
        If action = 2 Then
            tl = "修改组"
        Else : tl = "新增组"
        End If
        ' When action is 0, the form is refilled from the posted Text1–Text6 and TEXTAREA1 fields,
        ' trimmed. Any other action reads the record instead.
        If action = 0 Then
            GroupRegName.Value = Trim(Request.Form("Text1"))
            GroupCName.Value = Trim(Request.Form("Text2"))
            Address.Value = Trim(Request.Form("Text3"))
            Zip.Value = Trim(Request.Form("Text4"))
            Tel.Value = Trim(Request.Form("Text5"))
            Email.Value = Trim(Request.Form("Text6"))
            Explanation.Value = Trim(Request.Form("TEXTAREA1"))
        Else
            Dim dt1 As New DataTable
            garravex = New GARRAVEX_UserConn
            dt1 = clsPub.getUser(garravex.U_GetSqlDBconn, garravex.UserUID, garravex.UserPsw, 0, usrn)
            ' Only the first returned row is used; with no rows, the inputs keep their default
            ' values.
            If dt1.Rows.Count > 0 Then
                GroupRegName.Value = dt1.Rows(0)("name")
                ' IIf maps DBNull columns to empty strings so the inputs never receive a database
                ' null.
                GroupCName.Value = IIf(IsDBNull(dt1.Rows(0)("Cname")), "", dt1.Rows(0)("Cname"))
                Address.Value = IIf(IsDBNull(dt1.Rows(0)("Address")), "", dt1.Rows(0)("Address"))
                Zip.Value = IIf(IsDBNull(dt1.Rows(0)("Zip")), "", dt1.Rows(0)("Zip"))
                Tel.Value = IIf(IsDBNull(dt1.Rows(0)("Tel")), "", dt1.Rows(0)("Tel"))
                Explanation.Value = IIf(IsDBNull(dt1.Rows(0)("Description")), "", dt1.Rows(0)("Description"))
                Email.Value = IIf(IsDBNull(dt1.Rows(0)("Email")), "", dt1.Rows(0)("Email"))
            End If
        End If

    End Sub

End Class
