' Backs a group-management page with two user trees and Ajax methods that remove or add group
' members. Page_Load registers the page with the Ajax library and wires client-side handlers on
' the trees. Each database helper creates a new UserConn, opens its own connection, sends the
' session user's id and password as operator credentials, runs one operation and closes the
' connection in a Finally block. AddMembers either appends a member or rewrites the sequence
' numbers of every member to insert the new one after a chosen member.
Imports ZaltaTro.PrjBase
Imports System.Data.SqlClient
Imports Ajax

Public Class UserManager_Group
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents UserGTree1 As Control_UserTree_UserGTree
    Protected WithEvents allTree As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents UserGTree2 As Control_UserTree_UserGTree

    Protected WithEvents GroupForm As System.Web.UI.HtmlControls.HtmlForm
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Utility.RegisterTypeForAjax(GetType(UserManager_Group))
        ' The handler names include each tree's ClientID, so the two trees call separate client
        ' functions.
        UserGTree1._Onclick = "SetNowNode_" & UserGTree1.ClientID & "(obj);"
        UserGTree2._Onclick = "SetNowNode_" & UserGTree2.ClientID & "(obj);"
        ' Only the first tree gets a context menu.
        UserGTree1._Oncontextmenu = "SetNowNode_" & UserGTree1.ClientID & "(obj);Newmenu(obj);"
        UserGTree1._FindUser = False
        ' Hides the rows whose Uid is 4096 or -1 from the first tree.
        UserGTree1._RowFilter = "Uid<>4096 and Uid<>-1"
    End Sub

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> Public Sub DelMembers(ByVal pid As Long, ByVal id As Long)
        Dim cls_DelGroupMember As ZaltaTro.ClTo_C.Cls_ClearGroupMembers
        Dim localConnection As SqlConnection
        Dim UserCon As New GARRAVEX.UserConn.UserConn
        localConnection = UserCon.GetSqlDBconn

        cls_DelGroupMember = New ZaltaTro.ClTo_C.Cls_ClearGroupMembers
        ' CInt narrows the Long arguments, so values outside the Integer range throw
        ' OverflowException.
        cls_DelGroupMember.GroupUid = CInt(pid)
        cls_DelGroupMember.MemberUid = CInt(id)
        cls_DelGroupMember.OperationUid = UserCon.UserUID
        cls_DelGroupMember.Password = UserCon.UserPsw
        Try
            ' Finally closes the connection even if the call throws, and the exception still
            ' reaches the Ajax caller.
            cls_DelGroupMember.ClearGroupMembers(localConnection)
        Finally
            localConnection.Close()
        End Try
    End Sub

    Sub AddUser(ByVal pid As Long, ByVal id As Long, ByVal Description As String, ByVal Seq As Integer)
        Dim cls_AddGroupMember As New ZaltaTro.ClTo_A.Cls_AddGroupMembers
        Dim localConnection As SqlConnection
        Dim UserCon As New GARRAVEX.UserConn.UserConn
        localConnection = UserCon.GetSqlDBconn
        cls_AddGroupMember.GroupUid = CInt(pid)
        cls_AddGroupMember.MemberUid = CInt(id)
        cls_AddGroupMember.Description = Description
        cls_AddGroupMember.OperationUid = UserCon.UserUID
        cls_AddGroupMember.Password = UserCon.UserPsw
        cls_AddGroupMember.Seq = Seq
        Try
            cls_AddGroupMember.AddGroupMembers(localConnection)
        Finally
            localConnection.Close()
        End Try
    End Sub

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> Public Sub AddMembers(ByVal pid As Long, ByVal nuid As Long, ByVal id As Long, ByVal Description As String)
        ' The anchor is the group itself, so the new member goes to the end with Seq -1.
        If pid = nuid Then
            '增加到末尾
            AddUser(pid, id, Description, -1)
        Else
            Dim MemberSeqTable As DataTable = GetMemberList(CInt(pid))
            ' Sorting by seq keeps the existing order when the members are renumbered.
            Dim MemberSeqView As DataView = New DataView(MemberSeqTable, "", "seq", DataViewRowState.CurrentRows)
            Dim Seq As Integer = 1
            For Each drv As DataRowView In MemberSeqView
                ' Every existing member is added again with a consecutive Seq and an empty
                ' Description. For example, with members A(1) and B(2) and nuid = A, the result is
                ' A=1, new=2, B=3.
                AddUser(pid, drv("UId"), "", Seq)
                Seq = Seq + 1
                ' If nuid is not a member of the group, the new member is never added.
                If drv("UId") = nuid Then
                    AddUser(pid, id, Description, Seq)
                    Seq = Seq + 1
                End If
            Next
        End If
    End Sub

    Function GetMemberList(ByVal Uid As Integer) As DataTable
        Dim localConnection As SqlConnection
        Dim cls_GetGroupMembers As ZaltaTro.ClTo_G.Cls_GetGroupMembers
        Dim t As DataTable
        Dim UserCon As New GARRAVEX.UserConn.UserConn
        localConnection = UserCon.GetSqlDBconn
        cls_GetGroupMembers = New ZaltaTro.ClTo_G.Cls_GetGroupMembers
        cls_GetGroupMembers.GroupUid = Uid
        cls_GetGroupMembers.OperationUid = UserCon.UserUID
        cls_GetGroupMembers.Password = UserCon.UserPsw
        Try
            t = cls_GetGroupMembers.GetGroupMembers(localConnection)
        Finally
            localConnection.Close()
        End Try
        GetMemberList = t
    End Function
End Class
