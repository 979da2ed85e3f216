' Wraps one database call named WriteFile. Callers set CID, TableName, Sequence and Batch first,
' because WriteFile reads the fields directly. WriteFile passes the connection and that name to
' the inherited cmmStar, adds three parameters to cmmdata, and returns the value cmmEnd leaves in
' Ret.
Option Strict Off
Option Explicit On
Public Module ClTo_W
Public Class Cls_WriteFile : Inherits ClsAcNew
    Private m_iCID As Long
    Private m_sTableName As String
    Private m_sSequence As Short
    Private m_iBatch As Short

    Public Property CID As Long
        Get
            CID = m_iCID
        End Get
        Set(ByVal value As Long)
            m_iCID = value
        End Set
    End Property
    Public Property TableName As String
        Get
            TableName = m_sTableName
        End Get
        Set(ByVal value As String)
            m_sTableName = value
        End Set
    End Property
    Public Property Sequence As Short
        Get
            Sequence = m_sSequence
        End Get
        Set(ByVal value As Short)
            m_sSequence = value
        End Set
    End Property
    Public Property Batch As Short
        Get
            Batch = m_iBatch
        End Get
        Set(ByVal value As Short)
            m_iBatch = value
        End Set
    End Property
    Public Function WriteFile(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Dim Ret As Integer
        cmmStar( cnndata, "WriteFile")
        ' A zero Sequence sends TableName unchanged. Any other value is appended after a comma, so
        ' "Doc" with Sequence 3 becomes "Doc,3". The + joins strings because Option Strict is off.
        cmmdata.Parameters.Add("@TableName", SqlDbType.VarChar).Value = m_sTableName + IIf(m_sSequence = 0, "", "," & m_sSequence)
        ' The Long CID goes out as BigInt and the Short Batch as SmallInt, so the declared types
        ' match the field widths.
        cmmdata.Parameters.Add("@ID", SqlDbType.BigInt).Value = m_iCID
        cmmdata.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
        cmmEnd( Ret, 1, 0)
        WriteFile = Ret
    End Function
End Class
End Module
