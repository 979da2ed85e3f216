Imports System.Data.SqlClient

Namespace GARRAVEX.System

Public Class GetQuatatix_Sys
    Inherits GARRAVEX.UserConn.UserConn
    ''' <summary>
    ''' 获取系统参数
    ''' </summary>
    ''' <returns>参数值</returns>
    Public Function GetSysPara(ByVal SysPara As String) As String
        Dim conn As SqlConnection = Me.GetSqlDBconn
        Dim WZ As New ZaltaTro.ClTo_G.Cls_GetSysPara
        WZ.OperationUid = Me.UserUID()
        WZ.Password = Me.UserPsw()
        WZ.SysPara = SysPara
        Dim strValue As String = WZ.GetSysPara(conn)
        conn.Close()
        Return strValue
    End Function
    Public Function GetSysPara(ByVal Sv As String, ByVal Db As String, ByVal SysPara As String) As String
        Dim conn As SqlConnection = Me.GetSqlDBconn(Sv, Db)
        Dim WZ As New ZaltaTro.ClTo_G.Cls_GetSysPara
        WZ.OperationUid = Me.Get_UID(Sv, Db)
        WZ.Password = Me.UserPsw()
        WZ.SysPara = SysPara
        Dim strValue As String = WZ.GetSysPara(conn)
        conn.Close()
        Return strValue
    End Function
    ''' <summary>
    ''' 更新系统参数
    ''' </summary>
    ''' <param name="SysPara">参数</param>
    ''' <param name="value">参数值</param>
    Public Sub SetSysPara(ByVal SysPara As String, ByVal value As String)
        Dim conn As SqlConnection = Me.GetSqlDBconn
        Dim WZ As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
        WZ.OperationUid = Me.UserUID()
        WZ.Password = Me.UserPsw()
        WZ.InfoName = SysPara
        WZ.InfoValue = value
        WZ.UpdateQuatatix_Sys(conn)
        conn.Close()
    End Sub
End Class
End Namespace
