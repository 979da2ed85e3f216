' Holds seven independent wrappers, each naming a command after its own method. In each one, the
' properties store inputs in private fields. The method opens the command with cmmStar, adds one
' parameter per field to the inherited cmmdata, and passes its return variable to cmmEnd.
' ReadFileContent and RemoveCatalog return a DataTable; the other five return an Integer. ReTier
' and RemoveCatalog add no parameters at all. The numbers given to cmmEnd vary between classes
' (1,0,999; 1,0; 1,2; 1,1), so a change to one wrapper keeps its own set unchanged.
Option Strict Off
Option Explicit On
Imports System.Web,System.Data,System.Data.SqlClient
Public Module ClTo_R

Public Class Cls_ReadFileContent : Inherits ClsAcNec

    '--------------------------------------------------------------------------
    '函数：ReadFileContent(cnndata)
    '内容：读某张表的某个字段
    '--------------------------------------------------------------------------
    Private m_sTableName As String
    ''' <summary>
    ''' The table name is passed as a varchar parameter value, not spliced into command text, so the
    ''' command itself decides how to use it.
    ''' </summary>
    Public Property TableName() As String
        Get
            TableName = m_sTableName
        End Get
        Set(ByVal Value As String)
            m_sTableName = Value
        End Set
    End Property
    ''' <summary>
    ''' ID is Int64 and sent as BigInt.
    ''' </summary>
    Private m_iID As Int64
    Public Property ID() As Int64
        Get
            ID = m_iID
        End Get
        Set(ByVal Value As Int64)
            m_iID = Value
        End Set
    End Property
    ''' <summary>
    ''' StartOK is Int16 but sent as TinyInt, so only 0 to 255 can be passed.
    ''' </summary>
    Private m_iStartOK As Int16
    Public Property StartOK() As Int16
        Get
            StartOK = m_iStartOK
        End Get
        Set(ByVal Value As Int16)
            m_iStartOK = Value
        End Set
    End Property
    ''' <summary>
    ''' offset and length are Int32 values sent as SQL Int. Together with ID and TableName they are
    ''' the only inputs ReadFileContent sends.
    ''' </summary>
    Private m_ioffset As Int32
    Public Property offset() As Int32
        Get
            offset = m_ioffset
        End Get
        Set(ByVal Value As Int32)
            m_ioffset = Value
        End Set
    End Property
    Private m_ilength As Int32
    Public Property length() As Int32
        Get
            length = m_ilength
        End Get
        Set(ByVal Value As Int32)
            m_ilength = Value
        End Set
    End Property

    ''' <summary>
    ''' The five fields are added in declaration order, and the resulting DataTable comes back
    ''' through the return variable given to cmmEnd.
    ''' </summary>
    Public Function ReadFileContent(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "ReadFileContent")
        With cmmdata.Parameters
            .Add("@TableName", SqlDbType.VarChar).Value = m_sTableName
            .Add("@ID", SqlDbType.BigInt).Value = m_iID
            .Add("@StartOK", SqlDbType.TinyInt).Value = m_iStartOK
            .Add("@offset", SqlDbType.Int).Value = m_ioffset
            .Add("@length", SqlDbType.Int).Value = m_ilength
        End With
        Call cmmEnd(ReadFileContent, 1, 0, 999)
    End Function

End Class

'----------1、触发器相关------------
'重新描述数据库
Public Class Cls_ReDescribeDataBase : Inherits ClsAcNew

    Private m_sServerName As String
    Public Property ServerName() As String
        Get
            ServerName = m_sServerName
        End Get
        Set(ByVal Value As String)
            m_sServerName = Value
        End Set
    End Property
    Private m_sDatabaseName As String
    Public Property DatabaseName() As String
        Get
            DatabaseName = m_sDatabaseName
        End Get
        Set(ByVal Value As String)
            m_sDatabaseName = Value
        End Set
    End Property
    Private m_sDecription As String
    Public Property Decription() As String
        Get
            Decription = m_sDecription
        End Get
        Set(ByVal Value As String)
            m_sDecription = Value
        End Set
    End Property

    ''' <summary>
    ''' This returns an Integer rather than a DataTable; the value arrives through the return
    ''' variable passed to cmmEnd.
    ''' </summary>
    Public Function ReDescribeDataBase(ByRef cnndata As SqlClient.SqlConnection) As Integer
        '重描述数据库
        Call cmmStar(cnndata, "ReDescribeDataBase")
        With cmmdata.Parameters
            .Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
            .Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
            ' The Decription property is sent under the parameter name @Description, so the two
            ' spellings differ.
            .Add("@Description", SqlDbType.VarChar).Value = m_sDecription
        End With
        ' Unlike the other wrappers in this document, this call passes 1 and 2 to cmmEnd.
        Call cmmEnd(ReDescribeDataBase, 1, 2)
    End Function

End Class
'重新描述服务器
Public Class Cls_ReDescribeServer : Inherits ClsAcNew

    Private m_sName As String
    Public Property Name() As String
        Get
            Name = m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
        End Set
    End Property
    Private m_sDecription As String
    Public Property Decription() As String
        Get
            Decription = m_sDecription
        End Get
        Set(ByVal Value As String)
            m_sDecription = Value
        End Set
    End Property

    Public Function ReDescribeServer(ByRef cnndata As SqlClient.SqlConnection) As Integer
        '重新描述连接
        Call cmmStar(cnndata, "ReDescribeServer")
        With cmmdata.Parameters
            .Add("@Name", SqlDbType.VarChar).Value = m_sName
            .Add("@Description", SqlDbType.VarChar).Value = m_sDecription
        End With
        ' This call passes 1 and 1 to cmmEnd, which no other wrapper here uses.
        Call cmmEnd(ReDescribeServer, 1, 1)
    End Function

End Class
'-----------刷新并改写其余方面-------------'
Public Class Cls_RefreshOtherField : Inherits ClsAcNec

    '-----------------------------------------------------
    '函数名：RefreshOtherField
    '功  能：刷新并改写费用
    'Parameters:
    'input: ServerName,DatabaseName,CID
    Private m_sFromServerName As String
    Public Property FromServerName() As String
        Get
            FromServerName = m_sFromServerName
        End Get
        Set(ByVal Value As String)
            m_sFromServerName = Value
        End Set
    End Property
    Private m_sFromDatabaseName As String
    Public Property FromDatabaseName() As String
        Get
            FromDatabaseName = m_sFromDatabaseName
        End Get
        Set(ByVal Value As String)
            m_sFromDatabaseName = Value
        End Set
    End Property
    ''' <summary>
    ''' FromCID is an Integer, the same width as Int32, so it matches the SQL Int parameter.
    ''' </summary>
    Private m_iFromCID As Integer
    Public Property FromCID() As Integer
        Get
            FromCID = m_iFromCID
        End Get
        Set(ByVal Value As Integer)
            m_iFromCID = Value
        End Set
    End Property

    Public Function RefreshOtherField(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "RefreshOtherField")
        With cmmdata.Parameters
            .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
            .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
            .Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
        End With
        Call cmmEnd(RefreshOtherField, 1, 0)
    End Function

End Class
'排重和设币的限制值
Public Class Cls_ReTier : Inherits ClsAcNew

    ''' <summary>
    ''' No parameters are added between cmmStar and cmmEnd, so the instance holds no state that
    ''' affects the call; the Integer comes back through the return variable.
    ''' </summary>
    Public Function ReTier(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "ReTier")
        Call cmmEnd(ReTier, 1, 0)
    End Function

End Class

Public Class Cls_RemoveCatalog : Inherits ClsAcNec

    ''' <summary>
    ''' This adds no parameters either. The returned DataTable is whatever cmmEnd assigns to the
    ''' return variable, and stays Nothing if it assigns none.
    ''' </summary>
    Public Function RemoveCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "RemoveCatalog")
        Call cmmEnd(RemoveCatalog, 1, 0, 999)
    End Function

End Class

'修改内容
Public Class Cls_ReFieldValue : Inherits ClsAcNew
    Private m_iID As Int64
    Public Property ID() As Int64
        Get
            ID = m_iID
        End Get
        Set(ByVal Value As Int64)
            m_iID = Value
        End Set
    End Property
    ''' <summary>
    ''' The column to change is named by FieldName and sent as data in a varchar parameter, not as
    ''' part of any command text.
    ''' </summary>
    Private m_sFieldName As String
    Public Property FieldName() As String
        Get
            FieldName = m_sFieldName
        End Get
        Set(ByVal Value As String)
            m_sFieldName = Value
        End Set
    End Property
    Private m_sFieldValue As String
    Public Property FieldValue() As String
        Get
            FieldValue = m_sFieldValue
        End Get
        Set(ByVal Value As String)
            m_sFieldValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Three parameters are added, the ID as BigInt and the name and value as varchar. The Integer
    ''' result comes back through the return variable passed to cmmEnd with 1 and 0.
    ''' </summary>
    Public Function ReFieldValue(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "ReFieldValue")
        With cmmdata.Parameters
            .Add("@ID", SqlDbType.BigInt).Value = m_iID
            .Add("@FieldName", SqlDbType.VarChar).Value = m_sFieldName
            .Add("@FieldValue", SqlDbType.VarChar).Value = m_sFieldValue
        End With
        Call cmmEnd(ReFieldValue, 1, 0)
    End Function

End Class

End Module
