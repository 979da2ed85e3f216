' Opens a SQL Server connection from settings held on a Cls_ConnectDb instance. When isSqlcn is
' True, Connect uses Windows integrated security if the server name equals this computer's name
' (ignoring case), and otherwise a user ID and password. An empty server name, isSqlcn False or
' any error makes it return Nothing. Errors are written to ErrLog.ini in the application's startup
' folder instead of being raised.
Imports System.Data.SqlClient
Imports System.Windows.Forms

Public Module ClassTo_C
    Public Class Cls_ConnectDb
        Private m_cisSqlcnn As Boolean
        Private m_sServerName As String
        Private m_sDatabaseName As String
        ''' <summary>
        ''' Shared: the user ID and password are common to all instances, so setting them on one
        ''' instance changes them for every other instance.
        ''' </summary>
        Protected Shared m_sUser_Uid As String
        Protected Shared m_sUser_Pwd As String
        Public Property isSqlcn() As Boolean
            Set(ByVal Value As Boolean)
                m_cisSqlcnn = Value
            End Set
            Get
                Return m_cisSqlcnn
            End Get
        End Property
        Public Property ServerName() As String
            Set(ByVal value As String)
                m_sServerName = value
            End Set
            Get
                Return m_sServerName
            End Get
        End Property
        Public Property DatabaseName() As String
            Set(ByVal value As String)
                m_sDatabaseName = value
            End Set
            Get
                Return m_sDatabaseName
            End Get
        End Property
        Public Property User_uid() As String
            Set(ByVal value As String)
                m_sUser_Uid = value
            End Set
            Get
                Return m_sUser_Uid
            End Get
        End Property
        Public Property User_Pwd() As String
            Set(ByVal value As String)
                m_sUser_Pwd = value
            End Set
            Get
                Return m_sUser_Pwd
            End Get
        End Property
        ''' <summary>
        ''' Returns an already opened connection. Nothing here closes it, so the caller must.
        ''' </summary>
        Public Function Connect() As SqlConnection
            If m_cisSqlcnn = True Then
                Dim sql As String
                Dim cnn As SqlConnection
                Try
                    ' A server name left as Nothing makes ToUpper throw; the Catch logs that, so
                    ' Connect returns Nothing.
                    If SystemInformation.ComputerName.ToUpper = m_sServerName.ToUpper Then
                        ' Built by plain concatenation with integrated security, so the stored
                        ' user ID and password are ignored on this path.
                        sql = "workstation id=" & m_sServerName & ";packet size=4096;integrated security=SSPI;data source=" & m_sServerName & ";persist security info=False;initial catalog=" & m_sDatabaseName
                    Else
                        If m_sServerName <> "" Then
                            ' The builder quotes each value so it may contain semicolons or quotes.
                            Dim csb As New SqlConnectionStringBuilder()
                            csb.PacketSize = 4096
                            csb.UserID = If(m_sUser_Uid, "")
                            csb.Password = If(m_sUser_Pwd, "")
                            csb.DataSource = m_sServerName
                            csb.PersistSecurityInfo = False
                            csb.InitialCatalog = If(m_sDatabaseName, "")
                            sql = csb.ConnectionString
                        Else
                            Exit Function
                        End If
                    End If
                    cnn = New SqlConnection(sql)

                    cnn.Open()

                    Connect = cnn
                Catch
                    ' Logs to ErrLog.ini in the startup folder, under a section named by the
                    ' current time, with the error text and server name joined by "|". The
                    ' exception is not rethrown.
                    AToMod.WritePrivateProfileStringw(CStr(Now), "ConnectDb连接错误", Err.Description & "|" & m_sServerName, Application.StartupPath & "\ErrLog.ini")
                End Try
            End If
        End Function
        '*********************************************************
    End Class
End Module
