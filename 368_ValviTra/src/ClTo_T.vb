' Wraps one stored procedure: TransDataBase sends DatabaseName as @DatabaseName and returns the
' Integer that cmmEnd leaves in its return variable.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient
Public Module ClTo_T


    Public Class Cls_TransDatabase
        Inherits ClsAcNew

        Private m_sDatabaseName As String
        Public Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
            Set(ByVal value As String)
                m_sDatabaseName = value
            End Set
        End Property

        Public Function TransDataBase(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            ' The procedure run is TransDataFrom3Hmis, a name matching neither the class nor the
            ' method.
            cmmStar(cnndata, "TransDataFrom3Hmis")
            cmmdata.Parameters.Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
            cmmEnd(TransDataBase, 1, 0)
        End Function
    End Class

End Module
