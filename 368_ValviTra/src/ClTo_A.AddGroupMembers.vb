' Sends two user IDs, GroupUid and MemberUid, through "AddGroupMembers". It returns the Integer
' that cmmEnd places in the return variable.
Partial Public Module ClTo_A

    Public Class Cls_AddGroupMembers : Inherits ClToMod.ClsAcNew

        ' 组织群组所有人
        Private m_iGroupUid As Integer
        ' 组织群组成员
        Private m_iMemberUid As Integer
        Public Property GroupUid() As Integer
            Get
                Return m_iGroupUid
            End Get
            Set(ByVal Value As Integer)
                m_iGroupUid = Value
            End Set
        End Property
        Public Property MemberUid() As Integer
            Get
                Return m_iMemberUid
            End Get
            Set(ByVal Value As Integer)
                m_iMemberUid = Value
            End Set
        End Property
        Public Function AddGroupMembers(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AddGroupMembers")
            With cmmdata.Parameters
                ' Both IDs are Integers but go out as VarChar, so their text is sent: 105 is sent
                ' as "105".
                .Add("@GroupUid", SqlDbType.VarChar).Value = m_iGroupUid
                .Add("@MemberUid", SqlDbType.VarChar).Value = m_iMemberUid
            End With
            cmmEnd(AddGroupMembers, 1, 0)
        End Function
    End Class
End Module
