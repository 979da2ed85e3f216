Public Module ClassTo_I
    ''' <summary>
    ''' Wraps "isusername": slot 0 is the password, slot 1 the user name; the procedure returns
    ''' the user's number in the output @UserID.
    ''' </summary>
    Public Class Cls_IsUserName
        Inherits AToMod.ClsTo_Zot
        Public Sub New()
            MyBase.New()
            ProName = "isusername"
            ReDim m_vObj(1)
        End Sub
        Public Function IsUserName(ByRef SV As String, ByRef DB As String, Optional ByVal cnn As System.Data.SqlClient _
            .SqlConnection = Nothing) As Integer
            Dim dt As DataTable = cmmEnd(SV, DB, cnn, 1)
            If Not (dt Is Nothing) Then Return CInt(dt.Rows(0).Item("@UserID"))
        End Function
        Public Function IsUserName(ByRef cnn As System.Data.SqlClient.SqlConnection) As Integer
            Dim dt As DataTable = cmmEnd(Nothing, Nothing, cnn, 1)
            If Not (dt Is Nothing) Then Return CInt(dt.Rows(0).Item("@UserID"))
        End Function
        Public Property Password() As String
            Get
                Return m_vObj(0)
            End Get
            Set(ByVal Value As String)
                m_vObj(0) = Value
            End Set
        End Property
        Public Property UserName() As String
            Get
                Return m_vObj(1)
            End Get
            Set(ByVal Value As String)
                m_vObj(1) = Value
            End Set
        End Property
    End Class
End Module
