Imports System.Data.SqlClient

Namespace GARRAVEX.KQSystem
''' <summary>
''' A user's attendance settings (SL_KQUserInfo): worker ID, MAC, work type, attendance admin level
''' (CkAdmin 0 none, 1 all groups, 2 the group GP), entry date and annual leave. Written from its
''' callers (017, 085, 097, 121, 135, 138, 154, 251, 271, 319).
''' </summary>
Public Class UserInfo
    Inherits GARRAVEX.UserConn.UserConn
    Public DbUserInfo As New ZaltaTro.ClTo_S.Cls_SL_KQUserInfo

    Public Sub New()
        DbUserInfo.OperationUid = UserUID
        DbUserInfo.Password = UserPsw
    End Sub

    ''' <summary>The settings of user Uid, as stored, in DbUserInfo (for UserInfoAddUpdate).</summary>
    Public Sub New(ByVal Uid As Integer)
        Me.New()
        DbUserInfo.UID = Uid
        Dim dt As DataTable = UserInfoGetUid(Uid)
        If dt.Rows.Count = 0 Then Exit Sub
        Dim dr As DataRow = dt.Rows(0)
        If Not IsDBNull(dr("WorkerID")) Then DbUserInfo.WorkerID = dr("WorkerID")
        If Not IsDBNull(dr("Mac")) Then DbUserInfo.Mac = dr("Mac")
        If Not IsDBNull(dr("CkAdmin")) Then DbUserInfo.CkAdmin = dr("CkAdmin")
        If Not IsDBNull(dr("GP")) Then DbUserInfo.GP = dr("GP")
        If Not IsDBNull(dr("WorkType")) Then DbUserInfo.WorkType = dr("WorkType")
        If Not IsDBNull(dr("RuZhiShiJian")) Then DbUserInfo.RuZhiShiJian = dr("RuZhiShiJian")
        If Not IsDBNull(dr("NianJia")) Then DbUserInfo.NianJia = dr("NianJia")
    End Sub

    ''' <summary>User Uid with his details (CName, SZBM, DRZW) and attendance settings (GName: the group GP's name).</summary>
    Public Function UserInfoGetUid(ByVal Uid As Integer) As DataTable
        DbUserInfo.Operation = "GetUID"
        DbUserInfo.UID = Uid
        Dim cn As SqlConnection = GetSqlDBconn()
        UserInfoGetUid = DbUserInfo.SL_KQUserInfo(cn)
        cn.Close()
    End Function

    ''' <summary>Stores DbUserInfo as the settings of user DbUserInfo.UID (added or replaced).</summary>
    Public Sub UserInfoAddUpdate()
        DbUserInfo.Operation = "AddUpdate"
        Dim cn As SqlConnection = GetSqlDBconn()
        DbUserInfo.SL_KQUserInfo(cn)
        cn.Close()
    End Sub

    ''' <summary>The attendance admin level of user Uid: 0 none, 1 all groups, 2 one group.</summary>
    Public Function GetCkAdminNo(ByVal Uid As Integer) As Integer
        Dim dt As DataTable = UserInfoGetUid(Uid)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("CkAdmin")) Then Return 0
        Return CInt(dt.Rows(0)("CkAdmin"))
    End Function

    ''' <summary>Whether the current user manages the attendance of Uid (0: of everyone).</summary>
    Public Function HasQuanXian_Uid(ByVal Uid As Integer) As Boolean
        If IsAdmin() Then Return True
        Dim dt As DataTable = UserInfoGetUid(UserUID)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("CkAdmin")) Then Return False
        If CInt(dt.Rows(0)("CkAdmin")) = 1 Then Return True
        If CInt(dt.Rows(0)("CkAdmin")) <> 2 OrElse Uid = 0 Then Return False
        Dim gp As Integer = CInt(dt.Rows(0)("GP"))
        If Uid = gp Then Return True
        Dim members As New ZaltaTro.ClTo_G.Cls_GetGroupMembers
        members.OperationUid = UserUID
        members.Password = UserPsw
        members.GroupUid = gp
        Dim cn As SqlConnection = GetSqlDBconn()
        Dim tb As DataTable = members.GetGroupMembers(cn)
        cn.Close()
        Return tb.Select("Uid = " & Uid).Length > 0
    End Function
End Class
End Namespace
