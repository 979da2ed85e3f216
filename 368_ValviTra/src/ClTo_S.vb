' Wraps further stored procedures in the same pattern as the other ClTo modules: properties hold
' the inputs, and each method calls cmmStar with the procedure name, adds the properties as typed
' parameters on cmmdata and passes its own return variable to cmmEnd. Cls_SaveFile2DB takes a
' different path: it opens the file named by FileName for reading and hands the stream, together
' with m_iCID, m_iOperationUId, Suffix and TableName, to rsToBin instead of using cmmStar.
' SMSsendGet sends a status, SMSsendOK an ID and status, and SMSreceive an ID with phone, subject
' and name text. The classes derive from ClsAcNec, ClsAcNew or ClsAcNex.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO

Public Module ClTo_S
    Public Class Cls_SaveFile2DB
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


        Private m_iBatch As Short
        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal value As Short)
                m_iBatch = value
            End Set
        End Property

        ''' <summary>
        ''' A path opened through FileInfo; a relative path resolves against the process's current
        ''' directory.
        ''' </summary>
        Private m_sFileName As String
        Public Property FileName() As String
            Get
                FileName = m_sFileName
            End Get
            Set(ByVal value As String)
                m_sFileName = value
            End Set
        End Property

        Private m_sSuffix As String
        Public Property Suffix() As String
            Get
                Suffix = m_sSuffix
            End Get
            Set(ByVal value As String)
                m_sSuffix = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other wrappers this takes the connection ByVal and returns nothing; the file
        ''' must already exist, because FileMode.Open throws when it does not, and FileAccess.Read
        ''' means read permission is all that is needed.
        ''' </summary>
        Public Sub SaveFile2DB(ByVal cnndata As System.Data.SqlClient.SqlConnection)
            Dim FileStream As FileStream
            Dim file As FileInfo
            file = New FileInfo(m_sFileName)
            FileStream = file.Open(FileMode.Open, FileAccess.Read)
            ' m_iCID and m_iOperationUId are read as they stand at call time, since this class
            ' does not declare or set them; the empty string and 0 at the end are fixed arguments.
            rsToBin(FileStream, m_iCID, m_iOperationUId, m_sSuffix, m_sTableName, cnndata, "", 0)
        End Sub


    End Class

    Public Class Cls_SaveFileTemplate
        Inherits ClsAcNew


        Private m_sSuffix As String
        Public Property Suffix() As String
            Get
                Suffix = m_sSuffix
            End Get
            Set(ByVal value As String)
                m_sSuffix = value
            End Set
        End Property


        Private m_iSize As Integer
        Public Property Size() As Integer
            Get
                Size = m_iSize
            End Get
            Set(ByVal value As Integer)
                m_iSize = value
            End Set
        End Property

        ''' <summary>
        ''' Sends Suffix as VarChar and Size as Int; the Integer result is what cmmEnd leaves in the
        ''' return variable.
        ''' </summary>
        Public Function SaveFileTemplate(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "SaveFileTemplate")
            cmmdata.Parameters.Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
            cmmdata.Parameters.Add("@Size", SqlDbType.Int).Value = m_iSize
            cmmEnd(SaveFileTemplate, 1, 0)
        End Function

    End Class
    Public Class Cls_QuatatixFWbh
        Inherits ClsAcNex

        Private m_sUserName As String
        Public Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
            Set(ByVal value As String)
                m_sUserName = value
            End Set
        End Property

        Private m_sPassword As String
        Public Property Password() As String
            Get
                Password = m_sPassword
            End Get
            Set(ByVal value As String)
                m_sPassword = value
            End Set
        End Property


        Private m_sBz As String
        Public Property Bz() As String
            Get
                Bz = m_sBz
            End Get
            Set(ByVal value As String)
                m_sBz = value
            End Set
        End Property

        Private m_iYearNo As Integer
        Public Property YearNo() As Integer
            Get
                YearNo = m_iYearNo
            End Get
            Set(ByVal value As Integer)
                m_iYearNo = value
            End Set
        End Property

        Private m_sWjz As String
        Public Property Wjz() As String
            Get
                Wjz = m_sWjz
            End Get
            Set(ByVal value As String)
                m_sWjz = value
            End Set
        End Property

        Private m_iBh As Integer
        Public Property Bh() As Integer
            Get
                Bh = m_iBh
            End Get
            Set(ByVal value As Integer)
                m_iBh = value
            End Set
        End Property

        ''' <summary>
        ''' All six properties go out in one call, the user name and password beside Bz, YearNo, Wjz
        ''' and Bh; any left unset is sent as Nothing for strings or 0 for integers.
        ''' </summary>
        Public Function QuatatixFWbh(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "QuatatixFWbh")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                .Add("@Bz", SqlDbType.VarChar).Value = m_sBz
                .Add("@YearNo", SqlDbType.Int).Value = m_iYearNo
                .Add("@Wjz", SqlDbType.VarChar).Value = m_sWjz
                .Add("@Bh", SqlDbType.Int).Value = m_iBh
            End With
            cmmEnd(QuatatixFWbh, 1, 0)
        End Function

    End Class
    Public Class Cls_QuatatixRockey
        Inherits ClsAcNex
        Private m_sPath As String
        Public Property Path() As String
            Get
                Path = m_sPath
            End Get
            Set(ByVal value As String)
                m_sPath = value
            End Set
        End Property

        ''' <summary>
        ''' Sends the one Path string as VarChar; the Integer result comes from cmmEnd.
        ''' </summary>
        Public Function QuatatixRockey(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "QuatatixRockey")
            cmmdata.Parameters.Add("@Path", SqlDbType.VarChar).Value = m_sPath
            cmmEnd(QuatatixRockey, 1, 0)
        End Function
    End Class

    Public Class Cls_SMSreceive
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

        Private m_sMphone As String
        Public Property Mphone() As String
            Get
                Mphone = m_sMphone
            End Get
            Set(ByVal value As String)
                m_sMphone = value
            End Set
        End Property
        Private m_sSubject As String
        Public Property Subject() As String
            Get
                Subject = m_sSubject
            End Get
            Set(ByVal value As String)
                m_sSubject = value
            End Set
        End Property

        Private m_sToName As String
        Public Property ToName() As String
            Get
                ToName = m_sToName
            End Get
            Set(ByVal value As String)
                m_sToName = value
            End Set
        End Property

        ''' <summary>
        ''' Four parameters: ID as Int and the phone, subject and name as VarChar; a DataTable comes
        ''' back through cmmEnd.
        ''' </summary>
        Public Function SMSreceive(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SMSreceive")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@Mphone", SqlDbType.VarChar).Value = m_sMphone
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@ToName", SqlDbType.VarChar).Value = m_sToName
            End With
            cmmEnd(SMSreceive, 1, 0)
        End Function

    End Class

    Public Class Cls_SMSsendGet
        Inherits ClsAcNew

        ''' <summary>
        ''' A Short sent as SmallInt, so every Short value fits the parameter.
        ''' </summary>
        Private m_iStatus As Short
        Public Property Status() As Short
            Get
                Status = m_iStatus
            End Get
            Set(ByVal value As Short)
                m_iStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Status is the only value sent, so which rows come back is decided by the procedure
        ''' alone.
        ''' </summary>
        Public Function SMSsendGet(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SMSsendGet")
            cmmdata.Parameters.Add("@Status", SqlDbType.SmallInt).Value = m_iStatus
            cmmEnd(SMSsendGet, 1, 0)
        End Function
    End Class
    Public Class Cls_SMSsendOK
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

        Private m_iStatus As Short
        Public Property Status() As Short
            Get
                Status = m_iStatus
            End Get
            Set(ByVal value As Short)
                m_iStatus = value
            End Set
        End Property


        ''' <summary>
        ''' Same Status parameter as SMSsendGet plus an Int ID, and it also returns a DataTable
        ''' rather than a count.
        ''' </summary>
        Public Function SMSsendOK(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SMSsendOK")
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            cmmdata.Parameters.Add("@Status", SqlDbType.SmallInt).Value = m_iStatus
            cmmEnd(SMSsendOK, 1, 0)
        End Function

    End Class

    Public Class Cls_sp_decrypt
        Inherits ClsAcNex
        Private m_sobjectName As String
        Public Property objectName() As String
            Get
                objectName = m_sobjectName
            End Get
            Set(ByVal value As String)
                m_sobjectName = value
            End Set
        End Property

        ''' <summary>
        ''' Passes the one object name as VarChar and returns the table that cmmEnd produces.
        ''' </summary>
        Public Function sp_decrypt(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "sp_decrypt")
            cmmdata.Parameters.Add("objectName", SqlDbType.VarChar).Value = m_sobjectName
            cmmEnd(sp_decrypt, 1, 0)
        End Function
    End Class

End Module
