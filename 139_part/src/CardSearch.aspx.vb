Imports Ajax
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class BankCard_CardSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Serves a card search page. Each load disables caching and registers the page for Ajax, so
    ''' client script can call DelFile to delete a catalog entry by id. Page_Load first handles a
    ''' quit request by clearing the session and expiring the CardLogin cookie. On a first load it
    ''' then checks login through UserConn.Get_UID, tries an automatic re-login from the
    ''' DES-decrypted cookie values, and redirects to CardLogin.aspx if that fails. Finally it fills
    ''' the search key and result frame from a saved referrer key or the query string.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        Ajax.Utility.RegisterTypeForAjax(GetType(BankCard_CardSearch))
    End Sub


    'Session必须放弃新进程执行
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Sub DelFile(ByVal Cid As Long)
        ' The ReadWrite attribute gives this Ajax call access to the session.
        Dim MyEdit As New GARRAVEX.DbFun.DrEdit
        MyEdit.DrDelCatalog(Cid)
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPageNoCache()
        If Request.QueryString("Quit") <> "" AndAlso Request.QueryString("Quit").ToLower = "true" Then
            Session.RemoveAll()
            ' If the cookie is missing, ck is Nothing and the exception is swallowed, so the quit
            ' still completes.
            Try
                Dim ck As HttpCookie = Request.Cookies("CardLogin")
                ck.Expires = Now
                Response.AppendCookie(ck)
            Catch ex As Exception

            End Try

            Response.Write("<script>window.close();</script>")
            ' Ending the response here stops every step below from running for a quit request.
            Response.End()
        End If
        ' Postbacks skip the login check and the query-string handling.
        If Page.IsPostBack Then Exit Sub

        Dim MyGARRAVEX As New GARRAVEX.UserConn.UserConn
        Dim UID As Int32  '确定用户是否已登录
        UID = 0
        Try
            ' A failed lookup leaves UID at 0, which counts as not logged in.
            UID = MyGARRAVEX.Get_UID()
        Catch ex As Exception

        End Try
        If UID = 0 Then  '未登录，则尝试自动再登录
            If Request.Cookies("CardLogin") IsNot Nothing Then
                MyGARRAVEX.SerDBName = ASClass.DbConn.DbName '服务器、数据库和角色取自SysInitVal.ini，不在cookie中
                MyGARRAVEX.SerRoleName = ASClass.DbConn.RoleName
                MyGARRAVEX.SerRolePsw = ASClass.DbConn.RolePsw
                MyGARRAVEX.SerSVName = ASClass.DbConn.SvName
                MyGARRAVEX.UserName = DES.DecryptDES(Request.Cookies("CardLogin")("UserName"), "CardLogin")
                MyGARRAVEX.UserPsw = DES.DecryptDES(Request.Cookies("CardLogin")("UserPsw"), "CardLogin") '口令的MD5(132、148写入)
                MyGARRAVEX.ReSet(MyGARRAVEX.SerSVName, MyGARRAVEX.SerDBName)
                MyGARRAVEX.curDB = MyGARRAVEX.SerDBName
                MyGARRAVEX.curSV = MyGARRAVEX.SerSVName
            Else
                ' Saves the requested Key so that the block after login can restore it.
                Session("Referrer") = Request("Key")
                Response.Redirect("CardLogin.aspx")
            End If

        End If

        Try
            ' Checks again so a re-login from the cookie that fails still redirects.
            UID = MyGARRAVEX.Get_UID()
        Catch ex As Exception
            UID = 0
        End Try
        If UID = 0 Then
            Response.Redirect("CardLogin.aspx")
        End If


        ' Applies the saved key only on arrival from the login page, then clears it so it is used
        ' once.
        If Request.UrlReferrer IsNot Nothing AndAlso Request.UrlReferrer.ToString().IndexOf("CardLogin.aspx") <> -1 AndAlso Session("Referrer") IsNot Nothing AndAlso Not (Session("Referrer") = String.Empty) Then
            Me.SeachKey.Value = Session("Referrer")
            Me.SeachData.Attributes.Add("src", "CardMessage.aspx?Key=" & Session("Referrer"))
            Session("Referrer") = String.Empty
        End If


        ' Runs after the referrer block, so a Key in the query string overrides a restored one.
        If Request.QueryString("Key") IsNot Nothing AndAlso (Request.QueryString("Key").ToString() <> String.Empty) Then
            Me.SeachKey.Value = Request.QueryString("Key").ToString()
            Me.SeachData.Attributes.Add("src", "CardMessage.aspx?Key=" & System.Web.HttpUtility.UrlEncode(Request.QueryString("Key").ToString()))
        End If
        If Request.QueryString("CID") <> "" Then
            ' The encoding keeps CID from breaking out of the single-quoted script literal that
            ' loads the second frame.
            Me.Java.Text = "<script>window.frames[1].window.location='CardExt.aspx?CID=" & System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("CID")) & "';</script>"
        End If
        If Request.QueryString("Type") IsNot Nothing AndAlso Request.QueryString("Type").ToString() = "Mes" Then
            Me.SearchTable.Style.Add("display", "None")
        End If
    End Sub
End Class
