' Sends a Uid, an ID and two Short settings, SlRole and SlMj, through "AddUserRight". It returns
' the Integer that cmmEnd leaves in the return variable.
Partial Public Module ClTo_A
    Public Class Cls_AddUserRight : Inherits ClToMod.ClsAcNew
        Private m_iUid As Integer
        Private m_iID As Integer
        Private m_iSlRole As Short
        Private m_iSlMj As Short
        Public Property Uid() As Integer
            Get
                Return m_iUid
            End Get
            Set(ByVal myv As Integer)
                m_iUid = myv
            End Set
        End Property
        Public Property ID() As Integer
            Get
                Return m_iID
            End Get
            Set(ByVal myv As Integer)
                m_iID = myv
            End Set
        End Property
        Public Property Slrole() As Short
            Get
                Return m_iSlRole
            End Get
            Set(ByVal myv As Short)
                m_iSlRole = myv
            End Set
        End Property
        Public Property SlMj() As Short
            Get
                Return m_iSlMj
            End Get
            Set(ByVal myv As Short)
                m_iSlMj = myv
            End Set
        End Property
        Public Function AddUserRight(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AddUserRight")
            With cmmdata.Parameters
                .Add("@Uid", SqlDbType.Int).Value = m_iUid
                .Add("@ID", SqlDbType.Int).Value = m_iID
                ' SlRole is Short but goes out as Int, which widens with no loss of range. SlMj is
                ' Short but goes out as TinyInt, so only 0 to 255 can be sent for it.
                .Add("@SlRole", SqlDbType.Int).Value = m_iSlRole
                .Add("@SlMj", SqlDbType.TinyInt).Value = m_iSlMj
            End With
            ' No other line assigns the result besides this call, which passes 1 and 0.
            cmmEnd(AddUserRight, 1, 0)
        End Function
    End Class
End Module
