' Page code-behind that returns a user list as a DataTable and sets up the UserGTree1 control on
' load. GetUserList copies the current UserConn's UserUID and UserPsw into a Cls_GetUsers request
' with Mode 1, then runs GetUsers on a SQL connection taken from that same UserConn object.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Control_UserTree_Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page的Init
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init


    End Sub

    ''' <summary>
    ''' Page的InitComplete
    ''' </summary>
    Protected Sub Page_InitComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.InitComplete

    End Sub

    ''' <summary>
    ''' GetUserList: 取得User列表 (帳號等級分組)
    ''' </summary>
    ''' <returns>帳號列表</returns>
    Public Function GetUserList() As DataTable
        Dim vUserConn As New GARRAVEX.UserConn.UserConn
        Dim vCls_GetUsers As New ZaltaTro.ClTo_G.Cls_GetUsers
        With vCls_GetUsers
            .OperationUid = vUserConn.UserUID
            .Password = vUserConn.UserPsw
            .Mode = 1
            ' The connection is fetched outside Try, so if GetSqlDBconn throws there is nothing
            ' for Finally to close.
            Dim vConn As SqlClient.SqlConnection = vUserConn.GetSqlDBconn
            Try
                GetUserList = .GetUsers(vConn)
            Finally
                ' Closed after GetUsers returns or throws.
                vConn.Close()
            End Try
        End With
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This is set on every load, postbacks included, because Page_Load has no IsPostBack
        ' check.
        UserGTree1._OneSelect = False
    End Sub

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit

    End Sub
End Class
