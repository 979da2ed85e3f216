' Wraps two database calls as classes whose properties hold the arguments. Each function passes a
' call name to cmmStar, adds one typed parameter per field to cmmdata, and returns the DataTable
' that cmmEnd fills. Set the properties before calling the function, because the fields are read
' only at that moment.
Imports ZaltaTro.ClToMod
Public Module ClTo_B
	Public Class Cls_BHtoFolderID
		Inherits ClsAcNec
		Dim m_sOperation As String
		Public Property Operation() As String
			Get
				Return m_sOperation
			End Get
			Set(ByVal Value As String)
				m_sOperation = Value
			End Set
		End Property
		Dim m_iToFolderID As Long
		Public Property ToFolderID() As Long
			Get
				Return m_iToFolderID
			End Get
			Set(ByVal Value As Long)
				m_iToFolderID = Value
			End Set
		End Property
		Function BHtoFolderID(ByRef cnndata As SqlClient.SqlConnection) As DataTable
			Dim dt As DataTable
			' cmmStar comes first because the parameters are added to cmmdata after it, and cmmEnd
			' comes only once every parameter is in place.
			cmmStar(cnndata, "BHtoFolderID")
			With cmmdata.Parameters
				.Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
				.Add("@ToFolderID", SqlDbType.BigInt).Value = m_iToFolderID
			End With
			cmmEnd(dt, 1, 0, 999)
			return dt
		End Function
	End Class
	Public Class Cls_BorrowOff
		Inherits ClsAcNec
		Dim m_iBorrowID As Integer
		Public Property BorrowID() As Integer
			Get
				Return m_iBorrowID
			End Get
			Set(ByVal Value As Integer)
				m_iBorrowID = Value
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
		Function BorrowOff(ByRef cnndata As SqlClient.SqlConnection) As DataTable
			Dim dt As DataTable
			cmmStar(cnndata, "BorrowOff")
			With cmmdata.Parameters
				.Add("@BorrowID", SqlDbType.VarChar).Value = m_iBorrowID
				.Add("@Description", SqlDbType.VarChar).Value = m_sDescription
			End With
			cmmEnd(dt, 1, 0, 999)
			return dt
		End Function
	End Class
End Module
