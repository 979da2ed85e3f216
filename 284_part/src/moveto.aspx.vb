Imports Ajax
Imports System.Data.SqlClient
Imports GARRAVEXLibrary
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Profile
Imports ZaltaTro.ClTo_M

''' <summary>
''' Lets a user move one catalog under another, inside a dialog window. The catalog being moved
''' comes from the query string CID. The target comes from the hidden CID field, which the tree view
''' fills in when a node is clicked. The click also fetches the node's path through the Ajax method
''' GetPath. On submit the page runs the move, drops the current user's cached tree and writes
''' script that refreshes the opener and closes the dialog.
''' </summary>
Public Class Moveto
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set on every load by GetCIDpath, so it always reflects the query-string catalog.
    ''' </summary>
    Public path As String
#Region " Web Form 设计器生成的代码 "

    Protected WithEvents CID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents searchPath As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MisTreeView1 As Control_MisTree_MisTreeView
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

#Region " 快捷属性 "
    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Called from the browser when a tree node is clicked, returning the path shown in searchPath.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> Public Function GetPath(ByVal Id As Integer) As String
        Dim garravex As New GARRAVEXLibrary.GARRAVEX_Public
        GetPath = garravex.P_GetPath(Id)
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Buffer = True
        ' An expiry in the past plus the no-cache headers makes the dialog reload instead of
        ' showing a stale tree.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        ' Must run before the tree script calls GetPath on the client.
        Utility.RegisterTypeForAjax(GetType(moveto))
        GetCIDpath()
        '设置目录树
        MisTreeView1.JavaScript = "document.all('CID').value=el.id;pulldown(pdT);document.all('searchPath').value= Getpath(el.id);"
        MisTreeView1.TopId = 0
        MisTreeView1.DefaultClick = 0
    End Sub

    Public Sub GetCIDpath()
        Dim garravex As New GARRAVEXLibrary.GARRAVEX_Public
        '得到要移动目录的路径
        path = garravex.P_GetPath(Request.QueryString("CID"))
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim srcMOVE As New ZaltaTro.ClTo_M.Cls_MoveCatalog
        Dim cc As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlClient.SqlConnection

        conn = cc.U_GetSqlDBconn()
        Try
        srcMOVE.OperationUid = cc.UserUID
        srcMOVE.Password = cc.UserPsw
        srcMOVE.FromServerName = cc.SerSVName
        srcMOVE.FromDatabaseName = cc.SerDBName
        srcMOVE.FromCID = CInt(Request.QueryString("CID"))
        srcMOVE.ToCID = CInt(Request.Form("CID"))
        srcMOVE.State = 9
        srcMOVE.MoveCatalog(conn)

        ' Removing this user's cached tree forces a rebuild that shows the moved catalog in its
        ' new place.
        If Not Cache(ClsPub.curUID & "'s TreeView") Is Nothing Then
            Cache.Remove(ClsPub.curUID & "'s TreeView")
        End If
        Finally
            ' Runs even when the move throws, but then the closing script below is never written.
            conn.Close()
        End Try
        ' window.close sits outside the try, so the dialog still closes if the opener calls fail.
        Response.Write("<script>try{")
        Response.Write("window.dialogArguments.document.forms[0].submit();")
        Response.Write("window.dialogArguments.top.left.frames[0].subHide(" & srcMOVE.FromCID & "," & "'" & ClsPub.SV & "'" & "," & "'" & ClsPub.DB & "'" & ")}catch(e){}")
        Response.Write("window.close();</script>")
    End Sub
End Class
