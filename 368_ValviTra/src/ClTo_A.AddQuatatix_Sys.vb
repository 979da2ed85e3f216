Partial Public Module ClTo_A
    ''' <summary>
    ''' Stores one name/value setting through AddQuatatix_Sys. Both parts go out as VarChar text, so the
    ''' caller must turn any number into a string first.
    ''' </summary>
    Public Class Cls_AddQuatatix_Sys : Inherits ClToMod.ClsAcNew
        'AddQuatatix_Sys
        Private m_sInfoName As String
        Private m_sInfoValue As String
        Public Property InfoName() As String
            Get
                Return m_sInfoName
            End Get
            Set(ByVal myv As String)
                m_sInfoName = myv
            End Set
        End Property
        Public Property InfoValue() As String
            Get
                Return m_sInfoValue
            End Get
            Set(ByVal myv As String)
                m_sInfoValue = myv
            End Set
        End Property
        Public Function AddQuatatix_Sys(ByRef cnndata As Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "AddQuatatix_Sys")
            With cmmdata.Parameters
                .Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName
                .Add("@InfoValue", SqlDbType.VarChar).Value = m_sInfoValue
            End With
            ' The result is left to cmmEnd.
            cmmEnd(AddQuatatix_Sys, 1, 1)
        End Function

    End Class
End Module
