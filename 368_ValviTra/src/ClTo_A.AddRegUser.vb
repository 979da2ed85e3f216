' Sends one user's details through the name "RegUser", which differs from the method name. The
' details are a password under the parameter @Pslwd, login and display names, an email, a category
' ID, a birthday, and a set of text fields passed under their own short names. Callers set the
' properties and then call AddRegUser. AddRegUser starts with cmmStar, adds the parameters in a
' fixed order, and ends with cmmEnd, from which the DataTable result comes. The class inherits
' ClsAcNex rather than the base most classes here use.
Partial Public Module ClTo_A
    Public Class Cls_AddRegUser : Inherits ClToMod.ClsAcNex
        'AddRegUser
        Private m_sPassword As String
        Private m_sUserName As String
        Private m_sUserCName As String
        Private m_sEmail As String
        Private m_sSFZ As String
        Private m_sBGDH As String
        Private m_sJTDH As String
        Private m_sYDDH As String
        Private m_sGZDW As String
        Private m_sDWDZ As String
        Private m_sDWYB As String
        Private m_sSZBM As String
        Private m_sDRZW As String
        Private m_sJTDZ As String
        Private m_sJTYB As String
        ''' <summary>
        ''' m_sDescription has no declared type, so it is an Object. The String property stores into
        ''' it, and the VarChar parameter receives that Object, which holds a String or Nothing.
        ''' </summary>
        Private m_sDescription
        ''' <summary>
        ''' CateGoryID goes out as Int with no zero check.
        ''' </summary>
        Private m_iCateGoryID As Integer
        Private m_sXingBie As String
        ''' <summary>
        ''' BirthDay's field is a String behind a Date property. The setter converts the Date to
        ''' text in the current culture, and the getter converts the text back.
        ''' </summary>
        Private m_sBirthDay As String

        Public Property Password() As String
            Get
                Return m_sPassword
            End Get
            Set(ByVal myv As String)
                m_sPassword = myv
            End Set
        End Property
        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal Value As String)
                m_sUserName = Value
            End Set
        End Property
        Public Property UserCName() As String
            Get
                Return m_sUserCName
            End Get
            Set(ByVal Value As String)
                m_sUserCName = Value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return m_sEmail
            End Get
            Set(ByVal Value As String)
                m_sEmail = Value
            End Set
        End Property
        Public Property SFZ() As String
            Get
                Return m_sSFZ
            End Get
            Set(ByVal Value As String)
                m_sSFZ = Value
            End Set
        End Property
        Public Property BGDH() As String
            Get
                Return m_sBGDH
            End Get
            Set(ByVal Value As String)
                m_sBGDH = Value
            End Set
        End Property
        Public Property JTDH() As String
            Get
                Return m_sJTDH
            End Get
            Set(ByVal Value As String)
                m_sJTDH = Value
            End Set
        End Property
        Public Property YDDH() As String
            Get
                Return m_sYDDH
            End Get
            Set(ByVal Value As String)
                m_sYDDH = Value
            End Set
        End Property
        Public Property GZDW() As String
            Get
                Return m_sGZDW
            End Get
            Set(ByVal Value As String)
                m_sGZDW = Value
            End Set
        End Property
        Public Property DWDZ() As String
            Get
                Return m_sDWDZ
            End Get
            Set(ByVal Value As String)
                m_sDWDZ = Value
            End Set
        End Property
        Public Property DWYB() As String
            Get
                Return m_sDWYB
            End Get
            Set(ByVal Value As String)
                m_sDWYB = Value
            End Set
        End Property
        Public Property SZBM() As String
            Get
                Return m_sSZBM
            End Get
            Set(ByVal Value As String)
                m_sSZBM = Value
            End Set
        End Property
        Public Property DRZW() As String
            Get
                Return m_sDRZW
            End Get
            Set(ByVal Value As String)
                m_sDRZW = Value
            End Set
        End Property
        Public Property JTDZ() As String
            Get
                Return m_sJTDZ
            End Get
            Set(ByVal Value As String)
                m_sJTDZ = Value
            End Set
        End Property
        Public Property JTYB() As String
            Get
                Return m_sJTYB
            End Get
            Set(ByVal Value As String)
                m_sJTYB = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        Public Property CateGoryID() As Integer
            Get
                Return m_iCateGoryID
            End Get
            Set(ByVal Value As Integer)
                m_iCateGoryID = Value
            End Set
        End Property
        Public Property XingBie() As String
            Get
                Return m_sXingBie
            End Get
            Set(ByVal Value As String)
                m_sXingBie = Value
            End Set
        End Property
        Public Property BirthDay() As Date
            Get
                Return m_sBirthDay
            End Get
            Set(ByVal Value As Date)
                m_sBirthDay = Value
            End Set
        End Property
        ''' <summary>
        ''' Every field is added as a parameter whether or not its property was set, and each value
        ''' is read at call time.
        ''' </summary>
        Public Function AddRegUser(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            ' The name given to cmmStar is "RegUser", not the method name, so renaming the method
            ' or class does not change what is called.
            cmmStar(cnndata, "RegUser")
            With cmmdata.Parameters
                .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                .Add("@UserCName", SqlDbType.VarChar).Value = m_sUserCName
                .Add("@Email", SqlDbType.VarChar).Value = m_sEmail
                .Add("@SFZ", SqlDbType.VarChar).Value = m_sSFZ
                .Add("@BGDH", SqlDbType.VarChar).Value = m_sBGDH
                .Add("@JTDH", SqlDbType.VarChar).Value = m_sJTDH
                .Add("@YDDH", SqlDbType.VarChar).Value = m_sYDDH
                .Add("@GZDW", SqlDbType.VarChar).Value = m_sGZDW
                .Add("@DWDZ", SqlDbType.VarChar).Value = m_sDWDZ
                .Add("@DWYB", SqlDbType.VarChar).Value = m_sDWYB
                .Add("@SZBM", SqlDbType.VarChar).Value = m_sSZBM
                .Add("@DRZW", SqlDbType.VarChar).Value = m_sDRZW
                .Add("@JTDZ", SqlDbType.VarChar).Value = m_sJTDZ
                .Add("@JTYB", SqlDbType.VarChar).Value = m_sJTYB
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
                .Add("@CateGoryID", SqlDbType.Int).Value = m_iCateGoryID
                .Add("@XingBie", SqlDbType.VarChar).Value = m_sXingBie
                ' The DateTime parameter is given the stored String, so the text written by the
                ' setter is read back as a date when the parameters are sent. If BirthDay was
                ' never set, the value is Nothing rather than a date.
                .Add("@BirthDay", SqlDbType.DateTime).Value = m_sBirthDay
            End With
            ' The DataTable comes only from handing the return variable to cmmEnd along with 1 and
            ' 0.
            cmmEnd(AddRegUser, 1, 0)
        End Function

    End Class
End Module
