' Most classes here wrap one database call each. They keep their inputs in private fields behind
' properties and send them through a single method. That method always runs in the same order: it
' passes the connection and a name equal to its own to the inherited cmmStar, adds parameters to
' the inherited cmmdata, and passes its own return variable with 1 and 0 to the inherited cmmEnd.
' Cls_ConnectDb is different: it builds a connection string from its properties, opens a
' SqlConnection and writes failures to a dated log file. Cls_ChangeUserID inherits nothing and
' forwards everything to a Cls_IsUserName instance.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms

Public Module ClTo_C
    ''' <summary>
    ''' Unlike most wrappers here, this one returns a DataTable. No line in the class assigns
    ''' CancelMailAgent, so the table comes from what cmmEnd does with the return variable.
    ''' </summary>
    Public Class Cls_CancelMailAgent
        Inherits ClsAcNew
        '定义类
        Private m_iCUID As Integer
        '声明属性
        Public Property CUID() As Integer
            Get
                CUID = m_iCUID
            End Get
            Set(ByVal Value As Integer)
                m_iCUID = Value
            End Set
        End Property
        '声明过程
        Public Function CancelMailAgent(ByVal cnndata As SqlConnection) As DataTable

            ' cmmStar has to come before the parameter line, because that line reads cmmdata and
            ' this class never assigns cmmdata itself.
            cmmStar(cnndata, "CancelMailAgent") '调用实例化

            cmmdata.Parameters.Add("@CUID", SqlDbType.Int).Value = m_iCUID

            cmmEnd(CancelMailAgent, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ChValue ----------------------------------------------------
    Public Class Cls_ChValue
        Inherits ClsAcNex '继承类
        '定义类
        Private m_iUID As Integer
        Private m_sPsw As String
        Private m_sVCardNo As String
        Private m_sVCardPw As String
        Private m_sSheQuName As String
        ''' <summary>
        ''' Held as an Integer but sent under a parameter typed Decimal, so only whole amounts can
        ''' reach it. For example, 25 goes out as 25.
        ''' </summary>
        Private m_iValue As Integer
        Private m_iSize As Integer
        Private m_sDescription As String

        '声明属性
        Public Property UID() As Integer
            Get
                UID = m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property
        '声明属性
        Public Property Psw() As String
            Get
                Psw = m_sPsw
            End Get
            Set(ByVal Value As String)
                m_sPsw = Value
            End Set
        End Property
        '声明属性
        Public Property VCardNo() As String
            Get
                VCardNo = m_sVCardNo
            End Get
            Set(ByVal Value As String)
                m_sVCardNo = Value
            End Set
        End Property
        '声明属性
        Public Property VCardPw() As String
            Get
                VCardPw = m_sVCardPw
            End Get
            Set(ByVal Value As String)
                m_sVCardPw = Value
            End Set
        End Property
        '声明属性
        Public Property SheQuName() As String
            Get
                SheQuName = m_sSheQuName
            End Get
            Set(ByVal Value As String)
                m_sSheQuName = Value
            End Set
        End Property
        '声明属性
        Public Property Value() As Integer
            Get
                ' As in the other getters, assigning to the property's own name sets the value the
                ' getter returns.
                Value = m_iValue
            End Get
            Set(ByVal Value As Integer)
                ' The setter parameter is also called Value and shadows the property inside this
                ' block. So this line stores the argument rather than calling the setter again.
                m_iValue = Value
            End Set
        End Property
        '声明属性
        Public Property Size() As Integer
            Get
                Size = m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        '声明属性
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property


        '声明过程
        Public Function ChValue(ByRef cnndata As SqlConnection) As DataTable

            ' The name given to cmmStar matches the method name, as in each wrapper here. Renaming
            ' the method alone does not change the name cmmStar receives.
            cmmStar(cnndata, "ChValue") '调用实例化

            ' All eight fields are sent on every call. Fields never set go out at their defaults:
            ' 0 for the Integers and Nothing for the Strings.
            With cmmdata.Parameters
                .Add("@UID", SqlDbType.Int).Value = m_iUID
                .Add("@Psw", SqlDbType.VarChar).Value = m_sPsw
                .Add("@VCardNo", SqlDbType.VarChar).Value = m_sVCardNo
                .Add("@VCardPw", SqlDbType.VarChar).Value = m_sVCardPw
                .Add("@SheQuName", SqlDbType.VarChar).Value = m_sSheQuName
                .Add("@Value", SqlDbType.Decimal).Value = m_iValue
                .Add("@Size", SqlDbType.Int).Value = m_iSize
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With

            ' ChValue is passed to cmmEnd as the method's return variable. The DataTable the
            ' caller gets back is whatever that variable holds afterwards.
            cmmEnd(ChValue, 1, 0) '继承函数
        End Function
    End Class

    '------------------------------------- Cls_ClearAuthor ----------------------------------------------------
    Public Class Cls_ClearAuthor
        Inherits ClsAcNew
        '定义类
        Private m_iID As Integer
        ''' <summary>
        ''' Set this before calling ClearAuthor, otherwise the default 0 is what gets sent.
        ''' </summary>
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        '声明过程
        Public Function ClearAuthor(ByRef cnndata As SqlConnection) As Integer

            ' Uses the same sequence as the other wrappers; only the name given to cmmStar and the
            ' single @ID parameter are specific to this class.
            cmmStar(cnndata, "ClearAuthor") '调用实例化

            cmmdata.Parameters.Add("@ID", SqlDbType.VarChar).Value = m_iID

            cmmEnd(ClearAuthor, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearBGQX ----------------------------------------------------
    Public Class Cls_ClearBGQX
        Inherits ClsAcNew
        '定义类
        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        '声明过程
        Public Function ClearBGQX(ByRef cnndata As SqlConnection) As Integer

            ' Identical in shape to ClearAuthor except for the name handed to cmmStar. A change to
            ' the shared pattern has to be made in both.
            cmmStar(cnndata, "ClearBGQX") '调用实例化

            cmmdata.Parameters.Add("@ID", SqlDbType.VarChar).Value = m_iID

            cmmEnd(ClearBGQX, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearCatalog ----------------------------------------------------
    Public Class Cls_ClearCatalog
        Inherits ClsAcNec '继承类
        Private m_iPreserveRoot As Short
        '声明属性
        Public Property PreserveRoot() As Short
            Get
                PreserveRoot = m_iPreserveRoot
            End Get
            Set(ByVal Value As Short)
                m_iPreserveRoot = Value
            End Set
        End Property
        '声明过程
        Public Function ClearCatalog(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearCatalog") '调用实例化

            cmmdata.Parameters.Add("@PreserveRoot", SqlDbType.SmallInt).Value = m_iPreserveRoot '注意

            ' Like the others, this passes the method's own return variable to cmmEnd. Nothing
            ' else sets the Integer result.
            cmmEnd(ClearCatalog, 1, 0) '继承函数
        End Function

    End Class

    '------------------------------------- Cls_ClearFLH ----------------------------------------------------
    Public Class Cls_ClearFLH
        Inherits ClsAcNew
        '定义类
        Private m_sFLH As String
        '声明属性
        Public Property FLH() As String
            Get
                FLH = m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
            End Set
        End Property
        '声明过程
        Public Function ClearFLH(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearFLH") '调用实例化

            ' m_sFLH starts as Nothing, so calling ClearFLH without setting FLH sends that
            ' default.
            cmmdata.Parameters.Add("@FLH", SqlDbType.VarChar).Value = m_sFLH

            cmmEnd(ClearFLH, 1, 0) '继承函数
        End Function
    End Class

    '------------------------------------- Cls_ClearGeog ----------------------------------------------------
    Public Class Cls_ClearGeog
        Inherits ClsAcNew
        '定义类
        Private m_sGeogID As String
        '声明属性
        Public Property GeogID() As String
            Get
                GeogID = m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property
        '声明过程
        Public Function ClearGeog(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearGeog") '调用实例化

            ' GeogID is stored and sent as a String, exactly as the caller set it, with no
            ' trimming or checks.
            cmmdata.Parameters.Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID

            cmmEnd(ClearGeog, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearGroupMembers ----------------------------------------------------
    Public Class Cls_ClearGroupMembers
        Inherits ClsAcNew

        '定义类
        Private m_iGroupUid As Integer
        ''' <summary>
        ''' Both IDs are always sent together. With neither property set, the call goes out with 0
        ''' for both.
        ''' </summary>
        Private m_iMemberUid As Integer

        Public Property GroupUid() As Integer
            Get
                GroupUid = m_iGroupUid
            End Get
            Set(ByVal Value As Integer)
                m_iGroupUid = Value
            End Set
        End Property
        Public Property MemberUid() As Integer
            Get
                MemberUid = m_iMemberUid
            End Get
            Set(ByVal Value As Integer)
                m_iMemberUid = Value
            End Set
        End Property

        '声明过程
        Public Function ClearGroupMembers(ByRef cnndata As SqlConnection) As Integer

            ' Both parameters are added only after cmmStar, in one With block on cmmdata, before
            ' cmmEnd runs.
            cmmStar(cnndata, "ClearGroupMembers") '调用实例化

            With cmmdata.Parameters
                .Add("@GroupUid", SqlDbType.Int).Value = m_iGroupUid
                .Add("@MemberUid", SqlDbType.Int).Value = m_iMemberUid
            End With

            cmmEnd(ClearGroupMembers, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearMj ----------------------------------------------------
    Public Class Cls_ClearMj
        Inherits ClsAcNew
        '定义类
        Private m_iMjID As Integer
        Public Property MjID() As Integer
            Get
                MjID = m_iMjID
            End Get
            Set(ByVal Value As Integer)
                m_iMjID = Value
            End Set
        End Property
        '声明过程
        Public Function ClearMj(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearMj") '调用实例化

            ' The integer field is passed as given to a parameter declared VarChar.
            cmmdata.Parameters.Add("@MjID", SqlDbType.VarChar).Value = m_iMjID

            cmmEnd(ClearMj, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearOtherField ----------------------------------------------------
    Public Class Cls_ClearOtherField
        Inherits ClsAcNec

        '定义类
        Private m_iSequence As Integer = -1
        ''' <summary>
        ''' The backing field starts at -1, which ClearOtherField treats as "not set".
        ''' </summary>
        Public Property Sequence() As Integer
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Integer)
                m_iSequence = Value
            End Set
        End Property

        '声明过程
        Public Function ClearOtherField(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearOtherField") '调用实例化

            ' -1 acts as a marker. If Sequence was left at -1 or set to -1, DBNull is sent; if
            ' Sequence = 3, 3 is sent. As a result, -1 itself can never be passed as a real value.
            ' IIf evaluates both branches and returns Object, which SqlParameter.Value accepts
            ' whichever branch is chosen.
            cmmdata.Parameters.Add("@Sequence", SqlDbType.Int).Value = IIf(m_iSequence = -1, DBNull.Value, m_iSequence)

            cmmEnd(ClearOtherField, 1, 0) '继承函数

        End Function
    End Class
    '------------------------------------- Cls_ClearQZH ----------------------------------------------------
    Public Class Cls_ClearQZH
        Inherits ClsAcNew
        '定义类
        Private m_sQZH As String
        '声明属性
        Public Property QZH() As String
            Get
                QZH = m_sQZH
            End Get
            Set(ByVal Value As String)
                m_sQZH = Value
            End Set
        End Property
        '声明过程
        Public Function ClearQZH(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearQZH") '调用实例化

            ' QZH is sent unchanged. If it was never assigned, it is still Nothing.
            cmmdata.Parameters.Add("@QZH", SqlDbType.VarChar).Value = m_sQZH

            cmmEnd(ClearQZH, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearRole ----------------------------------------------------
    Public Class Cls_ClearRole
        Inherits ClsAcNew
        '定义类
        Private m_iID As Integer
        '声明属性
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        '声明过程
        Public Function ClearRole(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearRole") '调用实例化

            ' Unlike ClearAuthor's @ID, this @ID is declared Int, which matches the Integer field.
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID

            cmmEnd(ClearRole, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearQuatatix_Sys ----------------------------------------------------
    Public Class Cls_ClearQuatatix_Sys
        Inherits ClsAcNew
        '定义类
        Private m_sInfoName As String
        '声明属性
        Public Property InfoName() As String
            Get
                InfoName = m_sInfoName
            End Get
            Set(ByVal Value As String)
                m_sInfoName = Value
            End Set
        End Property
        '声明过程
        Public Function ClearQuatatix_Sys(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearQuatatix_Sys") '调用实例化

            ' InfoName is the only input, so one string decides what ClearQuatatix_Sys receives.
            cmmdata.Parameters.Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName

            cmmEnd(ClearQuatatix_Sys, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearUserRight ----------------------------------------------------
    Public Class Cls_ClearUserRight
        Inherits ClsAcNec
        '定义类
        Private m_iUid As Integer
        '声明属性  
        Public Property Uid() As Integer
            Get
                Uid = m_iUid
            End Get
            Set(ByVal Value As Integer)
                m_iUid = Value
            End Set
        End Property
        '声明过程
        Public Function ClearUserRight(ByRef cnndata As SqlConnection) As Integer

            ' This wrapper inherits ClsAcNec rather than ClsAcNew but calls cmmStar and cmmEnd in
            ' the same order.
            cmmStar(cnndata, "ClearUserRight") '调用实例化

            cmmdata.Parameters.Add("@Uid", SqlDbType.Int).Value = m_iUid

            cmmEnd(ClearUserRight, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ClearZTC ----------------------------------------------------
    Public Class Cls_ClearZTC
        Inherits ClsAcNew
        '定义类
        Private m_sZTCID As String
        '声明属性
        Public Property ZTCID() As String
            Get
                ZTCID = m_sZTCID
            End Get
            Set(ByVal Value As String)
                m_sZTCID = Value
            End Set
        End Property
        '声明过程
        Public Function ClearZTC(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "ClearZTC") '调用实例化

            ' ZTCID is a String passed straight to a VarChar parameter.
            cmmdata.Parameters.Add("@ZTCID", SqlDbType.VarChar).Value = m_sZTCID

            cmmEnd(ClearZTC, 1, 0) '继承函数
        End Function
    End Class
    '------------------------------------- Cls_ConnectDb 连接数据库类别----------------------------------------------------
    Public Class Cls_ConnectDb
        '定义变量
        Private m_sServerName As String
        ''' <summary>
        ''' Server and database names are per instance, while the login fields below are Shared.
        ''' </summary>
        Private m_sDatabaseName As String
        ''' <summary>
        ''' Shared, so there is one value for the whole program. Setting User_uid or User_Pwd on any
        ''' Cls_ConnectDb changes it for every other instance and every later Connect call.
        ''' Protected lets derived classes read these fields directly.
        ''' </summary>
        Protected Shared m_sUser_Uid As String
        Protected Shared m_sUser_Pwd As String

        '属性定义
        Public Property ServerName() As String
            Get
                ServerName = m_sServerName
            End Get
            Set(ByVal Value As String)
                m_sServerName = Value
            End Set
        End Property
        '属性定义
        Public Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property
        '属性定义
        Public Property User_uid() As String
            Get
                ' The property reads the Shared field through an instance. Two objects therefore
                ' always report the same login.
                User_uid = m_sUser_Uid
            End Get
            Set(ByVal Value As String)
                m_sUser_Uid = Value
            End Set
        End Property
        '属性定义
        Public Property User_Pwd() As String
            Get
                User_Pwd = m_sUser_Pwd
            End Get
            Set(ByVal Value As String)
                m_sUser_Pwd = Value
            End Set
        End Property


        '测试连接
        Public Function Connect() As SqlConnection
            ' Connect is assigned only after Open succeeds. On any exception the function falls
            ' through and returns Nothing, so callers must check the result before using it.
            Dim cnndata As SqlConnection
            Dim HQR_connstring As String
            Try
                ' The password is wrapped in double quotes, written as doubled quotes inside the
                ' VB literal. The other values are inserted as given. persist security info=False
                ' keeps the password out of ConnectionString once the connection is open.
                HQR_connstring = "packet size=4096;user id=" & m_sUser_Uid & ";pwd=""" & m_sUser_Pwd & """;data source=" & m_sServerName & ";persist security info=False;initial catalog=" & m_sDatabaseName
                cnndata = New SqlConnection(HQR_connstring)
                ' Open is inside the Try, so a server that cannot be reached or refuses the login
                ' ends up in Catch instead of throwing to the caller.
                cnndata.Open()
                Connect = cnndata
            Catch
                ' Writes Err.Description to an .ini file in an ErrLog folder under the
                ' application's startup path, one file per short date. Slashes in that date become
                ' dashes so the date can be part of the file name.
                WritePrivateProfileStringw(CStr(Now), "ConnectDb连接错误", Err.Description, Application.StartupPath & "\ErrLog\Err_" & Replace(Now.ToShortDateString, "/", "-") & ".ini")
                WritePrivateProfileStringw(CStr(Now), "连接字符串", Replace(HQR_connstring, ";pwd=""" & m_sUser_Pwd & """", ";pwd=***"), Application.StartupPath & "\ErrLog\Err_" & Replace(Now.ToShortDateString, "/", "-") & ".ini")
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Sends only the names of a source server and database, plus FromCID and ToFolderID. This
    ''' class opens no connection to that source itself.
    ''' </summary>
    Public Class Cls_CopyCatalog
        Inherits ClsAcNew '继承类
        '定义变量
        Private m_sFromServerName As String
        Private m_sFromDatabaseName As String
        Private m_iFromCID As Integer
        Private m_iToFolderID As Integer

        '属性定义
        Public Property FromServerName() As String
            Get
                FromServerName = m_sFromServerName
            End Get
            Set(ByVal Value As String)
                m_sFromServerName = Value
            End Set
        End Property
        '属性定义
        Public Property FromDatabaseName() As String
            Get
                FromDatabaseName = m_sFromDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sFromDatabaseName = Value
            End Set
        End Property
        '属性定义
        Public Property FromCID() As Integer
            Get
                FromCID = m_iFromCID
            End Get
            Set(ByVal Value As Integer)
                m_iFromCID = Value
            End Set
        End Property
        '属性定义
        Public Property ToFolderID() As Integer
            Get
                ToFolderID = m_iToFolderID
            End Get
            Set(ByVal Value As Integer)
                m_iToFolderID = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns a DataTable, filled in the same way as CancelMailAgent: through cmmEnd and the
        ''' method's return variable.
        ''' </summary>
        Public Function CopyCatalog(ByRef cnndata As SqlConnection) As DataTable
            cmmStar(cnndata, "CopyCatalog") '调用实例化

            With cmmdata.Parameters
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                .Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
                .Add("@ToFolderID", SqlDbType.Int).Value = m_iToFolderID
            End With

            ' All four parameters are added before this call. Values never set go out as Nothing
            ' for the names and 0 for the IDs.
            cmmEnd(CopyCatalog, 1, 0) '继承函数
        End Function
    End Class

    ''' <summary>
    ''' Inherits no base class. Each instance owns its own Cls_IsUserName, created together with it.
    ''' </summary>
    Public Class Cls_ChangeUserID
        '定义变量
        Dim cisusername As New ClTo_I.Cls_IsUserName
        '属性定义
        Public Property UserName() As String
            Get
                ' UserName and Password store nothing locally. Reads and writes go straight to the
                ' wrapped Cls_IsUserName, so the values set here are the ones IsUserName later
                ' sees.
                UserName = cisusername.UserName
            End Get
            Set(ByVal Value As String)
                cisusername.UserName = Value
            End Set
        End Property
        '属性定义
        Public Property Password() As String
            Get
                Password = cisusername.Password
            End Get
            Set(ByVal Value As String)
                cisusername.Password = Value
            End Set
        End Property

        Public Function ChangeUserID(ByRef cnndata As SqlConnection) As Integer
            ' Adds no logic of its own. The result is whatever IsUserName returns for the given
            ' connection.
            ChangeUserID = cisusername.IsUserName(cnndata)
        End Function
    End Class
End Module
