Public Module ClTo_E
#Region "清除(贰字玖)"
#Region "EatCatalog"
    ''' <summary>
    ''' Holds one recycle-bin ID and sends it as the only parameter. An Integer field starts at 0,
    ''' so a property never set still sends 0.
    ''' </summary>
    Public Class Cls_EatCatalog : Inherits ClsAcNew
        Private m_iRecycleBinID As Integer
        Public Property RecycleBinID() As Integer
            Get
                Return m_iRecycleBinID
            End Get
            Set(ByVal Value As Integer)
                m_iRecycleBinID = Value
            End Set
        End Property
        Public Function EatCatalog(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iRs As Integer
            Dim sName As String = "EatCatalog"
            cmmStar(cnndata, sName)
            cmmdata.Parameters.Add("@RecycleBinID", SqlDbType.Int).Value = m_iRecycleBinID
            cmmEnd(iRs, 1, 0)
            Return iRs
        End Function
    End Class
#End Region
#Region "ExecFunc"
    ''' <summary>
    ''' Carries a type string and four string arguments that ExecFunc forwards unchanged. None of
    ''' them is checked or turned into DBNull here.
    ''' </summary>
    Public Class Cls_ExecFunc : Inherits ClsAcNew
        Private m_sXType As String
        Private m_sPara1 As String
        Private m_sPara2 As String
        Private m_sPara3 As String
        Private m_sPara4 As String
        Public Property XType() As String
            Get
                Return m_sXType
            End Get
            Set(ByVal Value As String)
                m_sXType = Value
            End Set
        End Property
        Public Property Para1() As String
            Get
                Return m_sPara1
            End Get
            Set(ByVal Value As String)
                m_sPara1 = Value
            End Set
        End Property
        Public Property Para2() As String
            Get
                Return m_sPara2
            End Get
            Set(ByVal Value As String)
                m_sPara2 = Value
            End Set
        End Property
        Public Property Para3() As String
            Get
                Return m_sPara3
            End Get
            Set(ByVal Value As String)
                m_sPara3 = Value
            End Set
        End Property
        Public Property Para4() As String
            Get
                Return m_sPara4
            End Get
            Set(ByVal Value As String)
                m_sPara4 = Value
            End Set
        End Property
        Public Function ExecFunc(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            Dim dta As DataTable
            ' The name given to cmmStar is GetExec, not the method's own name as in the other
            ' classes of these modules.
            Dim sName As String = "GetExec"
            cmmStar(cnndata, sName)
            With cmmdata.Parameters
                .Add("@XType", SqlDbType.VarChar).Value = m_sXType
                .Add("@Para1", SqlDbType.VarChar).Value = m_sPara1
                .Add("@Para2", SqlDbType.VarChar).Value = m_sPara2
                .Add("@Para3", SqlDbType.VarChar).Value = m_sPara3
                .Add("@Para4", SqlDbType.VarChar).Value = m_sPara4
            End With
            cmmEnd(dta, 1, 0)
            Return dta
        End Function
    End Class
#End Region
#End Region
#Region "判断(肆字拾)"
#Region ") ExistsFileContent"
    Public Class Cls_ExistsFileContent : Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function ExistsFileContent(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iRs As Integer
            Dim sName As String = "ExistsFileContent"
            cmmStar(cnndata, sName)
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
            ' @IsExist is declared as output only with no input value, and it is read back only
            ' after cmmEnd has run.
            cmmdata.Parameters.Add("@IsExist", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            cmmEnd(iRs, 1, 0)
            ' A nonzero Integer counts as True here, so a nonzero result is replaced by @IsExist
            ' while a zero result is returned as it is. If cmmEnd gives 1 and @IsExist is 1, 1 is
            ' returned. If cmmEnd gives 0, 0 is returned without reading @IsExist, the same value
            ' as when @IsExist itself is 0.
            If iRs Then
                iRs = cmmdata.Parameters.Item("@IsExist").Value
            End If
            Return iRs
        End Function

    End Class
#End Region
#Region "ExistsFileTemplate"
    Public Class Cls_ExistsFileTemplate : Inherits ClsAcNex
        Private m_sSuffix As String
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        Public Function ExistsFileTemplate(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iRs As Integer
            Dim sName As String = "ExistsFileTemplate"
            cmmStar(cnndata, sName)
            cmmdata.Parameters.Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
            cmmdata.Parameters.Add("@IsExist", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            cmmEnd(iRs, 1, 0)
            ' Same rule as in ExistsFileContent: only a nonzero cmmEnd result is swapped for the
            ' @IsExist output, and zero passes through.
            If iRs Then
                iRs = cmmdata.Parameters.Item("@IsExist").Value
            End If
            Return iRs
        End Function

    End Class

#End Region
#End Region
End Module
