Partial Public Module ClTo_A
    ''' <summary>
    ''' Creates a user through AddUser. Every parameter is VarChar, including the numeric Pw.
    ''' </summary>
    Public Class Cls_AddUser : Inherits ClToMod.ClsAcNew
        'AddUser
        Private m_sUidMode As String
        ''' <summary>
        ''' Each field backs one property and is sent as one parameter on every AddUser call.
        ''' Nothing clears them afterwards, so reusing the same object for a second user resends any
        ''' value not overwritten.
        ''' </summary>
        Private m_sName As String
        Private m_sCName As String
        Private m_sAddress As String
        Private m_sZip As String
        Private m_sTel As String
        Private m_sMailBox As String
        Private m_sEmail As String
        Private m_sUserPassword As String
        Private m_sDescription As String
        ''' <summary>
        ''' As a Short, this starts at 0 rather than Nothing. An unset Pw is therefore always sent
        ''' as the text "0", unlike the string fields, which stay unsupplied.
        ''' </summary>
        Private m_iPw As Short

        ''' <summary>
        ''' The properties only store and return values, with no checks. A value set after AddUser
        ''' has run affects only the next call.
        ''' </summary>
        Public Property UidMode() As String
            Get
                Return m_sUidMode
            End Get
            Set(ByVal myv As String)
                m_sUidMode = myv
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal myv As String)
                m_sName = myv
            End Set
        End Property
        Public Property CName() As String
            Get
                Return m_sCName
            End Get
            Set(ByVal myv As String)
                m_sCName = myv
            End Set
        End Property
        Public Property Address() As String
            Get
                Return m_sAddress
            End Get
            Set(ByVal myv As String)
                m_sAddress = myv
            End Set
        End Property
        Public Property Zip() As String
            Get
                Return m_sZip
            End Get
            Set(ByVal myv As String)
                m_sZip = myv
            End Set
        End Property
        Public Property Tel() As String
            Get
                Return m_sTel
            End Get
            Set(ByVal myv As String)
                m_sTel = myv
            End Set
        End Property
        Public Property MailBox() As String
            Get
                Return m_sMailBox
            End Get
            Set(ByVal myv As String)
                m_sMailBox = myv
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal myv As String)
                m_sEmail = myv
            End Set
        End Property
        Public Property UserPassword() As String
            Get
                Return m_sUserPassword
            End Get
            Set(ByVal myv As String)
                m_sUserPassword = myv
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal myv As String)
                m_sDescription = myv
            End Set
        End Property
        ''' <summary>
        ''' Short limits Pw to -32768 through 32767. Assigning a larger number, such as 40000, fails
        ''' with an overflow before any call is made.
        ''' </summary>
        Public Property Pw() As Short
            Get
                Return m_iPw
            End Get
            Set(ByVal myv As Short)
                m_iPw = myv
            End Set
        End Property
        ''' <summary>
        ''' Call the setters first, because the parameters are read from the fields at this point.
        ''' </summary>
        Public Function AddUser(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            ' cmmStar receives the connection and the procedure name before cmmdata.Parameters is
            ' filled. Each parameter added below goes onto the command that cmmdata refers to
            ' afterwards, so this call has to come first.
            cmmStar(cnndata, "AddUser")
            ' These parameter names must match the procedure's own names, as the procedure sees
            ' them, not the property names. No size is given, so each size is taken from the value
            ' assigned.
            With cmmdata.Parameters
                ' UidMode is sent as text exactly as given.
                .Add("@UidMode", SqlDbType.VarChar).Value = m_sUidMode
                ' Name and CName are separate fields, and each goes to its own parameter.
                .Add("@Name", SqlDbType.VarChar).Value = m_sName
                .Add("@CName", SqlDbType.VarChar).Value = m_sCName
                ' An unset string is Nothing and counts as not supplied, so the procedure needs a
                ' default for any of these fields left empty.
                .Add("@Address", SqlDbType.VarChar).Value = m_sAddress
                .Add("@Zip", SqlDbType.VarChar).Value = m_sZip
                .Add("@Tel", SqlDbType.VarChar).Value = m_sTel
                .Add("@MailBox", SqlDbType.VarChar).Value = m_sMailBox
                .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
                ' The property is UserPassword but the parameter is @UserPslwd; renaming either
                ' side breaks the match.
                .Add("@UserPslwd", SqlDbType.VarChar).Value = m_sUserPassword
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                ' Pw is a Short sent as VarChar text, so 1 goes out as "1".
                .Add("@Pw", SqlDbType.VarChar).Value = m_iPw
            End With
            ' The result is left to cmmEnd.
            cmmEnd(AddUser, 1, 0)
        End Function
    End Class
End Module
