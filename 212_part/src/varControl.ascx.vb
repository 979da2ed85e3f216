' On load, fetches a one-letter edition code from GetSS, turns it into an edition name and writes
' that name into Label1.
#Region "Imports"
Imports System.Web
Imports System.Data.SqlClient
Imports GARRAVEX.System
Imports GARRAVEX.UserConn
#End Region


Public Class Web_Control_VarControl
    Inherits System.Web.UI.UserControl

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            ' The cast fails at run time if the request's profile is not the default profile type.
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Sets the current database and service names from ASClass.DbConn on a new UserConn.
        Dim getSysParam As New GARRAVEX.UserConn.UserConn
        getSysParam.curDB = ASClass.DbConn.DbName  '取当前数据库
        getSysParam.curSV = ASClass.DbConn.SvName  '取服务名称

        Dim objFqy As New GARRAVEX.System.GetSS
        Dim vsNumType As String
        Dim vsNum As String

        vsNumType = objFqy.GetVsNumType()
        ' Codes E, S, P and G each map to their own edition name, and any other code falls through
        ' to the learning edition.
        If vsNumType = "E" Then
            vsNum = "mireMexWEB 400 企业版"
        ElseIf vsNumType = "S" Then
            vsNum = "mireMexWEB 400 标准版"
        ElseIf vsNumType = "P" Then
            vsNum = "mireMexWEB 400 单用户版"
        ElseIf vsNumType = "G" Then
            vsNum = "mireMexWEB 400 工作组版"
        Else
            vsNum = "mireMexWEB 400 学习版"
        End If

        Label1.Text = vsNum
    End Sub
End Class
