Imports System.Data.SqlClient

''' <summary>
''' Groups eleven classes, each of which wraps one database check: the caller sets inputs through
''' properties and then calls the class's single method with a SqlConnection. Every class except
''' Cls_IsDJBL returns an Integer built in the same way, and three of them also keep part of the
''' answer in a read-only property.
''' </summary>
Public Module ClTo_I
#Region "是否数据归档"
    ''' <summary>
    ''' Holds one CID and returns the IsArc output for it. CID should be set before calling IsArc,
    ''' because an unset Long is 0 and is sent as 0, not as NULL.
    ''' </summary>
    Public Class Cls_IsArc
        Inherits ClToMod.ClsAcNex
        ''' <summary>
        ''' A Long is 64-bit, the same range as the BigInt parameter it feeds, so any CID set here
        ''' reaches the call without loss.
        ''' </summary>
        Private m_iCID As Long
        Public Property CID() As Long
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property

        Public Function IsArc(ByRef cnndata As SqlConnection) As Integer
            ' cmmStar runs before any parameter is added and cmmEnd only after all of them, so
            ' every parameter is in cmmdata.Parameters by the time cmmEnd is called.
            Call cmmStar(cnndata, "IsArc")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                ' No value is set on this output. It is read back only on a nonzero status.
                .Add("@IsArc", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                Call cmmEnd(IsArc, 1, 0)
                If IsArc Then
                    ' Value is an Object holding a TinyInt (0 to 255), which the implicit
                    ' conversion widens to Integer. A NULL output throws InvalidCastException
                    ' here.
                    IsArc = .Item("@IsArc").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否可以Copy自当前档案至目标档案"
    ''' <summary>
    ''' Sends a user name, a password and a CID, and returns the IsCopyCurrTo output under the IsArc
    ''' result rule.
    ''' </summary>
    Public Class Cls_IsCopyCurrTo
        Inherits ClToMod.ClsAcNex
        Private m_sUserName As String
        Private m_sPassword As String
        Private m_iCID As Long
        Public Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Password = m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property
        Public Property CID() As Long
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Public Function IsCopyCurrTo(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "IsCopyCurrTo")
            With cmmdata.Parameters
                ' A VarChar with no size is sized by SqlClient from the string it carries. An
                ' unset UserName or Password is Nothing and goes as not supplied.
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@IsCopyCurrTo", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                Call cmmEnd(IsCopyCurrTo, 1, 0)
                If IsCopyCurrTo Then
                    IsCopyCurrTo = .Item("@IsCopyCurrTo").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否可以Copy自目标档案至当前档案"
    ''' <summary>
    ''' Carries a source server, database and CID plus a target folder id. It returns the
    ''' IsCopyToCurr output and keeps a copy of it in CopyToCurr.
    ''' </summary>
    Public Class Cls_IsCopyToCurr
        Inherits ClToMod.ClsAcNex
        Private m_sUserName As String
        Private m_sPassword As String
        Private m_sFromServerName As String
        Private m_sFromDatabaseName As String
        Private m_iFromCID As Integer
        Private m_iToFolderID As Integer
        ''' <summary>
        ''' This Int16 field receives an Int output. A value outside -32768 to 32767 throws
        ''' OverflowException at the assignment in IsCopyToCurr, after the function's own result has
        ''' already been set.
        ''' </summary>
        Private m_iIsCopyToCurr As Int16
        Public Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Password = m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property
        Public Property FromServerName() As String
            Get
                FromServerName = m_sFromServerName
            End Get
            Set(ByVal Value As String)
                m_sFromServerName = Value
            End Set
        End Property
        Public Property FromDatabaseName() As String
            Get
                FromDatabaseName = m_sFromDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sFromDatabaseName = Value
            End Set
        End Property
        Public Property FromCID() As Integer
            Get
                FromCID = m_iFromCID
            End Get
            Set(ByVal Value As Integer)
                m_iFromCID = Value
            End Set
        End Property
        Public Property ToFolderID() As Integer
            Get
                ToFolderID = m_iToFolderID
            End Get
            Set(ByVal Value As Integer)
                m_iToFolderID = Value
            End Set
        End Property
        Public ReadOnly Property CopyToCurr() As Int16
            Get
                CopyToCurr = m_iIsCopyToCurr
            End Get
        End Property
        ''' <summary>
        ''' Same result rule as IsArc. Here the output is declared Int rather than TinyInt, and the
        ''' result is kept in CopyToCurr too.
        ''' </summary>
        Public Function IsCopyToCurr(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "IsCopyToCurr")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                ' The server and database names are passed as given. Nothing here checks them, so
                ' empty or Nothing values reach the call unchanged.
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                ' FromCID is Integer sent as Int, unlike the BigInt CIDs elsewhere. Values above
                ' 2,147,483,647 cannot be passed through this class.
                .Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
                .Add("@ToFolderID", SqlDbType.Int).Value = m_iToFolderID
                .Add("@IsCopyToCurr", SqlDbType.Int).Direction = ParameterDirection.Output
                Call cmmEnd(IsCopyToCurr, 1, 0)
                If IsCopyToCurr Then
                    IsCopyToCurr = .Item("@IsCopyToCurr").Value
                    ' CopyToCurr changes only on a nonzero status. A zero result leaves whatever
                    ' value an earlier call on this instance stored there.
                    m_iIsCopyToCurr = IsCopyToCurr
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否存在档案补料"
    ''' <summary>
    ''' This is the only class in the module whose answer is a String. Its status therefore goes to
    ''' a local, and a caller can get back Nothing, an empty string or text.
    ''' </summary>
    Public Class Cls_IsDJBL
        Inherits ClToMod.ClsAcNex
        Private m_iCID As Long
        Public Property CID() As Long
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        '返回不能补料的栏位表达式，不为空则不能补料
        Public Function IsDJBL(ByRef cnndata As SqlConnection) As String
            ' A separate status variable is needed because the function itself returns a String.
            Dim iResult As Integer
            Call cmmStar(cnndata, "IsDJBL")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                ' An output VarChar must carry an explicit size or the command fails. 255 caps the
                ' returned expression, and longer text comes back cut off.
                .Add("@Rela", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
                Call cmmEnd(iResult, 1, 0)
                ' When iResult is 0, IsDJBL is never assigned and returns Nothing. A NULL @Rela
                ' makes the assignment throw InvalidCastException.
                If iResult Then
                    ' Value is an Object holding a String, so this assignment needs no conversion
                    ' except when the output is NULL.
                    IsDJBL = .Item("@Rela").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否为地理编码"
    ''' <summary>
    ''' This is the only class in the module whose sole input is a string. GeogID goes as a VarChar
    ''' sized from its own length.
    ''' </summary>
    Public Class Cls_IsGeogID
        Inherits ClToMod.ClsAcNex
        Private m_sGeogID As String
        Public Property GeogID() As String
            Get
                GeogID = m_sGeogID
            End Get
            Set(ByVal Value As String)
                m_sGeogID = Value
            End Set
        End Property

        ''' <summary>
        ''' Same result rule as IsArc. A GeogID never set is Nothing and is sent as not supplied,
        ''' not as NULL.
        ''' </summary>
        Public Function IsGeogID(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "IsGeogID")
            With cmmdata.Parameters
                .Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
                .Add("@IsGeogID", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                Call cmmEnd(IsGeogID, 1, 0)
                If IsGeogID Then
                    IsGeogID = .Item("@IsGeogID").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否可以Move自当前档案至目标档案"
    ''' <summary>
    ''' Same inputs and parameter layout as Cls_IsCopyCurrTo. The two differ only in the routine
    ''' name and the output parameter name.
    ''' </summary>
    Public Class Cls_IsMoveCurrTo
        Inherits ClToMod.ClsAcNex
        Private m_sUserName As String
        Private m_sPassword As String
        Private m_iCID As Long
        Public Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Password = m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property
        Public Property CID() As Long
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Public Function IsMoveCurrTo(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "IsMoveCurrTo")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@IsMoveCurrTo", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                Call cmmEnd(IsMoveCurrTo, 1, 0)
                If IsMoveCurrTo Then
                    IsMoveCurrTo = .Item("@IsMoveCurrTo").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否可以Move自目标档案至当前档案"
    ''' <summary>
    ''' Unlike Cls_IsCopyToCurr, both source and target are BigInt CIDs here and a State value is
    ''' sent along. The answer is kept in MoveToCurr.
    ''' </summary>
    Public Class Cls_IsMoveToCurr
        Inherits ClToMod.ClsAcNex
        Private m_sUserName As String
        Private m_sPassword As String
        Private m_sFromServerName As String
        Private m_sFromDatabaseName As String
        Private m_iFromCID As Long
        Private m_iToCID As Long
        ''' <summary>
        ''' Left unset, State is 0 and is sent as 0, not as NULL.
        ''' </summary>
        Private m_iState As Short
        Private m_iIsMoveToCurr As Short
        Public Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Password = m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property
        Public Property FromServerName() As String
            Get
                FromServerName = m_sFromServerName
            End Get
            Set(ByVal Value As String)
                m_sFromServerName = Value
            End Set
        End Property
        Public Property FromDatabaseName() As String
            Get
                FromDatabaseName = m_sFromDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sFromDatabaseName = Value
            End Set
        End Property
        Public Property FromCID() As Long
            Get
                FromCID = m_iFromCID
            End Get
            Set(ByVal Value As Long)
                m_iFromCID = Value
            End Set
        End Property
        Public Property ToCID() As Long
            Get
                ToCID = m_iToCID
            End Get
            Set(ByVal Value As Long)
                m_iToCID = Value
            End Set
        End Property
        Public Property State() As Short
            Get
                State = m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property
        Public ReadOnly Property MoveToCurr() As Short
            Get
                MoveToCurr = m_iIsMoveToCurr
            End Get
        End Property
        ''' <summary>
        ''' MoveToCurr is updated only when the call returns nonzero. After a zero result it keeps
        ''' the value from an earlier call on the same instance, or 0 if there was none.
        ''' </summary>
        Public Function IsMoveToCurr(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "IsMoveToCurr")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                .Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
                .Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
                .Add("@FromCID", SqlDbType.BigInt).Value = m_iFromCID
                .Add("@ToCID", SqlDbType.BigInt).Value = m_iToCID
                ' State is Short to match SmallInt.
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
                .Add("@IsMoveToCurr", SqlDbType.SmallInt).Direction = ParameterDirection.Output
                ' This is the only call in the module that passes 2, 3 to cmmEnd instead of 1, 0.
                ' The status check after it is the same as in the other classes.
                Call cmmEnd(IsMoveToCurr, 2, 3)
                If IsMoveToCurr Then
                    IsMoveToCurr = .Item("@IsMoveToCurr").Value
                    ' The output is SmallInt, so the value always fits Short and this narrowing
                    ' assignment cannot overflow.
                    m_iIsMoveToCurr = IsMoveToCurr
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否整理完毕"
    ''' <summary>
    ''' Pairs a CID with a batch number. Both are always sent, so an unset Batch is checked as batch
    ''' 0.
    ''' </summary>
    Public Class Cls_IsProcessed
        Inherits ClToMod.ClsAcNex
        Private m_iCID As Long
        Private m_iBatch As Short
        Public Property CID() As Long
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Long)
                m_iCID = Value
            End Set
        End Property
        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        ''' <summary>
        ''' Same result rule as IsArc. Batch is Short to match SmallInt, so values outside
        ''' -32768..32767 cannot be set.
        ''' </summary>
        Public Function IsProcessed(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "IsProcessed")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.BigInt).Value = m_iCID
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@IsProcessed", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                Call cmmEnd(IsProcessed, 1, 0)
                If IsProcessed Then
                    IsProcessed = .Item("@IsProcessed").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否系统管理员"
    ''' <summary>
    ''' Derives from ClsAcNew, as Cls_IsUser does. Every other class in this module derives from
    ''' ClsAcNex.
    ''' </summary>
    Public Class Cls_IsSysAdmin
        Inherits ClToMod.ClsAcNew
        ''' <summary>
        ''' No input parameters are sent, so the answer can depend only on the connection's session
        ''' and server state. Same result rule as IsArc.
        ''' </summary>
        Public Function IsSysAdmin(ByRef cnndata As SqlConnection) As Integer
            ' The output is named @IsSysA rather than after the function. The string read back
            ' below must match it exactly, or the Item lookup fails.
            Call cmmStar(cnndata, "issysadmin")
            With cmmdata.Parameters
                .Add("@IsSysA", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                Call cmmEnd(IsSysAdmin, 1, 0)
                If IsSysAdmin Then
                    IsSysAdmin = .Item("@IsSysA").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "是否用户"
    Public Class Cls_IsUser
        Inherits ClToMod.ClsAcNew
        ''' <summary>
        ''' No input parameters are sent; as with IsSysAdmin, the answer rests on the connection's
        ''' session. Same result rule as IsArc.
        ''' </summary>
        Public Function IsUser(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "IsUser")
            With cmmdata.Parameters
                ' Here the output shares its name with the routine and the function, and the read
                ' below uses that same string.
                .Add("@IsUser", SqlDbType.TinyInt).Direction = ParameterDirection.Output
                Call cmmEnd(IsUser, 1, 0)
                If IsUser Then
                    IsUser = .Item("@IsUser").Value
                End If
            End With
        End Function
    End Class
#End Region

#Region "用户名是否正确"
    Public Class Cls_IsUserName
        Inherits ClToMod.ClsAcNex
        Private m_sUserName As String
        Private m_sPassword As String
        ''' <summary>
        ''' RPW is input only. IsUserName sends it but never writes it back, so after the call RPW
        ''' still holds the caller's value.
        ''' </summary>
        Private m_sRPW As String
        ''' <summary>
        ''' Only IsUserName writes this field, and UPW has no setter, so a caller cannot clear it
        ''' except by calling again.
        ''' </summary>
        Private m_sUPW As String
        Public Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property Password() As String
            Get
                Password = m_sPassword
            End Get
            Set(ByVal Value As String)
                m_sPassword = Value
            End Set
        End Property
        '返回时如果有值表示正确，否则出错或0
        Public Property RPW() As String
            Get
                RPW = m_sRPW
            End Get
            Set(ByVal Value As String)
                m_sRPW = Value
            End Set
        End Property
        Public ReadOnly Property UPW() As String
            Get
                UPW = m_sUPW
            End Get
        End Property
        Public Function IsUserName(ByRef cnndata As SqlConnection) As Integer
            Call cmmStar(cnndata, "isusername")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                ' @UserID becomes the return value, so a user id of 0 returns 0, just as a zero
                ' status does, and a caller cannot tell the two apart.
                .Add("@UserID", SqlDbType.Int).Direction = ParameterDirection.Output
                ' VB's = treats Nothing as equal to "", so both an empty and an unset RPW are sent
                ' as NULL.
                .Add("@RPW", SqlDbType.VarChar).Value = IIf(m_sRPW = "", DBNull.Value, m_sRPW)
                ' An output VarChar needs a size. 100 caps the returned text.
                .Add("@UPW", SqlDbType.VarChar, 100).Direction = ParameterDirection.Output
                Call cmmEnd(IsUserName, 1, 0)
                ' This runs before the result check, so a failed call still overwrites UPW. A NULL
                ' output becomes "" rather than throwing.
                m_sUPW = IIf(IsDBNull(.Item("@UPW").Value), "", .Item("@UPW").Value)
                ' Value is an Object holding an Int, so a non-NULL id converts to Integer without
                ' loss.
                If IsUserName Then
                    ' A NULL @UserID here throws InvalidCastException; @UPW is the only output
                    ' guarded against NULL.
                    IsUserName = .Item("@UserID").Value
                End If
            End With
        End Function
    End Class
#End Region
End Module
