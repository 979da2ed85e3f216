' Sends ArchiveNO through "ArchiveNoFound" and returns the value of the output parameter @IsFound
' as a Short.
Partial Public Module ClTo_A
    Public Class Cls_ArchiveNoFound : Inherits ClToMod.ClsAcNex
        Private m_sArchiveNo As String
        Public Property ArchiveNO() As String
            Get
                Return m_sArchiveNo
            End Get
            Set(ByVal Value As String)
                m_sArchiveNo = Value
            End Set
        End Property
        Public Function ArchiveNoFound(ByRef cnndata As Data.SqlClient.SqlConnection) As Short
            cmmStar(cnndata, "ArchiveNoFound")
            With cmmdata.Parameters
                .Add("@ArchiveNo", SqlDbType.VarChar).Value = m_sArchiveNo
                .Add("@IsFound", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            End With
            cmmEnd(ArchiveNoFound, 1, 0)
            ' The value cmmEnd put in the return variable is discarded here, because the output
            ' parameter is read after cmmEnd. A DBNull in @IsFound would make the conversion to
            ' Short fail.
            Return cmmdata.Parameters("@IsFound").Value
        End Function
    End Class
End Module
