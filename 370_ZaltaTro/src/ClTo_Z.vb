' Sends Temp to a call named ztcby and reads two output values back into the read-only ZTC and FLH
' properties. The parameters are added to the inherited cmmdata between cmmStar and cmmEnd.
Option Strict Off
Option Explicit On
Public Module ClTo_Z
Public Class Cls_ZTCby : Inherits ClsAcNex
    Private m_sTemp As String
    Private m_sZTC As String
    Private m_sFLH As String
    Public Property Temp As String
        Get
            Temp = m_sTemp
        End Get
        Set(ByVal value As String)
            m_sTemp = value
        End Set
    End Property
    Public ReadOnly Property ZTC As String
        Get
            ZTC = m_sZTC
        End Get
    End Property
    Public ReadOnly Property FLH As String
        Get
            FLH = m_sFLH
        End Get
    End Property
    Public Function ZTCby(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Dim Ret As Integer
        cmmStar( cnndata, "ztcby")
        With cmmdata.Parameters
            .Add("@Temp", SqlDbType.VarChar).Value = m_sTemp
            ' Output VarChar parameters need an explicit size; 100 and 50 cap what ZTC and FLH can
            ' receive.
            .Add("@ZTC", SqlDbType.VarChar, 100).Direction = ParameterDirection.Output
            .Add("@FLH", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
            cmmEnd( Ret, 1, 0)
            ' The outputs are copied only when Ret is nonzero. On zero, ZTC and FLH keep whatever
            ' values they had before.
            If (Ret <> 0) Then
                m_sZTC = .Item("@ZTC").Value
                m_sFLH = .Item("@FLH").Value
            End If
        End With
        ZTCby = Ret
    End Function
End Class
End Module
