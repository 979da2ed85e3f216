''' <summary>
''' Sends a hand-check temperature to the command named ztcby and reads back two text outputs, which
''' the read-only ZTC and FLH properties expose. Temp must be set before ZTCby runs. ZTC and FLH
''' keep their earlier values, which are Nothing on a new object, unless the call's result is
''' nonzero.
''' </summary>
Public Module ClTo_Z

#Region "Z 开头对象"
    Public Class Cls_ZTCby
        Inherits ClToMod.ClsAcNex
        Private m_sTemp As String   '手检温度
        Private m_sZTC As String
        Private m_sFLH As String
        Public Property Temp() As String
            Get
                Return Me.m_sTemp
            End Get
            Set(ByVal value As String)
                Me.m_sTemp = value
            End Set
        End Property
        Public ReadOnly Property ZTC() As String    '总灰份
            Get
                Return Me.m_sZTC
            End Get
        End Property
        Public ReadOnly Property FLH() As String    '分流号
            Get
                Return Me.m_sFLH
            End Get
        End Property

        Public Function ZTCby(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim cmd As SqlClient.SqlParameterCollection
            cmmStar(cnndata, "ztcby")
            cmd = cmmdata.Parameters
            cmd.Add("@Temp", SqlDbType.VarChar).Value = m_sTemp
            ' Text output parameters need a size, and these lengths of 100 and 50 bound what ZTC
            ' and FLH can receive.
            cmd.Add("@ZTC", SqlDbType.VarChar, 100).Direction = ParameterDirection.Output
            cmd.Add("@FLH", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
            cmmEnd(ZTCby, 1, 0)
            ' The outputs are copied only on a nonzero result, so a zero result leaves ZTC and FLH
            ' as they were.
            If ZTCby Then
                m_sZTC = cmd("@ZTC").Value
                m_sFLH = cmd("@FLH").Value
            End If
            ' This clears only the local reference, and the parameters stay on cmmdata.
            cmd = Nothing
        End Function
    End Class
#End Region

End Module
