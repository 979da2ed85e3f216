' Wraps SQL Server stored procedures in small classes, one procedure per class, grouped into three
' modules. Each class keeps its inputs in private fields set through properties. Its action method
' calls the inherited cmmStar with the connection and procedure name, adds one parameter per field
' to the inherited cmmdata, then calls the inherited cmmEnd with the method's own return variable.
' Output parameters are read back only when that variable is nonzero after cmmEnd. Callers must
' therefore set the properties before calling the method, and Option Strict Off lets the implicit
' numeric, Boolean and Object conversions throughout compile.
Option Strict Off
Imports Microsoft.VisualBasic.ControlChars
''' <summary>
''' Groups the classes whose methods read at least one output parameter back from their procedure;
''' since module members are promoted, each class can be named with or without ClTo_I.
''' </summary>
Public Module ClTo_I
	''' <summary>
	''' Sends six inputs to IsCopyToCurr and also keeps the last output it read in CopyToCurr.
	''' </summary>
	Public Class Cls_IsCopyToCurr
           Inherits ClToMod.ClsAcNex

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

		''' <summary>
		''' Read-only; only IsCopyToCurr writes the backing field, and a call whose status is zero
		''' leaves the earlier value in place.
		''' </summary>
		Public ReadOnly Property CopyToCurr() As Short
			Get
				CopyToCurr = m_iIsCopyToCurr
			End Get
		End Property

		''' <summary>
		''' Example: if cmmEnd leaves 1 and the procedure outputs 0, the method returns 0 and caches
		''' 0; if cmmEnd leaves 0, the output is not read, 0 is returned and the cache keeps its old
		''' value.
		''' </summary>
		Public Function IsCopyToCurr(ByRef cnndata As SqlClient.SqlConnection) As Integer

			' cmmStar runs before any parameter is added to cmmdata, and cmmEnd only after all are
			' added; every method in this document keeps that order.
			cmmStar(cnndata, "IsCopyToCurr")

			With cmmdata.Parameters
				' String inputs go as VarChar with no size, so ADO.NET sizes each one from the
				' assigned string; the password travels under the name @Pslwd.
				.Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
				.Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
				.Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
				.Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
				.Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
				.Add("@ToFolderID", SqlDbType.Int).Value = m_iToFolderID
				' Output only: no Value is set here, and the result is read through .Item after
				' cmmEnd.
				.Add("@IsCopyToCurr", SqlDbType.Int).Direction = ParameterDirection.Output

				cmmEnd(IsCopyToCurr, 1, 0)

				' Under Option Strict Off the Integer converts to Boolean, so any nonzero value,
				' not only 1, takes this branch.
				If IsCopyToCurr Then
					IsCopyToCurr = .Item("@IsCopyToCurr").Value
					' The Integer result is narrowed into a Short implicitly; a value outside the
					' Short range raises an overflow here.
					m_iIsCopyToCurr = IsCopyToCurr
				End If
			End With

		End Function

		''' <summary>
		''' Backing fields start as Nothing for strings and 0 for numbers, and are sent that way if
		''' their properties are never set.
		''' </summary>
		Private m_sUserName As String
		Private m_sPassword As String
		Private m_sFromServerName As String
		Private m_sFromDatabaseName As String
		Private m_iFromCID As Integer
		Private m_iToFolderID As Integer
		Private m_iIsCopyToCurr As Short

	End Class


	''' <summary>
	''' Sends only the credentials and one CID, declares a TinyInt output and keeps no copy of the
	''' result.
	''' </summary>
	Public Class Cls_IsCopyCurrTo
           Inherits ClToMod.ClsAcNex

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

		Public Property CID() As Integer
			Get
				CID = m_iCID
			End Get
			Set(ByVal Value As Integer)
				m_iCID = Value
			End Set
		End Property

		Public Function IsCopyCurrTo(ByRef cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "IsCopyCurrTo")

			With cmmdata.Parameters
				.Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
				.Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
				.Add("@CID", SqlDbType.Int).Value = m_iCID
				.Add("@IsCopyCurrTo", SqlDbType.TinyInt).Direction = ParameterDirection.Output

				cmmEnd(IsCopyCurrTo, 1, 0)

				If IsCopyCurrTo Then
					IsCopyCurrTo = .Item("@IsCopyCurrTo").Value
				End If
			End With

		End Function

		Private m_sUserName As String
		Private m_sPassword As String
		Private m_iCID As Integer

	End Class


	''' <summary>
	''' Follows the Cls_IsCopyToCurr pattern, but adds a target CID and a State, and caches a
	''' SmallInt output in MoveToCurr.
	''' </summary>
	Public Class Cls_IsMoveToCurr
           Inherits ClToMod.ClsAcNex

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


		Public Property ToCID() As Integer
			Get
				ToCID = m_iToCID
			End Get
			Set(ByVal Value As Integer)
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

		Public Function IsMoveToCurr(ByRef cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "IsMoveToCurr")

			With cmmdata.Parameters
                   .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                   .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
				.Add("@FromServerName", SqlDbType.VarChar).Value = m_sFromServerName
				.Add("@FromDatabaseName", SqlDbType.VarChar).Value = m_sFromDatabaseName
				.Add("@FromCID", SqlDbType.Int).Value = m_iFromCID
				.Add("@ToCID", SqlDbType.Int).Value = m_iToCID
				' The Short field matches SmallInt exactly, so no narrowing happens on the way in.
				.Add("@State", SqlDbType.SmallInt).Value = m_iState
				.Add("@IsMoveToCurr", SqlDbType.SmallInt).Direction = ParameterDirection.Output

				' This is the one call in the document that passes 2 and 3 to cmmEnd instead of 1
				' and 0.
				cmmEnd(IsMoveToCurr, 2, 3)

				If IsMoveToCurr Then
					IsMoveToCurr = .Item("@IsMoveToCurr").Value
					' The cache changes only on the nonzero path, as in Cls_IsCopyToCurr.
					m_iIsMoveToCurr = IsMoveToCurr
				End If
			End With

		End Function


		Private m_sUserName As String
		Private m_sPassword As String
		Private m_sFromServerName As String
		Private m_sFromDatabaseName As String
		Private m_iFromCID As Integer
		Private m_iToCID As Integer
		Private m_iState As Short
		Private m_iIsMoveToCurr As Short

	End Class


	''' <summary>
	''' Has the same shape as Cls_IsCopyCurrTo but uses its own procedure and output name; the
	''' result is not cached.
	''' </summary>
	Public Class Cls_IsMoveCurrTo
           Inherits ClToMod.ClsAcNex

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

		Public Property CID() As Integer
			Get
				CID = m_iCID
			End Get
			Set(ByVal Value As Integer)
				m_iCID = Value
			End Set
		End Property

		Public Function IsMoveCurrTo(ByRef cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "IsMoveCurrTo")

			With cmmdata.Parameters
				.Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
				.Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
				.Add("@CID", SqlDbType.Int).Value = m_iCID
				.Add("@IsMoveCurrTo", SqlDbType.TinyInt).Direction = ParameterDirection.Output

				cmmEnd(IsMoveCurrTo, 1, 0)

				If IsMoveCurrTo Then
					IsMoveCurrTo = .Item("@IsMoveCurrTo").Value
				End If
			End With

		End Function

		Private m_sUserName As String
		Private m_sPassword As String
		Private m_iCID As Integer

	End Class

	Public Class Cls_IsGeogID
           Inherits ClToMod.ClsAcNex

           Public Property GeogID() As String
			Get
				GeogID = m_sGeogID
			End Get
			Set(ByVal Value As String)
				m_sGeogID = Value
			End Set
		End Property

		Public Function IsGeogID(ByRef cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "IsGeogID")

			With cmmdata.Parameters
				.Add("@GeogID", SqlDbType.VarChar).Value = m_sGeogID
				.Add("@IsGeogID", SqlDbType.TinyInt).Direction = ParameterDirection.Output

				cmmEnd(IsGeogID, 1, 0)

				If IsGeogID Then
					IsGeogID = .Item("@IsGeogID").Value
				End If
			End With

		End Function

		Private m_sGeogID As String

	End Class

       Public Class Cls_IsProcessed
           Inherits ClToMod.ClsAcNex

           Public Property CID() As Integer
               Get
                   CID = m_iCID
               End Get
               Set(ByVal Value As Integer)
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

           Public Function IsProcessed(ByRef cnndata As SqlClient.SqlConnection) As Integer

               cmmStar(cnndata, "IsProcessed")

               With cmmdata.Parameters
                   .Add("@CID", SqlDbType.Int).Value = m_iCID
                   ' Batch is Short and the parameter is SmallInt, so every value the property
                   ' accepts fits.
                   .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                   .Add("@IsProcessed", SqlDbType.TinyInt).Direction = ParameterDirection.Output

                   cmmEnd(IsProcessed, 1, 0)

                   If IsProcessed Then
                       IsProcessed = .Item("@IsProcessed").Value
                   End If
               End With

           End Function

           Private m_iCID As Integer
           Private m_iBatch As Short

       End Class

       ''' <summary>
       ''' This is the only class in ClTo_I whose method returns text instead of a number.
       ''' </summary>
       Public Class Cls_IsDJBL
           Inherits ClToMod.ClsAcNex

           Public Property CID() As Integer
               Get
                   CID = m_iCID
               End Get
               Set(ByVal Value As Integer)
                   m_iCID = Value
               End Set
           End Property

           ''' <summary>
           ''' A local Integer takes the status from cmmEnd because the function's own result is a
           ''' String; when the status is zero the function returns Nothing, the String default.
           ''' </summary>
           Public Function IsDJBL(ByRef cnndata As SqlClient.SqlConnection) As String
               Dim iIsDJBL As Integer

               cmmStar(cnndata, "IsDJBL")

               With cmmdata.Parameters
                   .Add("@CID", SqlDbType.Int).Value = m_iCID
                   ' ADO.NET needs an explicit size on a VarChar output to receive text; 255 is
                   ' the most characters @Rela can bring back.
                   .Add("@Rela", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output

                   cmmEnd(iIsDJBL, 1, 0)

                   If iIsDJBL Then
                       IsDJBL = .Item("@Rela").Value
                   End If
               End With

           End Function

           Private m_iCID As Integer

       End Class

	Public Class Cls_IsArc
           Inherits ClToMod.ClsAcNex

           Public Property CID() As Integer
			Get
				CID = m_iCID
			End Get
			Set(ByVal Value As Integer)
				m_iCID = Value
			End Set
		End Property

		Public Function IsArc(ByRef cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "IsArc")

			With cmmdata.Parameters
				.Add("@CID", SqlDbType.Int).Value = m_iCID
				.Add("@IsArc", SqlDbType.TinyInt).Direction = ParameterDirection.Output

				cmmEnd(IsArc, 1, 0)

				If IsArc Then
					IsArc = .Item("@IsArc").Value
				End If
			End With

		End Function

		Private m_iCID As Integer

	End Class

	''' <summary>
	''' Sends the credentials and an optional RPW, and gets back a user ID as the return value plus
	''' a UPW string kept for the UPW property.
	''' </summary>
	Public Class Cls_IsUserName
           Inherits ClToMod.ClsAcNex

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

		Public Function IsUserName(ByRef cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "isusername")

			With cmmdata.Parameters
                   .Add("@UserName", SqlDbType.VarChar).Value = m_sUserName
                   .Add("@Pslwd", SqlDbType.VarChar).Value = m_sPassword
                   .Add("@UserID", SqlDbType.Int).Direction = ParameterDirection.Output
				' An empty RPW goes as SQL NULL; because VB's = treats Nothing as equal to "", an
				' RPW that was never set is also sent as NULL.
				.Add("@RPW", SqlDbType.VarChar).Value = IIf(m_sRPW = "", DBNull.Value, m_sRPW)
                   ' The size is required for a VarChar output; at most 100 characters of UPW come
                   ' back.
                   .Add("@UPW", SqlDbType.VarChar, 100).Direction = ParameterDirection.Output

				cmmEnd(IsUserName, 1, 0)

				' UPW is refreshed on every call, even when the status is zero, and a NULL output
				' becomes an empty string.
				m_sUPW = IIf(IsDBNull(.Item("@UPW").Value), "", .Item("@UPW").Value)

				If IsUserName Then
					' The return value becomes the @UserID output, so the caller gets an ID rather
					' than a flag; a zero status returns 0.
					IsUserName = .Item("@UserID").Value
				End If
			End With

		End Function

		Private m_sUserName As String
		Private m_sPassword As String
		Private m_sRPW As String
		Private m_sUPW As String

	End Class

	''' <summary>
	''' Inherits ClsAcNew rather than ClsAcNex and adds no input of its own; the output flag is the
	''' only parameter.
	''' </summary>
	Public Class Cls_IsUser
           Inherits ClToMod.ClsAcNew

           Public Function IsUser(ByRef cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "IsUser")

			With cmmdata.Parameters
				.Add("@IsUser", SqlDbType.TinyInt).Direction = ParameterDirection.Output

				cmmEnd(IsUser, 1, 0)

				If IsUser Then
					IsUser = .Item("@IsUser").Value
				End If
			End With
		End Function

	End Class


       Public Class Cls_IsSysAdmin
           Inherits ClToMod.ClsAcNew

           Public Function IsSysAdmin(ByRef cnndata As SqlClient.SqlConnection) As Integer

               cmmStar(cnndata, "issysadmin")

               With cmmdata.Parameters
                   .Add("@IsSysA", SqlDbType.TinyInt).Direction = ParameterDirection.Output

                   cmmEnd(IsSysAdmin, 1, 0)

                   If IsSysAdmin Then
                       IsSysAdmin = .Item("@IsSysA").Value
                   End If
               End With
           End Function

       End Class
End Module

''' <summary>
''' Holds one class that attaches database files through SQL Server's system procedure sp_attach_db.
''' </summary>
Public Module ClTo_L
       Public Class Cls_LinkDB
           Inherits ClToMod.ClsAcNex

           Public Property DatabaseName() As String
			Get
				DatabaseName = m_sDatabaseName
			End Get
			Set(ByVal Value As String)
				m_sDatabaseName = Value
			End Set
		End Property

		Public Property DB_DataFile() As String
			Get
				DB_DataFile = m_sDB_DataFile
			End Get
			Set(ByVal Value As String)
				m_sDB_DataFile = Value
			End Set
		End Property

		Public Property DB_LogFile() As String
			Get
				DB_LogFile = m_sDB_LogFile
			End Get
			Set(ByVal Value As String)
				m_sDB_LogFile = Value
			End Set
		End Property

           Public Function LinkDB(ByRef cnndata As SqlClient.SqlConnection) As Integer

               cmmStar(cnndata, "sp_attach_db")

               With cmmdata.Parameters
                   .Add("@dbname", SqlDbType.VarChar).Value = m_sDatabaseName
                   .Add("@filename1", SqlDbType.VarChar).Value = m_sDB_DataFile
                   .Add("@filename2", SqlDbType.VarChar).Value = m_sDB_LogFile
               End With

               cmmEnd(LinkDB, 1, 0)

           End Function

           Private m_sDatabaseName As String
           Private m_sDB_DataFile As String
           Private m_sDB_LogFile As String

       End Class

End Module

''' <summary>
''' Holds classes that run the batch mail procedures, move catalog entries and load menu rights.
''' </summary>
Public Module ClTo_M


	''' <summary>
	''' Runs MailToFiles for one batch number and returns only the status from cmmEnd.
	''' </summary>
	Public Class Cls_MailToFiles
           Inherits ClToMod.ClsAcNec

           Public Property Batch() As Short
			Get
				Batch = m_iBatch
			End Get
			Set(ByVal Value As Short)
				m_iBatch = Value
			End Set
		End Property

		''' <summary>
		''' The connection is taken ByVal here, while ClTo_I uses ByRef; for a reference type this
		''' only stops the method from replacing the caller's variable.
		''' </summary>
		Public Function MailToFiles(ByVal cnndata As SqlClient.SqlConnection) As Integer

			cmmStar(cnndata, "MailToFiles")

			cmmdata.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch

			cmmEnd(MailToFiles, 1, 0)

		End Function

		Private m_iBatch As Integer


	End Class

	''' <summary>
	''' The procedure actually run is MailToCatalog, not one named after the class.
	''' </summary>
	Public Class Cls_MailToInbox
           Inherits ClToMod.ClsAcNec

           Public Property Batch() As Short
               Get
                   Batch = m_iBatch
               End Get
               Set(ByVal Value As Short)
                   m_iBatch = Value
               End Set
           End Property

           Public Function MailToInbox(ByVal cnndata As SqlClient.SqlConnection) As Integer

               cmmStar(cnndata, "MailToCatalog")

               cmmdata.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch

               cmmEnd(MailToInbox, 1, 0)

           End Function

           Private m_iBatch As Short


       End Class

       ''' <summary>
       ''' Runs Mail_Attach_Append for a batch and returns a DataTable, with the inherited password
       ''' temporarily carrying OtCID.
       ''' </summary>
       Public Class Cls_Mail_Attach_Append
           Inherits ClToMod.ClsAcNec

           Public Property Batch() As Short
               Get
                   Batch = m_iBatch
               End Get
               Set(ByVal Value As Short)
                   m_iBatch = Value
               End Set
           End Property

           Public Property Para() As Short
               Get
                   Para = m_iPara
               End Get
               Set(ByVal Value As Short)
                   m_iPara = Value
               End Set
           End Property

           Public Property OtCID() As Integer
               Get
                   OtCID = m_iOtCID
               End Get
               Set(ByVal value As Integer)
                   m_iOtCID = value
               End Set
           End Property

           Public Property OldBatch() As Short
               Get
                   OldBatch = m_iOldBatch
               End Get
               Set(ByVal Value As Short)
                   m_iOldBatch = Value
               End Set
           End Property

           ''' <summary>
           ''' The DataTable return variable is handed to cmmEnd just as the Integer methods hand
           ''' theirs, so the caller gets whatever table cmmEnd leaves there.
           ''' </summary>
           Public Function Mail_Attach_Append(ByVal cnndata As SqlClient.SqlConnection) As DataTable
               ' m_sPassword is inherited; saving it here confines the suffix below to this one
               ' call.
               Dim tmp_sPassword As String
               tmp_sPassword = Me.m_sPassword
               If m_iOtCID > 0 Then
                   ' Example: a stored password "pw" with OtCID 42 becomes "pw,###42" from before
                   ' cmmStar until after cmmEnd; with an OtCID of 0 or less it stays "pw".
                   Me.m_sPassword = Me.m_sPassword & ",###" & m_iOtCID
               End If
               cmmStar(cnndata, "Mail_Attach_Append")

               With cmmdata.Parameters
                   .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                   .Add("@Para", SqlDbType.SmallInt).Value = m_iPara
                   .Add("@OldBatch", SqlDbType.SmallInt).Value = m_iOldBatch
               End With

               cmmEnd(Mail_Attach_Append, 1, 0)
               ' Restoring the saved value stops later calls from stacking a second suffix.
               Me.m_sPassword = tmp_sPassword
           End Function

           Private m_iBatch As Short
           Private m_iPara As Short
           Private m_iOtCID As Integer

           Private m_iOldBatch As Short

       End Class

       ''' <summary>
       ''' Sends a source location, source and target IDs and a State to MoveCatalog.
       ''' </summary>
       Public Class Cls_MoveCatalog
           Inherits ClToMod.ClsAcNew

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

           Public Property ToCID() As Integer
               Get
                   ToCID = m_iToCID
               End Get
               Set(ByVal Value As Integer)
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

           Public Function MoveCatalog(ByRef cnndata As SqlClient.SqlConnection) As Integer

               cmmStar(cnndata, "MoveCatalog")

               With cmmdata.Parameters
                   ' Only Nothing is turned into SQL NULL; an empty string is sent as an empty
                   ' VarChar.
                   .Add("@FromServerName", SqlDbType.VarChar).Value = IIf(m_sFromServerName Is Nothing, DBNull.Value, m_sFromServerName)
                   .Add("@FromDatabaseName", SqlDbType.VarChar).Value = IIf(m_sFromDatabaseName Is Nothing, DBNull.Value, m_sFromDatabaseName)
                   ' The FromCID and ToCID properties feed the parameters named @FromID and @ToID.
                   .Add("@FromID", SqlDbType.Int).Value = m_iFromCID
                   .Add("@ToID", SqlDbType.Int).Value = m_iToCID
                   ' The Short State is sent as TinyInt, which holds values 0 to 255.
                   .Add("@State", SqlDbType.TinyInt).Value = m_iState
               End With

               cmmEnd(MoveCatalog, 1, 0)

           End Function

           Private m_sFromServerName As String
           Private m_sFromDatabaseName As String
           Private m_iFromCID As Integer
           Private m_iToCID As Integer
           Private m_iState As Short


       End Class
       ''' <summary>
       ''' Sends an ID and a target ID to MoveCatalogInFolder and returns the cmmEnd status.
       ''' </summary>
       Public Class Cls_MoveCatalogInFolder
           Inherits ClToMod.ClsAcNew

           Public Property ID() As Integer
               Get
                   ID = m_iID
               End Get
               Set(ByVal Value As Integer)
                   m_iID = Value
               End Set
           End Property

           Public Property ToID() As Integer
               Get
                   ToID = m_iToID
               End Get
               Set(ByVal Value As Integer)
                   m_iToID = Value
               End Set
           End Property

           Public Function MoveCatalogInFolder(ByRef cnndata As SqlClient.SqlConnection) As Integer

               cmmStar(cnndata, "MoveCatalogInFolder")

               cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
               cmmdata.Parameters.Add("@ToID", SqlDbType.Int).Value = m_iToID

               cmmEnd(MoveCatalogInFolder, 1, 0)
           End Function
           Private m_iID As Integer
           Private m_iToID As Integer


       End Class

       ''' <summary>
       ''' Loads menu rows through MenuRight and removes from the returned copy the rows that also
       ''' match the table kept from the previous call.
       ''' </summary>
       Public Class Cls_MenuRight
           Inherits ClToMod.ClsAcNec

           Public Property RightCode() As Integer
               Get
                   RightCode = m_iRightCode
               End Get
               Set(ByVal Value As Integer)
                   m_iRightCode = Value
               End Set
           End Property

           Public Property IsTreeView() As Boolean
               Get
                   IsTreeView = m_iIsTreeView
               End Get
               Set(ByVal Value As Boolean)
                   m_iIsTreeView = Value
               End Set
           End Property

           Public Property Para() As String
               Get
                   Para = m_sPara
               End Get
               Set(ByVal Value As String)
                   m_sPara = Value
               End Set
           End Property

           Public Property Ver() As String
               Get
                   Ver = m_sVer
               End Get
               Set(ByVal Value As String)
                   m_sVer = Value
               End Set
           End Property

           ''' <summary>
           ''' Exposes the table kept from before the last MenuRight call, holding only its rows
           ''' whose No was not found in the new result.
           ''' </summary>
           Public ReadOnly Property HideTable() As DataTable
               Get
                   HideTable = m_HideTable
               End Get
           End Property

           ''' <summary>
           ''' Does nothing but set the inherited tDelay to 500.
           ''' </summary>
           Public Sub Resh()
               tDelay = 500
           End Sub

           ''' <summary>
           ''' Like Mail_Attach_Append, it extends the inherited password for one call and restores
           ''' it at the end.
           ''' </summary>
           Public Function MenuRight(ByVal cnndata As SqlClient.SqlConnection) As DataTable
               Dim Ra() As DataRow
               Dim iRowIsHid As Short
               Dim tmp_sPassword As String
               tmp_sPassword = Me.m_sPassword
               ' Because m_sVer defaults to "NETCS", the suffix is added unless Ver is set to "":
               ' for example, "pw" becomes "pw,###NETCS" for the call.
               If Me.m_sVer <> "" Then
                   Me.m_sPassword = Me.m_sPassword & ",###" & m_sVer
               End If
               cmmStar(cnndata, "MenuRight")

               With cmmdata.Parameters
                   .Add("@RightCode", SqlDbType.Int).Value = m_iRightCode
                   ' The Boolean field is converted when sent: True as 1, False as 0.
                   .Add("@IsTreeView", SqlDbType.TinyInt).Value = m_iIsTreeView
                   .Add("@Para", SqlDbType.VarChar).Value = m_sPara
               End With

               ' Keeps the reference from the previous call before cmmEnd receives m_OldTable; on
               ' the first call it is Nothing and the filtering below is skipped.
               m_HideTable = m_OldTable
               cmmEnd(m_OldTable, 1, 0)

               ' Copy gives the caller a separate table, so removing rows from the result leaves
               ' m_OldTable untouched.
               MenuRight = m_OldTable.Copy
               If Not m_HideTable Is Nothing Then
                   ' Walks from the last row down so that removing the current row does not shift
                   ' rows not yet visited.
                   For iRowIsHid = m_HideTable.Rows.Count - 1 To 0 Step -1
                       ' The filter is built by concatenation, e.g. a first column of 5 gives "No
                       ' =5", so the result must have a column named No.
                       Ra = MenuRight.Select("No =" & m_HideTable.Rows(iRowIsHid)(0))
                       If Ra.Length > 0 Then
                           ' Example: a kept row (5, _, "X") drops a result row with No 5 and "X"
                           ' in its third column, but not one with "Y"; the kept row is removed
                           ' either way once its No is found.
                           If Ra(0)(2) = m_HideTable.Rows(iRowIsHid)(2) Then
                               MenuRight.Rows.Remove((Ra(0)))
                           End If
                           m_HideTable.Rows.Remove(m_HideTable.Rows(iRowIsHid))
                       End If
                   Next
               End If
               Me.m_sPassword = tmp_sPassword
           End Function

           ''' <summary>
           ''' Empties the rows but keeps the table object and its columns; before the first load it
           ''' does nothing.
           ''' </summary>
           Public Sub NewClear()
               If Not m_OldTable Is Nothing Then
                   m_OldTable.Rows.Clear()
               End If
           End Sub


           Private m_iRightCode As Integer
           Private m_iIsTreeView As Boolean
           Private m_sPara As String
           ''' <summary>
           ''' This non-empty default means the password suffix is applied unless Ver is cleared.
           ''' </summary>
           Private m_sVer As String = "NETCS"

           ''' <summary>
           ''' Survives between calls, which lets each MenuRight call compare against the previous
           ''' result.
           ''' </summary>
           Private m_OldTable As DataTable
           Private m_HideTable As DataTable

       End Class

   End Module
