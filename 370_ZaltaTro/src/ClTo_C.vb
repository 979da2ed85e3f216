' Groups small classes that each send one database call. The property values sit in private
' fields, and the call function passes a name to cmmStar, adds one typed parameter per field to
' cmmdata, and returns the DataTable or Integer that cmmEnd fills. Cls_ConnectDb instead builds
' and opens the SqlConnection these functions take, retries against a SQLEXPRESS instance and logs
' on failure. Its login is kept in the web session when one exists, so every instance in that
' session shares one user and password. Cls_ChangeUserID sends nothing itself and forwards to a
' Cls_IsUserName instance.
Imports System.Web
Public Module ClTo_C
	Public Class Cls_CancelMailAgent
		Inherits ClsAcNew
		Dim m_iCUID As Integer
		Public Property CUID() As Integer
			Get
				Return m_iCUID
			End Get
			Set(ByVal Value As Integer)
				m_iCUID = Value
			End Set
		End Property
		Function CancelMailAgent(ByVal cnndata As SqlClient.SqlConnection) As DataTable
			Dim dt As DataTable
			cmmStar(cnndata, "CancelMailAgent")
			cmmdata.Parameters.Add("@CUID", SqlDbType.Int).Value = m_iCUID
			cmmEnd(dt, 1, 0)
			return dt
		End Function
	End Class
	Public Class Cls_ChValue
		Inherits ClsAcNex
		Dim m_iUID As Integer
		Public Property UID() As Integer
			Get
				Return m_iUID
			End Get
			Set(ByVal Value As Integer)
				m_iUID = Value
			End Set
		End Property
		Dim m_sPsw As String
		Public Property Psw() As String
			Get
				Return m_sPsw
			End Get
			Set(ByVal Value As String)
				m_sPsw = Value
			End Set
		End Property
		Dim m_sVCardNo As String
		Public Property VCardNo() As String
			Get
				Return m_sVCardNo
			End Get
			Set(ByVal Value As String)
				m_sVCardNo = Value
			End Set
		End Property
		Dim m_sVCardPw As String
		Public Property VCardPw() As String
			Get
				Return m_sVCardPw
			End Get
			Set(ByVal Value As String)
				m_sVCardPw = Value
			End Set
		End Property
		Dim m_sSheQuName As String
		Public Property SheQuName() As String
			Get
				Return m_sSheQuName
			End Get
			Set(ByVal Value As String)
				m_sSheQuName = Value
			End Set
		End Property
		Dim m_iValue As Integer
		Public Property Value() As Integer
			Get
				Return m_iValue
			End Get
			Set(ByVal Value As Integer)
				m_iValue = Value
			End Set
		End Property
		Dim m_iSize As Integer
		Public Property Size() As Integer
			Get
				Return m_iSize
			End Get
			Set(ByVal Value As Integer)
				m_iSize = Value
			End Set
		End Property
		Dim m_sDescription As String
		Public Property Description() As String
			Get
				Return m_sDescription
			End Get
			Set(ByVal Value As String)
				m_sDescription = Value
			End Set
		End Property
		''' <summary>
		''' Sends all eight fields in one call; string fields that were never set go as Nothing, and
		''' Value, though held as an Integer, is sent typed as Decimal.
		''' </summary>
		Function ChValue(ByRef cnndata As SqlClient.SqlConnection) As DataTable
			Dim dt As DataTable
			cmmStar(cnndata, "ChValue")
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
			cmmEnd(dt, 1, 0, 999)
			return dt
		End Function
	End Class
	Public Class Cls_ClearAuthor
		Inherits ClsAcNew
		Dim m_iID As Integer
		Public Property ID() As Integer
			Get
				Return m_iID
			End Get
			Set(ByVal Value As Integer)
				m_iID = Value
			End Set
		End Property
		Function ClearAuthor(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearAuthor")
			cmmdata.Parameters.Add("@ID", SqlDbType.VarChar).Value = m_iID
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearBGQX
		Inherits ClsAcNew
		Dim m_iID As Integer
		Public Property ID() As Integer
			Get
				Return m_iID
			End Get
			Set(ByVal Value As Integer)
				m_iID = Value
			End Set
		End Property
		Function ClearBGQX(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearBGQX")
			cmmdata.Parameters.Add("@ID", SqlDbType.VarChar).Value = m_iID
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearCatalog
		Inherits ClsAcNec
		Dim m_iPreserveRoot As Short
		Public Property PreserveRoot() As Short
			Get
				Return m_iPreserveRoot
			End Get
			Set(ByVal Value As Short)
				m_iPreserveRoot = Value
			End Set
		End Property
		Dim m_sPara As String
		Public Property Para() As String
			Get
				Return m_sPara
			End Get
			Set(ByVal Value As String)
				m_sPara = Value
			End Set
		End Property
		Function ClearCatalog(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearCatalog")
			cmmdata.Parameters.Add("@PreserveRoot", SqlDbType.SmallInt).Value = m_iPreserveRoot
			cmmdata.Parameters.Add("@Para", SqlDbType.VarChar).Value = m_sPara
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearFiles
		Inherits ClsAcNew
		Dim m_sState As String
		Public Property State() As String
			Get
				Return m_sState
			End Get
			Set(ByVal Value As String)
				m_sState = Value
			End Set
		End Property
		Function ClearFiles(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearFiles")
			' @State is output only, limited to 10 characters, and nothing is sent in, so the
			' State property is not an input and only reports the outcome after the call.
			cmmdata.Parameters.Add("@State", SqlDbType.VarChar, 10).Direction = ParameterDirection.Output
			cmmEnd(i, 1, 0)
			' A nonzero result copies the output text into State; a result of 0 leaves the output
			' unread and sets State to "Fail", whatever the procedure wrote.
			If i Then
				m_sState = cmmdata.Parameters("@State").Value
			Else
				m_sState = "Fail"
			End If
			return i
		End Function
	End Class
	Public Class Cls_ClearFLH
		Inherits ClsAcNew
		Dim m_sFLH As String
		Public Property FLH() As String
			Get
				Return m_sFLH
			End Get
			Set(ByVal Value As String)
				m_sFLH = Value
			End Set
		End Property
		Function ClearFLH(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearFLH")
			cmmdata.Parameters.Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearGeog
		Inherits ClsAcNew
		Dim m_sGeogID As String
		Public Property GeogID() As String
			Get
				Return m_sGeogID
			End Get
			Set(ByVal Value As String)
				m_sGeogID = Value
			End Set
		End Property
		Function ClearGeog(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearGeog")
			cmmdata.Parameters.Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearGroupMembers
		Inherits ClsAcNew
		Dim m_iGroupUid As Integer
		Public Property GroupUid() As Integer
			Get
				Return m_iGroupUid
			End Get
			Set(ByVal Value As Integer)
				m_iGroupUid = Value
			End Set
		End Property
		Dim m_iMemberUid As Integer
		Public Property MemberUid() As Integer
			Get
				Return m_iMemberUid
			End Get
			Set(ByVal Value As Integer)
				m_iMemberUid = Value
			End Set
		End Property
		Function ClearGroupMembers(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearGroupMembers")
			With cmmdata.Parameters
				.Add("@GroupUid", SqlDbType.Int).Value = m_iGroupUid
				.Add("@MemberUid", SqlDbType.Int).Value = m_iMemberUid
			End With
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearMj
		Inherits ClsAcNew
		Dim m_iMjID As Integer
		Public Property MjID() As Integer
			Get
				Return m_iMjID
			End Get
			Set(ByVal Value As Integer)
				m_iMjID = Value
			End Set
		End Property
		Function ClearMj(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearMj")
			cmmdata.Parameters.Add("@MjID", SqlDbType.VarChar).Value = m_iMjID
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearOtherField
		Inherits ClsAcNec
		''' <summary>
		''' -1 marks the sequence as not set, so an object whose Sequence is never assigned sends
		''' NULL.
		''' </summary>
		Dim m_iSequence As Integer = -1
		Public Property Sequence() As Integer
			Get
				Return m_iSequence
			End Get
			Set(ByVal Value As Integer)
				m_iSequence = Value
			End Set
		End Property
		Function ClearOtherField(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearOtherField")
			' IIf picks DBNull when Sequence is -1 and the number otherwise. For example, Sequence
			' = 4 sends 4, while an untouched object sends NULL, so a real value of -1 cannot be
			' sent.
			cmmdata.Parameters.Add("@Sequence", SqlDbType.Int).Value = IIf(m_iSequence = -1, DBNull.Value, m_iSequence)
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearQZH
		Inherits ClsAcNew
		Dim m_sQZH As String
		Public Property QZH() As String
			Get
				Return m_sQZH
			End Get
			Set(ByVal Value As String)
				m_sQZH = Value
			End Set
		End Property
		Function ClearQZH(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearQZH")
			cmmdata.Parameters.Add("@QZH", SqlDbType.VarChar).Value = m_sQZH
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearRole
		Inherits ClsAcNew
		Dim m_iID As Integer
		Public Property ID() As Integer
			Get
				Return m_iID
			End Get
			Set(ByVal Value As Integer)
				m_iID = Value
			End Set
		End Property
		Function ClearRole(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearRole")
			cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearQuatatix_Sys
		Inherits ClsAcNew
		Dim m_sInfoName As String
		Public Property InfoName() As String
			Get
				Return m_sInfoName
			End Get
			Set(ByVal Value As String)
				m_sInfoName = Value
			End Set
		End Property
		Function ClearQuatatix_Sys(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearQuatatix_Sys")
			cmmdata.Parameters.Add("@InfoName", SqlDbType.VarChar).Value = m_sInfoName
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearUserRight
		Inherits ClsAcNec
		Dim m_iUid As Integer
		Public Property Uid() As Integer
			Get
				Return m_iUid
			End Get
			Set(ByVal Value As Integer)
				m_iUid = Value
			End Set
		End Property
		Function ClearUserRight(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearUserRight")
			cmmdata.Parameters.Add("@Uid", SqlDbType.Int).Value = m_iUid
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ClearZTC
		Inherits ClsAcNew
		Dim m_sZTCID As String
		Public Property ZTCID() As String
			Get
				Return m_sZTCID
			End Get
			Set(ByVal Value As String)
				m_sZTCID = Value
			End Set
		End Property
		Function ClearZTC(ByRef cnndata As SqlClient.SqlConnection) As Integer
			Dim i As Integer
			cmmStar(cnndata, "ClearZTC")
			cmmdata.Parameters.Add("@ZTCID", SqlDbType.VarChar).Value = m_sZTCID
			cmmEnd(i, 1, 0)
			return i
		End Function
	End Class
	Public Class Cls_ConnectDb
		Dim m_sServerName As String
		Public Property ServerName() As String
			Get
				Return m_sServerName
			End Get
			Set(ByVal Value As String)
				' Square brackets are removed, so "[SRV01]" is stored as "SRV01", ready for
				' Connect to compare with the computer name and use as a data source. Value must
				' not be Nothing, since Replace is called on it.
				m_sServerName = Value.Replace("[", "").Replace("]", "")
			End Set
		End Property
		Dim m_sDatabaseName As String
		Public Property DatabaseName() As String
			Get
				Return m_sDatabaseName
			End Get
			Set(ByVal Value As String)
				m_sDatabaseName = Value
			End Set
		End Property
		Public Property User_uid() As String
			Get
				' Outside a request with a session (the SMS scheduler's threads, a desktop program),
				' the login set on this object is used.
				If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing Then Return m_sUser_uid
				' Within a session, the Role_Usr entry wins over the field, and a missing entry
				' reads as the empty string, which Connect treats as having no SQL login.
				Return IIf(HttpContext.Current.Session("Role_Usr") Is Nothing, "", HttpContext.Current.Session("Role_Usr"))
			End Get
			Set(ByVal value As String)
				m_sUser_uid = value
				' Writing also updates the session, so every other instance in the same session
				' reads this login too.
				If HttpContext.Current IsNot Nothing AndAlso HttpContext.Current.Session IsNot Nothing Then HttpContext.Current.Session("Role_Usr") = value
			End Set
		End Property
		Dim m_sUser_uid As String, m_sUser_Pwd As String
		''' <summary>
		''' Works like User_uid, backed by the Role_Pwd session entry and the m_sUser_Pwd field.
		''' </summary>
		Public Property User_Pwd() As String
			Get
				If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing Then Return m_sUser_Pwd
				Return IIf(HttpContext.Current.Session("Role_Pwd") Is Nothing, "", HttpContext.Current.Session("Role_Pwd"))
			End Get
			Set(ByVal value As String)
				m_sUser_Pwd = value
				If HttpContext.Current IsNot Nothing AndAlso HttpContext.Current.Session IsNot Nothing Then HttpContext.Current.Session("Role_Pwd") = value
			End Set
		End Property
		Public ReadOnly Property ProErrDes() As String
			Get
				' Returns the message Connect stored under m_sErr after a failed connection; a
				' missing entry comes back as Nothing. It needs a current request, because
				' HttpContext.Current is read here without a check.
				If Not IsDBNull(HttpContext.Current.Session("m_sErr")) Then
					Return HttpContext.Current.Session("m_sErr")
				Else
					Return Nothing
				End If
			End Get
		End Property
		''' <summary>
		''' Hides password values before a connection string is logged. A pwd or password key in any
		''' case, followed by =, then a double-quoted value (with doubled quotes inside), a
		''' single-quoted value or text up to the next semicolon, becomes key=***. For example
		''' "Server=s;Password='a;b';Database=d" becomes "Server=s;Password=***;Database=d", and the
		''' key keeps its own spelling because $1 is reused. Nothing is returned as Nothing.
		''' </summary>
		Private Function MaskPwd(ByVal cnnstr As String) As String
			If cnnstr Is Nothing Then Return cnnstr
			Return System.Text.RegularExpressions.Regex.Replace(cnnstr, "(pwd|password)\s*=\s*(""([^""]|"""")*""|'([^']|'')*'|[^;]*)", "$1=***", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
		End Function
		''' <summary>
		''' Opens and returns a connection, or Nothing when every attempt fails. The first attempt
		''' uses one of three strings: integrated security when the server is this computer and no
		''' login is set, the caller's conStr when given, or one built from the properties. On
		''' failure there is at most one retry against the SQLEXPRESS named instance of the same
		''' server.
		''' </summary>
		Function Connect(Optional ByVal conStr As String = Nothing) As SqlClient.SqlConnection
			Dim scn As SqlClient.SqlConnection
			Dim cnnstr As String
			Dim csb As New SqlClient.SqlConnectionStringBuilder()
			' The builder is filled before the Try because the SQLEXPRESS retry reuses it; a
			' Nothing login, password or database name becomes empty text first.
			csb.PacketSize = 4096 : csb.UserID = If(User_uid, "") : csb.Password = If(User_Pwd, "") : csb.PersistSecurityInfo = False : csb.InitialCatalog = If(m_sDatabaseName, "")
			Try
				' The name comparison ignores case, so server "dbhost" on a computer named
				' "DBHOST" with User_uid "" takes the SSPI branch. A Nothing server name makes
				' ToUpper throw, which lands in the Catch below.
				If System.Windows.Forms.SystemInformation.ComputerName.ToUpper = m_sServerName.ToUpper And User_uid = "" Then
					cnnstr = "workstation id=" & m_sServerName & ";packet size=4096;integrated security=SSPI;data source=" & m_sServerName & ";persist security info=False;initial catalog=" & m_sDatabaseName
				Else
					If conStr Is Nothing Then
						csb.DataSource = m_sServerName
						cnnstr = csb.ConnectionString
					Else
						' A supplied conStr is used as it stands, so the login and database
						' properties do not apply to it.
						cnnstr = conStr
					End If
				End If
                scn = New SqlClient.SqlConnection(cnnstr)
                scn.Open()
                Return scn
			Catch ex As Exception
				Dim errorstring As String = Err.Description & vbCrLf & cnnstr
				' The retry runs only when the OS major version is above 5, and it always uses the
				' builder's string with the SQL login, even if the first attempt used SSPI or
				' conStr.
				If Environment.OSVersion.Version.Major > 5 Then
					csb.DataSource = m_sServerName & "\SQLEXPRESS"
					cnnstr = csb.ConnectionString
                    scn = New SqlClient.SqlConnection(cnnstr)
					Try
						scn.Open()
						Return scn
					Catch e As Exception
						' A second failure replaces the first message, so only the retry's
						' description and string are kept.
						errorstring = vbCrLf & Err.Description & vbCrLf & cnnstr
					End Try
				End If
				' conStr is reused to hold the current time as text, which labels this failure's
				' entries in the log.
				conStr = Now
				' Outside a request (the SMS scheduler, a desktop program) there is neither session nor
				' log folder: Nothing is returned.
				If HttpContext.Current Is Nothing OrElse HttpContext.Current.Session Is Nothing Then Return Nothing
				' Stored here so that ProErrDes can read it later in the same session.
				HttpContext.Current.Session("m_sErr") = errorstring
                ' Entries go to one file per day under ErrLog in the application folder, with the
                ' short date's slashes turned into dashes so the date can form a file name. The
                ' function then ends without a Return and so yields Nothing.
                WritePrivateProfileStringw(conStr, "ConnectDb连接错误", Err.Description, _
                    HttpContext.Current.Request.PhysicalApplicationPath & "\ErrLog\Err_" & Now.ToShortDateString.Replace("/", "-") & ".err")
                ' The logged connection string passes through MaskPwd so that no password value is
                ' written.
                WritePrivateProfileStringw(conStr, "连接字符串", MaskPwd(cnnstr), _
                    HttpContext.Current.Request.PhysicalApplicationPath & "\ErrLog\Err_" & Now.ToShortDateString.Replace("/", "-") & ".err")
			End Try
		End Function
	End Class
	Public Class Cls_CopyCatalog
		Inherits ClsAcNew
		Dim m_sFromServerName As String
		Public Property FromServerName() As String
			Get
				Return m_sFromServerName
			End Get
			Set(ByVal Value As String)
				m_sFromServerName = Value
			End Set
		End Property
		Dim m_sFromDatabaseName As String
		Public Property FromDatabaseName() As String
			Get
				Return m_sFromDatabaseName
			End Get
			Set(ByVal Value As String)
				m_sFromDatabaseName = Value
			End Set
		End Property
		Dim m_iFromCID As Integer
		Public Property FromCID() As Integer
			Get
				Return m_iFromCID
			End Get
			Set(ByVal Value As Integer)
				m_iFromCID = Value
			End Set
		End Property
		Dim m_iToFolderID As Integer
		Public Property ToFolderID() As Integer
			Get
				Return m_iToFolderID
			End Get
			Set(ByVal Value As Integer)
				m_iToFolderID = Value
			End Set
		End Property
		''' <summary>
		''' Sends the source server and database names with the source CID and the target folder ID,
		''' and returns the DataTable that cmmEnd fills.
		''' </summary>
		Function CopyCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
			Dim dt As DataTable
			cmmStar(cnndata, "CopyCatalog")
			With cmmdata.Parameters
				.Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
				.Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
				.Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
				.Add("@ToFolderID", SqlDbType.Int).Value = m_iToFolderID
			End With
			cmmEnd(dt, 1, 0)
			return dt
		End Function
	End Class
	Public Class Cls_ChangeUserID
		''' <summary>
		''' Holds the login data; the class keeps no fields of its own, and both of its properties
		''' read and write this object.
		''' </summary>
		Private cisusername As New ClTo_I.Cls_IsUserName
		Public Property UserName() As String
			Get
				Return cisusername.UserName
			End Get
			Set(ByVal Value As String)
				cisusername.UserName = Value
			End Set
		End Property
		Public Property Password() As String
			Get
				Return cisusername.Password
			End Get
			Set(ByVal Value As String)
				cisusername.Password = Value
			End Set
		End Property
		Function ChangeUserID(ByRef cnndata As SqlClient.SqlConnection) As Integer
			' Sends no call of its own: the result is whatever IsUserName returns for the stored
			' name and password on the given connection.
			Return cisusername.IsUserName(cnndata)
		End Function
	End Class
End Module
