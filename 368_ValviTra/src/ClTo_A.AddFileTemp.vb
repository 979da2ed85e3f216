' Sends five values (ID, Size, Suffix, Batch and Temp) through "AddFileTemp". It returns the
' Integer that cmmEnd leaves in the return variable.
Partial Public Module ClTo_A
    Public Class Cls_AddFileTemp : Inherits ClToMod.ClsAcNew
        ''' <summary>
        ''' ID and Size are Long and go out as BigInt, so the full 64-bit range passes without
        ''' narrowing, unlike the Integer sizes in the other file classes.
        ''' </summary>
        Private m_iID As Long
        Private m_iSize As Long
        Private m_sSuffix As String
        ''' <summary>
        ''' Batch is Short and goes out as SmallInt, so the two types match in range.
        ''' </summary>
        Private m_iBatch As Short
        Private m_sTemp As String

        Public Property ID() As Long
            Get
                Return m_iID
            End Get
            Set(ByVal myv As Long)
                m_iID = myv
            End Set
        End Property
        Public Property Size() As Long
            Get
                Return m_iSize
            End Get
            Set(ByVal myv As Long)
                m_iSize = myv
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal myv As String)
                m_sSuffix = myv
            End Set
        End Property
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal myv As Short)
                m_iBatch = myv
            End Set
        End Property
        Public Property Temp() As String
            Get
                Return m_sTemp
            End Get
            Set(ByVal myv As String)
                m_sTemp = myv
            End Set
        End Property
        Public Function AddFileTemp(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AddFileTemp")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@Size", SqlDbType.BigInt).Value = m_iSize
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Temp", SqlDbType.VarChar).Value = m_sTemp
            End With
            ' The return variable is handed to cmmEnd along with 1 and 0, and no other line sets
            ' it.
            cmmEnd(AddFileTemp, 1, 0)
        End Function
    End Class
End Module
