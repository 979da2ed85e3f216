''' <summary>
''' Sends a table name, a check ID and a batch number to the database command named WriteFile.
''' Callers set TableName, CID, Sequence and Batch first. WriteFile then adds one parameter from
''' each of TableName, CID and Batch, with Sequence folded into the table name, between the
''' inherited cmmStar and cmmEnd calls.
''' </summary>
Public Module ClTo_W

#Region "写具体数据表"
    Public Class Cls_WriteFile
        Inherits ClToMod.ClsAcNew
        Protected m_iCID As Integer '校验ID
        Private m_sTableName As String  '具体数据表
        ''' <summary>
        ''' Zero means no suffix; any other value, negative included, is added to the table name
        ''' after a comma.
        ''' </summary>
        Private m_sSequence As Short

        Private m_iBatch As Short
        Public Property CID() As Integer
            Get
                Return Me.m_iCID
            End Get
            Set(ByVal vNewValue As Integer)
                Me.m_iCID = vNewValue
            End Set
        End Property
        Public Property TableName() As String
            Get
                Return Me.m_sTableName
            End Get
            Set(ByVal vNewValue As String)
                Me.m_sTableName = vNewValue
            End Set
        End Property
        Public Property Sequence() As Short
            Get
                Return Me.m_sSequence
            End Get
            Set(ByVal vNewValue As Short)
                Me.m_sSequence = vNewValue
            End Set
        End Property
        Public Property Batch() As Short
            Get
                Return Me.m_iBatch
            End Get
            Set(ByVal Value As Short)
                Me.m_iBatch = Value
            End Set
        End Property

        Public Function WriteFile(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "WriteFile")
            ' Example: TableName "Tbl" with Sequence 3 sends "Tbl,3", and with Sequence 0 it sends
            ' just "Tbl", so the sequence has no parameter of its own.
            Me.cmmdata.Parameters.Add("@TableName", SqlDbType.VarChar).Value = _
            Me.m_sTableName + IIf(Me.m_sSequence = 0, "", "," & CStr(CInt(Me.m_sSequence)))

            Me.cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = Me.m_iCID
            ' Batch is a Short, which matches the SmallInt parameter type.
            Me.cmmdata.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = Me.m_iBatch
            ' The function's own return value is passed to cmmEnd, so WriteFile returns whatever
            ' that variable holds afterwards.
            cmmEnd(WriteFile, 1, 0)
        End Function
    End Class
#End Region



End Module
