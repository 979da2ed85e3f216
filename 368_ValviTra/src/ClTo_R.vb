' Seven small classes, each wrapping the stored procedure of the same name as its method, such as
' ReadFileContent or ReTier. Each call runs in one order: set the properties, then call the method
' with a connection; it runs cmmStar with the procedure name, adds each property as a typed
' parameter on cmmdata, and passes its own return variable to cmmEnd, which yields the result.
' ReadFileContent and RemoveCatalog return a DataTable and the others an Integer.
' Cls_RemoveCatalog and Cls_ReTier send no parameters at all. The classes derive from either
' ClsAcNec or ClsAcNew.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient

Public Module ClTo_R
    Public Class Cls_ReadFileContent
        Inherits ClsAcNec

        Private m_sTableName As String
        Public Property TableName() As String
            Get
                TableName = m_sTableName
            End Get
            Set(ByVal value As String)
                m_sTableName = value
            End Set
        End Property


        Private m_iID As Long
        Public Property ID() As Long
            Get
                ID = m_iID
            End Get
            Set(ByVal value As Long)
                m_iID = value
            End Set
        End Property


        ''' <summary>
        ''' Held as a Short but sent as TinyInt, so the value has to lie in 0 to 255, the TinyInt
        ''' range.
        ''' </summary>
        Private m_iStartOK As Short
        Public Property StartOK() As Short
            Get
                StartOK = m_iStartOK
            End Get
            Set(ByVal value As Short)
                m_iStartOK = value
            End Set
        End Property

        ''' <summary>
        ''' offset and length go out as Int parameters beside the table name and ID; this class
        ''' passes them through unchanged and checks no range of its own.
        ''' </summary>
        Private m_ioffset As Integer
        Public Property offset() As Integer
            Get
                offset = m_ioffset
            End Get
            Set(ByVal value As Integer)
                m_ioffset = value
            End Set
        End Property


        Private m_ilength As Integer
        Public Property length() As Integer
            Get
                length = m_ilength
            End Get
            Set(ByVal value As Integer)
                m_ilength = value
            End Set
        End Property


        ''' <summary>
        ''' Five parameters are always added in this fixed set; the DataTable comes entirely from
        ''' cmmEnd, which receives the function's return variable.
        ''' </summary>
        Public Function ReadFileContent(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "ReadFileContent")
            With cmmdata.Parameters
                .Add("@TableName", SqlDbType.VarChar).Value = m_sTableName
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@StartOK", SqlDbType.TinyInt).Value = m_iStartOK
                .Add("@offset", SqlDbType.Int).Value = m_ioffset
                .Add("@length", SqlDbType.Int).Value = m_ilength
            End With
            cmmEnd(ReadFileContent, 1, 0)
        End Function
    End Class
    Public Class Cls_ReDescribeDataBase
        Inherits ClsAcNew

        Private m_sServerName As String
        Public Property ServerName() As String
            Get
                ServerName = m_sServerName
            End Get
            Set(ByVal value As String)
                m_sServerName = value
            End Set
        End Property

        Private m_sDatabaseName As String
        Public Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
            Set(ByVal value As String)
                m_sDatabaseName = value
            End Set
        End Property

        Private m_sDecription As String
        Public Property Decription() As String
            Get
                Decription = m_sDecription
            End Get
            Set(ByVal value As String)
                m_sDecription = value
            End Set
        End Property

        ''' <summary>
        ''' Sends server name, database name and description; the last argument to cmmEnd is 2 here,
        ''' while ReDescribeServer passes 1 and the other calls in this file pass 0.
        ''' </summary>
        Public Function ReDescribeDataBase(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "ReDescribeDataBase")
            With cmmdata.Parameters
                .Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
                .Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDecription
            End With
            cmmEnd(ReDescribeDataBase, 1, 2)
        End Function
    End Class

    Public Class Cls_ReDescribeServer
        Inherits ClsAcNew
        Private m_sName As String
        Public Property Name() As String
            Get
                Name = m_sName
            End Get
            Set(ByVal value As String)
                m_sName = value
            End Set
        End Property

        Private m_sDecription As String
        Public Property Decription() As String
            Get
                Decription = m_sDecription
            End Get
            Set(ByVal value As String)
                m_sDecription = value
            End Set
        End Property

        Public Function ReDescribeServer(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "ReDescribeServer")
            With cmmdata.Parameters
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@Description", SqlDbType.VarChar).Value = m_sDecription
            End With
            cmmEnd(ReDescribeServer, 1, 1)
        End Function
    End Class
    Public Class Cls_ReFieldValue
        Inherits ClsAcNew

        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal value As Integer)
                m_iID = value
            End Set
        End Property

        Private m_sFieldName As String
        Public Property FieldName() As String
            Get
                FieldName = m_sFieldName
            End Get
            Set(ByVal value As String)
                m_sFieldName = value
            End Set
        End Property

        Private m_sFieldValue As String
        Public Property FieldValue() As String
            Get
                FieldValue = m_sFieldValue
            End Get
            Set(ByVal value As String)
                m_sFieldValue = value
            End Set
        End Property

        ''' <summary>
        ''' ID goes out as Int while both FieldName and FieldValue travel as VarChar text; neither
        ''' string is checked here, so unset ones are sent as Nothing.
        ''' </summary>
        Public Function ReFieldValue(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "ReFieldValue")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@FieldName", SqlDbType.VarChar).Value = m_sFieldName
                .Add("@FieldValue", SqlDbType.VarChar).Value = m_sFieldValue
            End With
            cmmEnd(ReFieldValue, 1, 0)
        End Function

    End Class

    Public Class Cls_RefreshOtherField
        Inherits ClsAcNec

        Private m_sFromServerName As String
        Public Property FromServerName() As String
            Get
                FromServerName = m_sFromServerName
            End Get
            Set(ByVal value As String)
                m_sFromServerName = value
            End Set
        End Property

        Private m_sFromDatabaseName As String
        Public Property FromDatabaseName() As String
            Get
                FromDatabaseName = m_sFromDatabaseName
            End Get
            Set(ByVal value As String)
                m_sFromDatabaseName = value
            End Set
        End Property

        Private m_iFromCID As Integer
        Public Property FromCID() As Integer
            Get
                FromCID = m_iFromCID
            End Get
            Set(ByVal value As Integer)
                m_iFromCID = value
            End Set
        End Property

        Public Function RefreshOtherField(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "RefreshOtherField")
            With cmmdata.Parameters
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                .Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
            End With
            cmmEnd(RefreshOtherField, 1, 0)
        End Function

    End Class

    Public Class Cls_RemoveCatalog
        Inherits ClsAcNec

        ''' <summary>
        ''' No parameters are added, so the procedure runs on just what cmmStar prepares; the table
        ''' comes back through cmmEnd.
        ''' </summary>
        Public Function RemoveCatalog(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "RemoveCatalog")
            cmmEnd(RemoveCatalog, 1, 0)
        End Function

    End Class

    Public Class Cls_ReTier
        Inherits ClsAcNew

        ''' <summary>
        ''' Like RemoveCatalog it adds no parameters; the Integer result is whatever cmmEnd puts in
        ''' the return variable.
        ''' </summary>
        Public Function ReTier(ByRef cnndata as System.Data.sqlclient.sqlconnection) As Integer
            cmmStar(cnndata, "ReTier")
            cmmEnd(ReTier, 1, 0)
        End Function
    End Class
End Module
