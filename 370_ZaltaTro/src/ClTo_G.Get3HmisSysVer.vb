' Calls the Get3HmisSysVer procedure: Para is sent as @Para and the version comes back through the
' 20-character output @Ver. The method returns the integer CmmEnd leaves in its return variable.
' Ver is copied from @Ver only when that integer is nonzero; otherwise it keeps its earlier value
' or Nothing.
Partial Public Module ClTo_G


    Public Class Cls_Get3HmisSysVer : Inherits ClsAcNew
        '_____________ Method and Property
        '输入
        Private m_sPara As String
        '输出
        Private m_Ver As String

        Property Para() As String
            Get
                Return m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property

        ReadOnly Property Ver() As String
            Get
                Return m_Ver
            End Get
        End Property
        Function Get3HmisSysVer(ByRef cnndata As SqlClient.SqlConnection) As Integer
            CmmStar(cnndata, "Get3HmisSysVer")
            With CmmData.Parameters
                .Add("@Para", SqlDbType.VarChar).Value = m_sPara
                .Add("@Ver", SqlDbType.VarChar, 20).Direction = ParameterDirection.Output
            End With
            CmmEnd(Get3HmisSysVer, 1, 0)
            If Get3HmisSysVer Then m_Ver = CmmData.Parameters("@Ver").Value
        End Function

    End Class

End Module
