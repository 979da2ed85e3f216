' Passes ArchiveNO as the single VarChar parameter of a database call named YiwenYiJuan. The call
' is started through the inherited cmmStar and finished by cmmEnd, and the integer left in Ret is
' returned unchanged.
Option Strict Off
Option Explicit On
Public Module ClTo_Y
Public Class Cls_YiwenYiJuan : Inherits ClsAcNec
    Private m_sArchiveNO As String

    Public Property ArchiveNO As String
        Get
            ArchiveNO = m_sArchiveNO
        End Get
        Set(ByVal value As String)
            m_sArchiveNO = value
        End Set
    End Property
    Public Function YiwenYiJuan(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Dim Ret As Integer
        cmmStar( cnndata, "YiwenYiJuan")
        cmmdata.Parameters.Add("@ArchiveNO", SqlDbType.VarChar).Value = m_sArchiveNO
        cmmEnd( Ret, 1, 0)
        YiwenYiJuan = Ret
    End Function
End Class
End Module
