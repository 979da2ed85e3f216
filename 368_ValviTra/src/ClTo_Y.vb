Public Module ClTo_Y
#Region "Y 开头对象"

#Region "遗漏依据"
    Public Class Cls_YiwenYiJuan
        Inherits ClToMod.ClsAcNec
        Private m_sArchiveNO As String
        Public Property ArchiveNO() As String
            Get
                Return Me.m_sArchiveNO
            End Get
            Set(ByVal vNewValue As String)
                Me.m_sArchiveNO = vNewValue
            End Set
        End Property
        ''' <summary>
        ''' ArchiveNO is the only input, and the call returns whatever cmmEnd sets.
        ''' </summary>
        Public Function YiwenYiJuan(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "YiwenYiJuan")
            ' If ArchiveNO was never set, the parameter value is Nothing; it is added between
            ' cmmStar and cmmEnd, so it is in cmmdata before cmmEnd runs.
            Me.cmmdata.Parameters.Add("@ArchiveNO", SqlDbType.VarChar).Value = Me.m_sArchiveNO
            cmmEnd(YiwenYiJuan, 1, 0)
        End Function
    End Class
#End Region

#End Region

End Module
