''' <summary>
''' Apart from Cls_GetConnect, each class wraps one stored-procedure call: its properties hold the
''' inputs, and its single public method calls cmmStar with a procedure name on the given
''' connection, adds typed parameters to the inherited cmmdata, and then calls cmmEnd with the
''' variable that receives the result. Methods returning a DataTable give cmmEnd their own return
''' variable. Methods that need output parameters read them from cmmdata only after cmmEnd, and most
''' read them only when the integer it filled is nonzero. A few methods briefly append ",###" and
''' extra values to the inherited m_sPassword and restore it afterwards. Cls_GetConnect instead
''' tracks target, current and previous server/database names to decide between reusing a passed
''' connection and opening a new one.
''' </summary>
Public Module ClTo_G
    Public Class Cls_Get3HmisSysVer
        Inherits ClsAcNew
        Private m_sPara As String
        Public Property Para() As String
            Get
                Para = m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property

        ''' <summary>
        ''' Set only inside Get3HmisSysVer after a nonzero result, so it stays Nothing until such a
        ''' call.
        ''' </summary>
        Private m_Ver As String
        Public ReadOnly Property Ver() As String
            Get
            End Get
        End Property
        Public Function Get3HmisSysVer(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "Get3HmisSysVer")
            ' Sent as VarChar with no explicit size, so the provider sizes it from the string; an
            ' unset Para goes as Nothing.
            cmmdata.Parameters.Add("@Para", SqlDbType.VarChar).Value = m_sPara
            ' Size -1 makes SqlClient treat the parameter as varchar(max), so the returned text is
            ' not cut to a fixed length; no input value is assigned before the call.
            cmmdata.Parameters.Add("@Ver", SqlDbType.VarChar, -1).Direction = ParameterDirection.InputOutput
            cmmEnd(Get3HmisSysVer, 1, 0)
            If Get3HmisSysVer Then
                m_Ver = cmmdata.Parameters("@Ver").Value
            End If
        End Function
    End Class
    Public Class Cls_GetAllDistinctOtherField
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property

        ''' <summary>
        ''' Like every method here, it adds its parameters after cmmStar and before cmmEnd, because
        ''' they are placed on cmmdata, which cmmEnd then uses with the function's return variable.
        ''' </summary>
        Public Function GetAllDistinctOtherField(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetAllDistinctOtherField")
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
            cmmEnd(GetAllDistinctOtherField, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Fetches a path string; SV and DB are not sent as parameters but ride on the inherited
    ''' password while the command runs.
    ''' </summary>
    Public Class Cls_GetAllPath
        Inherits ClsAcNec

        ''' <summary>
        ''' Used together with s_DB: only when both are non-empty do they reach the call.
        ''' </summary>
        Private s_SV As String
        Private s_DB As String

        Public Property SV() As String
            Get
                Return s_SV
            End Get
            Set(ByVal Value As String)
                s_SV = Value
            End Set
        End Property

        Public Property DB() As String
            Get
                Return s_DB
            End Get
            Set(ByVal Value As String)
                s_DB = Value
            End Set
        End Property

        ''' <summary>
        ''' Saves m_sPassword, extends it for the duration of cmmStar and cmmEnd, then writes the
        ''' saved value back, so the object's password is the same before and after the call.
        ''' </summary>
        Public Function GetAllPath(ByVal cnndata As SqlClient.SqlConnection) As String
            Dim iResult As Integer
            Dim sPw As String = m_sPassword
            ' Both values must be non-empty; with SV "S" and DB "D" the password becomes the old
            ' value followed by ",###S,D". VB treats Nothing as equal to "", so an unset SV or DB
            ' also skips the suffix.
            If s_SV <> "" And s_DB <> "" Then
                m_sPassword = m_sPassword & ",###" & s_SV & "," & s_DB
            End If
            cmmStar(cnndata, "GetAllPath")
            With cmmdata
                ' Output-only, capped at 255 characters; the caller supplies no input for it.
                .Parameters.Add("@Path", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
            End With
            ' iResult is a local flag, so @Path is read only when cmmEnd leaves it nonzero;
            ' otherwise the function returns Nothing.
            cmmEnd(iResult, 1, 0)
            If iResult Then
                GetAllPath = cmmdata.Parameters("@Path").Value
            End If
            ' Restores the saved password so that a later call on the same object starts without
            ' this call's suffix.
            m_sPassword = sPw
        End Function
    End Class
    Public Class Cls_GetAuthor
        Inherits ClsAcNex
        Private m_iID As Short
        Public Property ID() As Short
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Short)
                m_iID = Value
            End Set
        End Property

        Public Function GetAuthor(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetAuthor")
            cmmdata.Parameters.Add("@ID", SqlDbType.SmallInt).Value = m_iID
            cmmEnd(GetAuthor, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetFile2Disk with no inputs and returns whatever table cmmEnd places in the return
    ''' variable.
    ''' </summary>
    Public Class Cls_GetFile2Disk
        Inherits ClsAcNec

        Public Function GetFile2Disk(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetFile2Disk")
            cmmEnd(GetFile2Disk, 1, 0)

        End Function
    End Class
    ''' <summary>
    ''' Reads file-content rows for a table name and row id, with an optional image id folded into
    ''' the table-name parameter instead of a parameter of its own.
    ''' </summary>
    Public Class Cls_GetFileContent
        Inherits ClsAcNec

        Private m_sTableName As String
        Public Property TableName() As String
            Get
                TableName = m_sTableName
            End Get
            Set(ByVal Value As String)
                m_sTableName = Value
            End Set
        End Property

        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property

        Private m_sImgID As String = ""
        Public Property ImgID() As String
            Get
                ImgID = m_sImgID
            End Get
            Set(ByVal Value As String)
                m_sImgID = Value
            End Set
        End Property

        ''' <summary>
        ''' Both values are read at call time, so TableName, ID and, if needed, ImgID must be set
        ''' first.
        ''' </summary>
        Public Function GetFileContent(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetFileContent")
            With cmmdata.Parameters
                ' With TableName "T" and ImgID "7" this sends "T,###7"; with ImgID empty it sends
                ' just "T". IIf evaluates both branches, which here only builds a short string.
                .Add("@TableName", SqlDbType.VarChar).Value = m_sTableName & IIf(m_sImgID = "", "", ",###" & m_sImgID)
                .Add("@ID", SqlDbType.Int).Value = m_iID
            End With
            cmmEnd(GetFileContent, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetBGQX with no inputs and returns the resulting table.
    ''' </summary>
    Public Class Cls_GetBGQX
        Inherits ClsAcNex

        Public Function GetBGQX(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetBGQX")
            cmmEnd(GetBGQX, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs the getborrow procedure with no inputs and returns its table.
    ''' </summary>
    Public Class Cls_GetBorrow
        Inherits ClsAcNec

        Public Function GetBorrow(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getborrow")
            cmmEnd(GetBorrow, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Lists the files for one borrow record, identified by BorrowID.
    ''' </summary>
    Public Class Cls_GetBorrowFile
        Inherits ClsAcNec
        Private m_iBorrowID As Integer
        Public Property BorrowID() As Integer
            Get
                BorrowID = m_iBorrowID
            End Get
            Set(ByVal Value As Integer)
                m_iBorrowID = Value
            End Set
        End Property

        Public Function GetBorrowFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetBorrowFile")
            cmmdata.Parameters.Add("@BorrowID", SqlDbType.Int).Value = m_iBorrowID
            cmmEnd(GetBorrowFile, 1, 0)
        End Function
    End Class
    Public Class Cls_GetCaAdmin
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property

        ''' <summary>
        ''' The output is read only when iResult is nonzero; otherwise the function returns Nothing
        ''' rather than an empty string.
        ''' </summary>
        Public Function GetCaAdmin(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iResult As Integer
            cmmStar(cnndata, "GetCaAdmin")
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
            ' Output-only and capped at 50 characters.
            cmmdata.Parameters.Add("@CaAdmin", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
            cmmEnd(iResult, 1, 0)
            If iResult Then
                GetCaAdmin = cmmdata.Parameters("@CaAdmin").Value
            End If
        End Function
    End Class
    ''' <summary>
    ''' Passes one string parameter to GetCataData and returns its rows.
    ''' </summary>
    Public Class Cls_GetCataData
        Inherits ClsAcNec
        ''' <summary>
        ''' Starts as "" so an unset Para is sent as an empty string rather than Nothing.
        ''' </summary>
        Private m_sPara As String = ""
        Public Property Para() As String
            Get
                Para = m_sPara
            End Get
            Set(ByVal Value As String)
                m_sPara = Value
            End Set
        End Property
        Public Function GetCataData(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetCataData")
            cmmdata.Parameters.Add("@Para", SqlDbType.VarChar).Value = m_sPara
            cmmEnd(GetCataData, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Calls getcatalog with no parameters and returns its rows.
    ''' </summary>
    Public Class Cls_GetCatalog
        Inherits ClsAcNec
        Public Function GetCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getcatalog")
            cmmEnd(GetCatalog, 1, 0)
        End Function
    End Class
    Public Class Cls_GetCatalogFileNO
        Inherits ClsAcNew
        Private m_iFileNO As Integer
        Public Property FileNO() As Integer
            Get
                FileNO = m_iFileNO
            End Get
            Set(ByVal Value As Integer)
                m_iFileNO = Value
            End Set
        End Property
        Public Function GetCatalogFileNO(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getcatalog")
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iFileNO
            ' The @XML value is always -111; no property lets the caller change it.
            cmmdata.Parameters.Add("@XML", SqlDbType.SmallInt).Value = -111
            cmmEnd(GetCatalogFileNO, 1, 0)
        End Function
    End Class
    Public Class Cls_GetCatalogList
        Inherits ClsAcNec
        Private m_iTopNum As Integer
        Public Property TopNum() As Short
            Get
                TopNum = m_iTopNum
            End Get
            Set(ByVal Value As Short)
                m_iTopNum = Value
            End Set
        End Property

        Public Function GetCatalogList(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetCatalogList")
            cmmdata.Parameters.Add("@TopNum", SqlDbType.SmallInt).Value = m_iTopNum
            cmmEnd(GetCatalogList, 1, 0)
        End Function
    End Class
    Public Class Cls_GetCategoryInfo
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetCategoryInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetCategoryInfo")
            cmmdata.Parameters.Add("@FolderID", SqlDbType.Int).Value = m_iCID
            cmmEnd(GetCategoryInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetCIDRight with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetCIDRight
        Inherits ClsAcNec
        Public Function GetCIDRight(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetCIDRight")
            cmmEnd(GetCIDRight, 1, 0)
        End Function
    End Class
    Public Class Cls_GetCategoryRight
        Inherits ClsAcNew
        Private i_ID As Integer
        Public Property ID() As Integer
            Get
                ID = i_ID
            End Get
            Set(ByVal Value As Integer)
                i_ID = Value
            End Set
        End Property
        Public Function GetCategoryRight(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetCategoryRight")
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = i_ID
            cmmEnd(GetCategoryRight, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Reads day-book rows; NotMail, when set, reaches the call as a ",###" suffix on the inherited
    ''' password rather than as a parameter.
    ''' </summary>
    Public Class Cls_GetDaybook
        Inherits ClsAcNec
        Private m_sNotMail As String
        Public Property NotMail() As String
            Get
                NotMail = m_sNotMail
            End Get
            Set(ByVal Value As String)
                m_sNotMail = Value
            End Set
        End Property
        ''' <summary>
        ''' The saved password is put back after cmmEnd, so the suffix only exists while the command
        ''' is built and run.
        ''' </summary>
        Public Function GetDayBook(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim sTmp As String
            sTmp = m_sPassword
            ' With NotMail "x" the password becomes the old value followed by ",###x"; an empty or
            ' Nothing NotMail leaves it untouched.
            If m_sNotMail <> "" Then
                m_sPassword = m_sPassword & ",###" & m_sNotMail
            End If
            cmmStar(cnndata, "getdaybook")
            cmmEnd(GetDayBook, 1, 0)
            ' Restores the password saved at the start of the method.
            m_sPassword = sTmp
        End Function
    End Class
    ''' <summary>
    ''' Lists the files attached to one day-book entry.
    ''' </summary>
    Public Class Cls_GetDayBookFile
        Inherits ClsAcNec
        Private m_iDayBookID As Integer
        Public Property DayBookID() As Integer
            Get
                DayBookID = m_iDayBookID
            End Get
            Set(ByVal Value As Integer)
                m_iDayBookID = Value
            End Set
        End Property
        Public Function GetDayBookFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getdaybookfile")
            cmmdata.Parameters.Add("@DayBookID", SqlDbType.Int).Value = m_iDayBookID
            cmmEnd(GetDayBookFile, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Looks up rows for a database name and server name pair.
    ''' </summary>
    Public Class Cls_GetDbName
        Inherits ClsAcNew
        Private m_sDatabaseName As String
        Public Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
            Set(ByVal Value As String)
                m_sDatabaseName = Value
            End Set
        End Property

        Private m_sServerName As String
        Public Property ServerName() As String
            Get
                ServerName = m_sServerName
            End Get
            Set(ByVal Value As String)
                m_sServerName = Value
            End Set
        End Property

        ''' <summary>
        ''' Both names are sent as VarChar without a size; unset names go as Nothing.
        ''' </summary>
        Public Function GetDbName(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            cmmStar(cnndata, "getdbname")
            cmmdata.Parameters.Add("@DatabaseName", SqlDbType.VarChar).Value = m_sDatabaseName
            cmmdata.Parameters.Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
            ' Passes 0 and 0 as the last two arguments to cmmEnd, where most calls in this module
            ' pass 1 and 0.
            cmmEnd(GetDbName, 0, 0)

        End Function

    End Class
    ''' <summary>
    ''' Runs GetEmergency with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetEmergency
        Inherits ClsAcNex
        Public Function GetEmergency(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetEmergency")
            cmmEnd(GetEmergency, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs getfile with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetFile
        Inherits ClsAcNec
        Public Function GetFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getfile")
            cmmEnd(GetFile, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs getfile_ext with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetFile_Ext
        Inherits ClsAcNec
        Public Function GetFile_ext(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getfile_ext")
            cmmEnd(GetFile_ext, 1, 0)
        End Function

    End Class

    ''' <summary>
    ''' Runs getfile_ext_No for one Sequence value sent as SmallInt.
    ''' </summary>
    Public Class Cls_GetFile_Ext_No
        Inherits ClsAcNec
        Private m_iSequence As Short
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Function GetFile_Ext_No(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getfile_ext_No")
            cmmdata.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            cmmEnd(GetFile_Ext_No, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetFilelist with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetFileList
        Inherits ClsAcNec
        Public Function GetFileList(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetFilelist")
            cmmEnd(GetFileList, 1, 0)
        End Function
    End Class

    ''' <summary>
    ''' Sends an id, suffix, batch and temp string to GetFileTemp and returns its rows.
    ''' </summary>
    Public Class Cls_GetFileTemp
        Inherits ClsAcNew
        Private m_iID As Long
        Private m_sSuffix As String
        ''' <summary>
        ''' Held as Int32 but sent as SmallInt, so values are expected to stay within -32768 to
        ''' 32767.
        ''' </summary>
        Private m_iBatch As Int32
        Private m_sTemp As String

        Public Property ID() As Long
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Long)
                m_iID = Value
            End Set
        End Property

        Public Property Suffix() As String
            Get
                Suffix = m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property

        Public Property Batch() As Int32
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Int32)
                m_iBatch = Value
            End Set
        End Property

        Public Property Temp() As String
            Get
                Temp = m_sTemp
            End Get
            Set(ByVal Value As String)
                m_sTemp = Value
            End Set
        End Property

        ''' <summary>
        ''' All four fields are read at call time; unset strings are sent as Nothing and unset
        ''' numbers as 0.
        ''' </summary>
        Public Function GetFileTemp(ByRef cnndata As SqlClient.SqlConnection) As DataTable

            cmmStar(cnndata, "GetFileTemp")

            With cmmdata.Parameters
                .Add("@ID", SqlDbType.BigInt).Value = m_iID
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Temp", SqlDbType.VarChar).Value = m_sTemp
            End With

            cmmEnd(GetFileTemp, 1, 0)

        End Function

    End Class
    Public Class Cls_GetFindMj
        Inherits ClsAcNew
        Public Function GetFindMj(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "GetFindMj")
            ' Output-only TinyInt, so the returned value lies from 0 to 255.
            cmmdata.Parameters.Add("@Pw", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            cmmEnd(GetFindMj, 1, 0)
            GetFindMj = cmmdata.Parameters("@Pw").Value
        End Function
    End Class
    ''' <summary>
    ''' Sends St and FLH to GetFLH and returns its rows.
    ''' </summary>
    Public Class Cls_GetFLH
        Inherits ClsAcNex
        Private m_iSt As Short
        Public Property St() As Short
            Get
                St = m_iSt
            End Get
            Set(ByVal Value As Short)
                m_iSt = Value
            End Set
        End Property

        Private m_sFLH As String
        Public Property FLH() As String
            Get
                FLH = m_sFLH
            End Get
            Set(ByVal Value As String)
                m_sFLH = Value
            End Set
        End Property

        ''' <summary>
        ''' Passes 1 and 1 to cmmEnd, unlike the 1 and 0 most calls here pass.
        ''' </summary>
        Public Function GetFLH(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetFLH")
            cmmdata.Parameters.Add("@St", SqlDbType.SmallInt).Value = m_iSt
            cmmdata.Parameters.Add("@FLH", SqlDbType.VarChar).Value = m_sFLH
            cmmEnd(GetFLH, 1, 1)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetGeog with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetGeog
        Inherits ClsAcNex
        Public Function GetGeog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetGeog")
            cmmEnd(GetGeog, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs getgoodsin with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetGoodsIn
        Inherits ClsAcNec
        Public Function GetGoodsIn(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getgoodsin")
            cmmEnd(GetGoodsIn, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetGoodsMaxMin with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetGoodsMaxMin
        Inherits ClsAcNec
        Public Function GetGoodsMaxMin(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetGoodsMaxMin")
            cmmEnd(GetGoodsMaxMin, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs getgoodsout with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetGoodsOut
        Inherits ClsAcNec
        Public Function GetGoodsOut(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getgoodsout")
            cmmEnd(GetGoodsOut, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Lists the members of the group identified by GroupUid.
    ''' </summary>
    Public Class Cls_GetGroupMembers
        Inherits ClsAcNew
        Private m_iGroupUid As Integer
        Public Property GroupUid() As Integer
            Get
                GroupUid = m_iGroupUid
            End Get
            Set(ByVal Value As Integer)
                m_iGroupUid = Value
            End Set
        End Property
        Public Function GetGroupMembers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetGroupMembers")
            cmmdata.Parameters.Add("@GroupUid", SqlDbType.Int).Value = m_iGroupUid
            cmmEnd(GetGroupMembers, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs gethistory with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetHistory
        Inherits ClsAcNec
        Public Function GetHistory(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "gethistory")
            cmmEnd(GetHistory, 1, 0)
        End Function
    End Class
    Public Class Cls_GetKind
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetKind(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "GetKind")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.Int).Value = m_iCID
                .Add("@Kind", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            End With
            cmmEnd(GetKind, 1, 0)
            GetKind = cmmdata.Parameters("@Kind").Value
        End Function
    End Class
    ''' <summary>
    ''' Reads mail attachments for a batch and sequence pair.
    ''' </summary>
    Public Class Cls_GetMail_Attach
        Inherits ClsAcNec
        Private m_iBatch As Short
        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        Private m_iSequence As Short
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        ''' <summary>
        ''' Both Short values are sent as SmallInt; unset ones go as 0.
        ''' </summary>
        Public Function GetMail_Attach(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetMail_Attach")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            End With
            cmmEnd(GetMail_Attach, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads mail-agent rows for a CUID and State pair.
    ''' </summary>
    Public Class Cls_GetMailAgent
        Inherits ClsAcNew
        Private m_iCUID As Integer
        Public Property CUID() As Integer
            Get
                CUID = m_iCUID
            End Get
            Set(ByVal Value As Integer)
                m_iCUID = Value
            End Set
        End Property
        Private m_iState As Short
        Public Property State() As Short
            Get
                State = m_iState
            End Get
            Set(ByVal Value As Short)
                m_iState = Value
            End Set
        End Property

        ''' <summary>
        ''' Takes the connection ByVal, unlike most methods here, which take it ByRef.
        ''' </summary>
        Public Function GetMailAgent(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetMailAgent")
            With cmmdata.Parameters
                .Add("@CUID", SqlDbType.Int).Value = m_iCUID
                .Add("@State", SqlDbType.SmallInt).Value = m_iState
            End With
            cmmEnd(GetMailAgent, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads mail recipients, optionally limited to one batch.
    ''' </summary>
    Public Class Cls_GetMailTo
        Inherits ClsAcNec
        Private m_iBatch As Short
        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        Public Function GetMailTo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getmailto")
            ' A Batch of 0, the default, is sent as NULL; Batch 3 is sent as 3.
            cmmdata.Parameters.Add("@Batch", SqlDbType.SmallInt).Value = IIf(m_iBatch = 0, DBNull.Value, m_iBatch)
            cmmEnd(GetMailTo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetMj with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetMj
        Inherits ClsAcNex
        Public Function GetMj(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetMj")
            cmmEnd(GetMj, 1, 0)
        End Function
    End Class
    Public Class Cls_GetMjName
        Inherits ClsAcNex
        Private m_sMjName As String
        Public Property MjName() As String
            Get
                MjName = m_sMjName
            End Get
            Set(ByVal Value As String)
                m_sMjName = Value
            End Set
        End Property
        Private m_iMjID As Integer
        Public Property MjID() As Integer
            Get
                MjID = m_iMjID
            End Get
            Set(ByVal Value As Integer)
                m_iMjID = Value
            End Set
        End Property
        ''' <summary>
        ''' The MjName property is not sent to the procedure; the name comes back only as the return
        ''' value, and only when iResult is nonzero.
        ''' </summary>
        Public Function GetMjName(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iResult As Integer
            cmmStar(cnndata, "GetMjName")
            With cmmdata.Parameters
                .Add("@MjID", SqlDbType.Int).Value = m_iMjID
                .Add("@MjName", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                GetMjName = cmmdata.Parameters("@MjName").Value
            End If
        End Function
    End Class
    ''' <summary>
    ''' Reads organisation categories and, when a call yields no table, falls back to an empty table
    ''' shaped like an earlier successful result.
    ''' </summary>
    Public Class Cls_GetOrgCategory
        Inherits ClsAcNew
        ''' <summary>
        ''' Shared by every instance: it holds an empty copy of the first non-Nothing result's
        ''' columns and is handed out when a later call yields Nothing.
        ''' </summary>
        Private Shared GaTable As DataTable
        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts as "NETCS", so unless the caller clears Ver, each call appends ",###NETCS" to the
        ''' password.
        ''' </summary>
        Private m_sVer As String = "NETCS"
        Public Property Ver() As String
            Get
                Ver = m_sVer
            End Get
            Set(ByVal Value As String)
                m_sVer = Value
            End Set
        End Property

        ''' <summary>
        ''' Saves and restores the inherited password around the command, as the day-book reader
        ''' does, with Ver as the suffix.
        ''' </summary>
        Public Function GetOrgCategory(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Dim sTmp As String
            sTmp = m_sPassword
            If m_sVer <> "" Then
                m_sPassword = m_sPassword & ",###" & m_sVer
            End If
            cmmStar(cnndata, "getorgcategory")
            ' An ID of 0 is sent as NULL; any other ID is sent as is.
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = IIf(m_iID = 0, DBNull.Value, m_iID)
            cmmEnd(GetOrgCategory, 1, 0)
            ' DataTable.Clone copies columns and constraints but no rows, so the cache keeps the
            ' shape only, and it is set once, from the first non-Nothing result.
            If IsNothing(GaTable) AndAlso Not IsNothing(GetOrgCategory) Then
                GaTable = GetOrgCategory.Clone
            End If
            ' The same shared instance is returned each time, so changes a caller makes to it show
            ' up in later fallbacks; before any successful call the result stays Nothing.
            If IsNothing(GetOrgCategory) Then GetOrgCategory = GaTable
            m_sPassword = sTmp

        End Function
    End Class
    ''' <summary>
    ''' Reads extra-field definitions for one Sequence, or with NULL when Sequence is below -1.
    ''' </summary>
    Public Class Cls_GetOtherField
        Inherits ClsAcNec
        ''' <summary>
        ''' Defaults to -1, which is still sent as a value, not as NULL.
        ''' </summary>
        Private m_iSequence As Short = -1
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Function GetOtherField(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetOtherField")
            ' Only values below -1 become NULL: -2 is sent as NULL, while -1, 0 and 5 go through
            ' unchanged.
            cmmdata.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = IIf(m_iSequence < -1, DBNull.Value, m_iSequence)
            cmmEnd(GetOtherField, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads extra-field reference rows for one category id.
    ''' </summary>
    Public Class Cls_GetOtherFieldRefer
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetOtherFieldRefer(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetOtherFieldRefer")
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
            cmmEnd(GetOtherFieldRefer, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads paper rows for one Sequence sent as SmallInt.
    ''' </summary>
    Public Class Cls_GetPapers
        Inherits ClsAcNec
        Private m_iSequence As Short
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Function GetPapers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getpapers")
            cmmdata.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            cmmEnd(GetPapers, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Returns the path text for one category id, never Nothing.
    ''' </summary>
    Public Class Cls_GetPath
        Inherits ClsAcNex
        ''' <summary>
        ''' Protected, so derived classes can read and set it directly without going through CID.
        ''' </summary>
        Protected m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = Me.m_iCID
            End Get
            Set(ByVal Value As Integer)
                Me.m_iCID = Value
            End Set
        End Property
        Public Function GetPath(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iResult As Integer
            cmmStar(cnndata, "getpath")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.Int).Value = m_iCID
                .Add("@Path", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                GetPath = cmmdata.Parameters("@Path").Value
            End If
            ' Covers the case where iResult was zero and @Path was never read.
            If GetPath Is Nothing Then GetPath = ""
        End Function
    End Class
    ''' <summary>
    ''' Reads processing rows for one category, or with NULL when CID is 0.
    ''' </summary>
    Public Class Cls_GetProcessing
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetProcessing(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetProcessing")
            ' CID 0, the default, is sent as NULL; CID 12 is sent as 12.
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = IIf(m_iCID = 0, DBNull.Value, m_iCID)
            cmmEnd(GetProcessing, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads trace rows for a batch and sequence pair, both sent as Int.
    ''' </summary>
    Public Class Cls_GetProcessTrace
        Inherits ClsAcNec
        Private m_iBatch As Integer
        Public Property Batch() As Integer
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Integer)
                m_iBatch = Value
            End Set
        End Property
        Private m_iSequence As Integer
        Public Property Sequence() As Integer
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Integer)
                m_iSequence = Value
            End Set
        End Property
        Public Function GetProcessTrace(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetProcessTrace")
            cmmdata.Parameters.Add("@Batch", SqlDbType.Int).Value = m_iBatch
            cmmdata.Parameters.Add("@Sequence", SqlDbType.Int).Value = m_iSequence
            cmmEnd(GetProcessTrace, 1, 0)
        End Function
    End Class
    Public Class Cls_GetProp
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Private m_iPara As Short
        Public Property Para() As Short
            Get
                Para = m_iPara
            End Get
            Set(ByVal Value As Short)
                m_iPara = Value
            End Set
        End Property
        Public Function GetProp(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iResult As Integer
            cmmStar(cnndata, "GetProp")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.Int).Value = m_iCID
                .Add("@Para", SqlDbType.SmallInt).Value = m_iPara
                .Add("@Prop", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                GetProp = cmmdata.Parameters("@Prop").Value
            End If
        End Function
    End Class
    ''' <summary>
    ''' Runs getQZH with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetQZH
        Inherits ClsAcNex
        Public Function GetQZH(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getQZH")
            cmmEnd(GetQZH, 1, 0)
        End Function
    End Class
    Public Class Cls_GetRecycleBinID
        Inherits ClsAcNew
        Private m_iRecycleBinID As Integer
        Public Property RecycleBinID() As Integer
            Get
                RecycleBinID = m_iRecycleBinID
            End Get
            Set(ByVal Value As Integer)
                m_iRecycleBinID = Value
            End Set
        End Property
        ''' <summary>
        ''' The output is stored in RecycleBinID and also returned, replacing whatever cmmEnd placed
        ''' in the return variable; it is read whatever that value was.
        ''' </summary>
        Public Function GetRecycleBinID(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "GetRecycleBinID")
            With cmmdata.Parameters
                .Add("@RecycleBinID", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            cmmEnd(GetRecycleBinID, 1, 0)
            Me.m_iRecycleBinID = cmmdata.Parameters("@RecycleBinID").Value
            GetRecycleBinID = cmmdata.Parameters("@RecycleBinID").Value
        End Function
    End Class
    ''' <summary>
    ''' Reads registered-user rows through the procedure GetRegUserInfo, a different name from the
    ''' class's.
    ''' </summary>
    Public Class Cls_GetRegUser
        Inherits ClsAcNew
        Private m_iUID As Integer
        Public Property UID() As Integer
            Get
                UID = m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property
        Public Function GetRegUser(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetRegUserInfo")
            cmmdata.Parameters.Add("@UID", SqlDbType.Int).Value = m_iUID
            cmmEnd(GetRegUser, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads related-information rows for one category id.
    ''' </summary>
    Public Class Cls_GetRelaInfo
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetRelaInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetRelaInfo")
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
            cmmEnd(GetRelaInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads related-selection rows for one category id.
    ''' </summary>
    Public Class Cls_GetRelaSele
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetRelaSele(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetRelaSele")
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
            cmmEnd(GetRelaSele, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Fetches the right code and owner for one ID and exposes them as permission flags tested
    ''' against the shared operator id ClsAcNew.m_iOperationUId.
    ''' </summary>
    Public Class Cls_GetRight
        Inherits ClsAcNew
        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        ''' <summary>
        ''' Bit flags; both it and m_iOwner stay 0 until a successful GetRight, so every Can* flag
        ''' reads False before then.
        ''' </summary>
        Private m_iRightCode As Integer
        Public ReadOnly Property RightCode() As Integer
            Get
                RightCode = m_iRightCode
            End Get
        End Property
        Private m_iOwner As Integer
        Public ReadOnly Property Owner() As Integer
            Get
                Owner = m_iOwner
            End Get
        End Property
        ''' <summary>
        ''' Bit 64 grants write only to the owner, while bit 256 grants it to anyone.
        ''' </summary>
        Public ReadOnly Property CanWrite() As Boolean
            Get
                ' Combined with And, the Boolean owner test becomes -1 or 0, so (RightCode And 64)
                ' survives only for the owner. RightCode 64 gives 64 (True) for the owner and 0
                ' (False) for anyone else; RightCode 256 gives True for all.
                CanWrite = (((m_iRightCode And 64) And (m_iOwner = ClsAcNew.m_iOperationUId)) Or _
                            (m_iRightCode And 256)) <> 0
            End Get
        End Property
        Public ReadOnly Property CanNewFile() As Boolean
            Get
                ' Bit 16 applies only to the owner and bit 32 to anyone: RightCode 48 for a
                ' non-owner gives (16 And 0) Or 32 = 32, so True.
                CanNewFile = (((m_iRightCode And 16) And (m_iOwner = ClsAcNew.m_iOperationUId)) Or _
                                (m_iRightCode And 32)) <> 0
            End Get
        End Property
        Public ReadOnly Property CanReadFile() As Boolean
            Get
                ' Bit 2 applies only to the owner and bit 8 to anyone; RightCode 2 for a non-owner
                ' gives 0, so False.
                CanReadFile = (((m_iRightCode And 2) And (m_iOwner = ClsAcNew.m_iOperationUId)) Or _
                              (m_iRightCode And 8)) <> 0
            End Get
        End Property
        Public ReadOnly Property CanReadCatalog() As Boolean
            Get
                ' Bit 1 applies only to the owner and bit 4 to anyone; RightCode 5 gives True for
                ' anyone through bit 4.
                CanReadCatalog = (((m_iRightCode And 1) And (m_iOwner = ClsAcNew.m_iOperationUId)) Or _
                                      (m_iRightCode And 4)) <> 0
            End Get
        End Property
        Public ReadOnly Property CanDelFile() As Boolean
            Get
                ' Bit 128 applies only to the owner and bit 512 to anyone, following the same
                ' pattern as CanWrite.
                CanDelFile = (((m_iRightCode And 128) And (m_iOwner = ClsAcNew.m_iOperationUId)) Or _
                          (m_iRightCode And 512)) <> 0
            End Get
        End Property
        Public ReadOnly Property CanBorrow() As Boolean
            Get
                ' Bit 1024 alone decides, with no owner test.
                CanBorrow = (m_iRightCode And 1024) <> 0
            End Get
        End Property
        Public ReadOnly Property CanOtherFieldRead() As Boolean
            Get
                ' Write implies read: a True CanOtherFieldWrite becomes -1 in the Or, so RightCode
                ' 16384 alone gives True, as does 8192 alone.
                CanOtherFieldRead = (((m_iRightCode And 8192) Or CanOtherFieldWrite) <> 0)
            End Get
        End Property
        Public ReadOnly Property CanOtherFieldWrite() As Boolean
            Get
                ' Bit 16384 alone decides, with no owner test.
                CanOtherFieldWrite = ((m_iRightCode And 16384) <> 0)
            End Get
        End Property

        ''' <summary>
        ''' Returns cmmEnd's integer; RightCode and Owner change only when it is nonzero, so after a
        ''' zero result the Can* flags still describe the previous successful call.
        ''' </summary>
        Public Function GetRight(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iResult As Integer
            cmmStar(cnndata, "GetRight")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@RightCode", SqlDbType.Int).Direction = ParameterDirection.Output
                .Add("@Owner", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                m_iRightCode = cmmdata.Parameters("@RightCode").Value
                m_iOwner = cmmdata.Parameters("@Owner").Value
            End If
            GetRight = iResult
        End Function
    End Class
    ''' <summary>
    ''' Runs GetRo with no inputs and returns the integer cmmEnd places in the return variable.
    ''' </summary>
    Public Class Cls_GetRo
        Inherits ClsAcNex
        Public Function GetRo(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "GetRo")
            cmmEnd(GetRo, 1, 0)
        End Function
    End Class
    Public Class Cls_GetRole
        Inherits ClsAcNex
        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        Public Function GetRole(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetRole")
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
            cmmEnd(GetRole, 1, 0)
        End Function
    End Class
    Public Class Cls_GetRpt
        Inherits ClsAcNec
        Private m_iRPTCID As Integer
        Public Property rptCID() As Integer
            Get
                rptCID = m_iRPTCID
            End Get
            Set(ByVal Value As Integer)
                m_iRPTCID = Value
            End Set
        End Property
        Private m_sTag As String
        Public Property Tag() As String
            Get
                Tag = m_sTag
            End Get
            Set(ByVal Value As String)
                m_sTag = Value
            End Set
        End Property
        Public Function GetRpt(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetRpt")
            cmmdata.Parameters.Add("@IDx", SqlDbType.Int).Value = m_iRPTCID
            cmmdata.Parameters.Add("@Tag", SqlDbType.VarChar).Value = m_sTag
            cmmEnd(GetRpt, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads RTF file rows for one table name.
    ''' </summary>
    Public Class Cls_GetRtfFile
        Inherits ClsAcNec
        Private m_sTableName As String
        Public Property TableName() As String
            Get
                TableName = m_sTableName
            End Get
            Set(ByVal Value As String)
                m_sTableName = Value
            End Set
        End Property
        Public Function GetRtfFile(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getrtffile")
            cmmdata.Parameters.Add("@TableName", SqlDbType.VarChar).Value = m_sTableName
            cmmEnd(GetRtfFile, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Fills three read-only names from output parameters and returns cmmEnd's integer.
    ''' </summary>
    Public Class Cls_GetServerAndDB
        Inherits ClsAcNex
        Private m_sRemServerName As String
        Public ReadOnly Property RemServerName() As String
            Get
                RemServerName = m_sRemServerName
            End Get
        End Property
        Private m_sServerName As String
        Public ReadOnly Property ServerName() As String
            Get
                ServerName = m_sServerName
            End Get
        End Property
        Private m_sDatabaseName As String
        Public ReadOnly Property DatabaseName() As String
            Get
                DatabaseName = m_sDatabaseName
            End Get
        End Property
        ''' <summary>
        ''' The three names change only when iResult is nonzero, so on zero they keep their earlier
        ''' values, or Nothing before any success.
        ''' </summary>
        Public Function GetServerAndDB(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iResult As Integer
            cmmStar(cnndata, "GetServerAndDB")
            With cmmdata.Parameters
                ' Each output is capped at 20 characters.
                .Add("@RemServerName", SqlDbType.VarChar, 20).Direction = ParameterDirection.Output
                .Add("@ServerName", SqlDbType.VarChar, 20).Direction = ParameterDirection.Output
                .Add("@DatabaseName", SqlDbType.VarChar, 20).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                m_sRemServerName = cmmdata.Parameters("@RemServerName").Value
                m_sServerName = cmmdata.Parameters("@ServerName").Value
                m_sDatabaseName = cmmdata.Parameters("@DatabaseName").Value
            End If
            GetServerAndDB = iResult
        End Function
    End Class
    ''' <summary>
    ''' Lists servers, filtering by a local server name and a name.
    ''' </summary>
    Public Class Cls_GetServers
        Inherits ClsAcNew
        Private m_sLocalServerName As String
        Public Property LocalServerName() As String
            Get
                LocalServerName = m_sLocalServerName
            End Get
            Set(ByVal Value As String)
                m_sLocalServerName = Value
            End Set
        End Property
        Private m_sName As String
        Public Property Name() As String
            Get
                Name = m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property

        ''' <summary>
        ''' Inside the With block the parameters are still added through the full cmmdata.Parameters
        ''' path; the effect is the same. It passes 1 and 1 to cmmEnd.
        ''' </summary>
        Public Function GetServers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getservers")
            With cmmdata.Parameters
                cmmdata.Parameters.Add("@LocalServerName", SqlDbType.VarChar).Value = m_sLocalServerName
                cmmdata.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sName
            End With
            cmmEnd(GetServers, 1, 1)
        End Function
    End Class
    ''' <summary>
    ''' Reads SheQu rows for one name sent as VarChar.
    ''' </summary>
    Public Class Cls_GetSheQu
        Inherits ClsAcNex
        Private m_sSheQuName As String
        Public Property SheQuName() As String
            Get
                SheQuName = m_sSheQuName
            End Get
            Set(ByVal Value As String)
                m_sSheQuName = Value
            End Set
        End Property

        Public Function GetSheQu(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetSheQu")
            cmmdata.Parameters.Add("@SheQuName", SqlDbType.VarChar).Value = m_sSheQuName
            cmmEnd(GetSheQu, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetQuatatix_Sys with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetQuatatix_Sys
        Inherits ClsAcNex
        Public Function GetQuatatix_Sys(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetQuatatix_Sys")
            cmmEnd(GetQuatatix_Sys, 1, 0)
        End Function

    End Class
    ''' <summary>
    ''' Runs GetSS with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetSS
        Inherits ClsAcNew
        Public Function GetSS(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetSS")
            cmmEnd(GetSS, 1, 0)
        End Function
    End Class
    Public Class Cls_GetState
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetState(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetState")
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iCID
            cmmEnd(GetState, 1, 0)
        End Function
    End Class
    Public Class Cls_GetSuffix
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property

        Public Function GetSuffix(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iResult As Integer
            cmmStar(cnndata, "getsuffix")
            With cmmdata.Parameters
                .Add("@CID", SqlDbType.Int).Value = m_iCID
                .Add("@Suffix", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                GetSuffix = cmmdata.Parameters("@Suffix").Value
            End If
        End Function
    End Class
    ''' <summary>
    ''' Returns the value stored for one system parameter name.
    ''' </summary>
    Public Class Cls_GetSysPara
        Inherits ClsAcNew
        Private m_sSysPara As String
        Public Property SysPara() As String
            Get
                SysPara = m_sSysPara
            End Get
            Set(ByVal Value As String)
                m_sSysPara = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns Nothing when iResult is zero, and "" when the call succeeds but the output is
        ''' NULL.
        ''' </summary>
        Public Function GetSysPara(ByRef cnndata As SqlClient.SqlConnection) As String
            Dim iResult As Integer
            cmmStar(cnndata, "GetSysPara")
            With cmmdata.Parameters
                .Add("@sysPara", SqlDbType.VarChar).Value = m_sSysPara
                .Add("@sysValue", SqlDbType.VarChar, 255).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                ' The output comes back as DBNull when the procedure leaves it NULL, and that case
                ' is mapped to "" here.
                GetSysPara = IIf(IsDBNull(cmmdata.Parameters("@SysValue").Value), "", cmmdata.Parameters("@SysValue").Value)
            End If
        End Function
    End Class
    ''' <summary>
    ''' Reads parent-category rows for one category id.
    ''' </summary>
    Public Class Cls_GetUpCategoryID
        Inherits ClsAcNex
        Private m_iCID As Integer
        Public Property CID() As Integer
            Get
                CID = m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property
        Public Function GetUpCategoryID(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getupcategoryid")
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
            cmmEnd(GetUpCategoryID, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads user rows by name and two extra strings, and converts the byte column Pslwd of the
    ''' first row into the Psw text.
    ''' </summary>
    Public Class Cls_GetUserMM
        Inherits ClsAcNex
        Private m_sUserName As String
        Private m_sPara1 As String
        Private m_sPara2 As String
        Private m_Psw As String

        ''' <summary>
        ''' Filled only by GetUserMM, and only when the table has at least one row; otherwise it
        ''' keeps its earlier value.
        ''' </summary>
        Public ReadOnly Property Psw() As String
            Get
                Return m_Psw
            End Get
        End Property

        Public Property UserName() As String
            Get
                Return m_sUserName
            End Get
            Set(ByVal value As String)
                m_sUserName = value
            End Set
        End Property

        Public Property Para1() As String
            Get
                Return m_sPara1
            End Get
            Set(ByVal value As String)
                m_sPara1 = value
            End Set
        End Property
        Public Property Para2() As String
            Get
                Return m_sPara2
            End Get
            Set(ByVal value As String)
                m_sPara2 = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the table as is; the Psw conversion is a side effect that needs a non-Nothing
        ''' table with at least one row.
        ''' </summary>
        Public Function GetUserMM(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getusermm")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = Me.m_sUserName
                .Add("@Para1", SqlDbType.VarChar).Value = m_sPara1
                .Add("@Para2", SqlDbType.VarChar).Value = m_sPara2
            End With
            cmmEnd(GetUserMM, 1, 0)
            If GetUserMM IsNot Nothing Then
                If GetUserMM.Rows.Count > 0 Then
                    ' Pslwd must hold a Byte array; Chr maps each byte through the current ANSI
                    ' code page, so bytes 65 and 66 give "AB", while bytes above 127 depend on the
                    ' system locale. Only the first row is used.
                    Dim aByte() As Byte = GetUserMM.Rows(0)("Pslwd"), iTmp As Short, Watsb As New Text.StringBuilder
                    For iTmp = 0 To aByte.Length - 1
                        Watsb.Append(Chr(aByte(iTmp)))
                    Next
                    Me.m_Psw = Watsb.ToString
                End If
            End If
        End Function


    End Class

    ''' <summary>
    ''' Fetches a user's login name and display name from output parameters for one user id.
    ''' </summary>
    Public Class Cls_GetUserName
        Inherits ClsAcNex
        Private m_iOperationUId As Integer
        Public Property OperationUid() As Integer
            Get
                OperationUid = m_iOperationUId
            End Get
            Set(ByVal Value As Integer)
                m_iOperationUId = Value
            End Set
        End Property
        Private m_sUserName As String
        Public ReadOnly Property UserName() As String
            Get
                UserName = m_sUserName
            End Get
        End Property
        Private m_sUserCName As String
        Public ReadOnly Property UserCName() As String
            Get
                UserCName = m_sUserCName
            End Get
        End Property

        ''' <summary>
        ''' Returns cmmEnd's integer; UserName and UserCName change only when it is nonzero, each
        ''' capped at 50 characters.
        ''' </summary>
        Public Function GetUserName(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iResult As Integer
            cmmStar(cnndata, "GetUserName")
            With cmmdata.Parameters
                .Add("@UserID", SqlDbType.Int).Value = Me.OperationUid
                .Add("@UserName", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
                .Add("@UserCName", SqlDbType.VarChar, 50).Direction = ParameterDirection.Output
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                m_sUserName = cmmdata.Parameters("@UserName").Value
                m_sUserCName = cmmdata.Parameters("@UserCName").Value
            End If
            GetUserName = iResult
        End Function
    End Class
    ''' <summary>
    ''' Reads processing rows for a date window and a Short selector, filling in a default window
    ''' when dates are unset.
    ''' </summary>
    Public Class Cls_GetUserProcessing
        Inherits ClsAcNew
        Private m_iStartDate As Date
        Public Property StartDate() As Date
            Get
                StartDate = m_iStartDate
            End Get
            Set(ByVal Value As Date)
                m_iStartDate = Value
            End Set
        End Property

        Private m_iPara As Short
        Public Property Para() As Short
            Get
                Para = m_iPara
            End Get
            Set(ByVal Value As Short)
                m_iPara = Value
            End Set
        End Property
        Private m_iEndDate As Date
        Public Property EndDate() As Date
            Get
                EndDate = m_iEndDate
            End Get
            Set(ByVal Value As Date)
                m_iEndDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Both dates are checked before cmmStar, so the defaults are in place by the time the
        ''' parameters are added.
        ''' </summary>
        Public Function GetUserProcessing(ByVal cnndata As SqlClient.SqlConnection) As DataTable

            ' An unset Date is 1 January of year 1, so Year = 1 marks it unset. It is replaced
            ' with 30 days before now and written back to the field, so later calls on this object
            ' reuse that start rather than a fresh window.
            If m_iStartDate.Year = 1 Then m_iStartDate = Now.AddDays(-30)
            ' An unset end becomes the current time; with neither date set, the window runs from
            ' 30 days ago to now.
            If m_iEndDate.Year = 1 Then m_iEndDate = Now
            cmmStar(cnndata, "GetUserProcessing")
            With cmmdata.Parameters
                .Add("@StartDate", SqlDbType.DateTime).Value = m_iStartDate
                .Add("@Para", SqlDbType.SmallInt).Value = m_iPara
                .Add("@EndDate", SqlDbType.DateTime).Value = m_iEndDate
            End With
            cmmEnd(GetUserProcessing, 1, 0)

        End Function

    End Class
    ''' <summary>
    ''' Sends an ID and a RightCode and reads back role flag, level, owner and right code.
    ''' </summary>
    Public Class Cls_GetUserRight
        Inherits ClsAcNew
        Private m_iID As Integer
        Public Property ID() As Integer
            Get
                ID = m_iID
            End Get
            Set(ByVal Value As Integer)
                m_iID = Value
            End Set
        End Property
        Private m_iIsrole As Short
        Public ReadOnly Property Isrole() As Short
            Get
                Isrole = m_iIsrole
            End Get
        End Property
        Private m_iSlMj As Short
        Public ReadOnly Property SlMj() As Short
            Get
                SlMj = m_iSlMj
            End Get
        End Property
        Private m_iOwner As Integer
        Public ReadOnly Property Owner() As Integer
            Get
                Owner = m_iOwner
            End Get
        End Property
        Private m_iRightCode As Short
        Public Property RightCode() As Short
            Get
                RightCode = m_iRightCode
            End Get
            Set(ByVal Value As Short)
                m_iRightCode = Value
            End Set
        End Property
        ''' <summary>
        ''' The four result fields are copied only when iResult is nonzero, and iResult is returned
        ''' either way.
        ''' </summary>
        Public Function GetUserRight(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim iResult As Integer
            cmmStar(cnndata, "GetUserRight")
            With cmmdata.Parameters
                .Add("@ID", SqlDbType.Int).Value = m_iID
                .Add("@Isrole", SqlDbType.SmallInt).Direction = ParameterDirection.Output
                .Add("@SlMj", SqlDbType.SmallInt).Direction = ParameterDirection.Output
                .Add("@Owner", SqlDbType.Int).Direction = ParameterDirection.Output
                ' Added with a value and no direction, so it is an input parameter, unlike the
                ' three outputs above it.
                .Add("@RightCode", SqlDbType.SmallInt).Value = m_iRightCode
            End With
            cmmEnd(iResult, 1, 0)
            If iResult Then
                m_iIsrole = cmmdata.Parameters("@Isrole").Value
                m_iSlMj = cmmdata.Parameters("@SlMj").Value
                m_iOwner = cmmdata.Parameters("@Owner").Value
                m_iRightCode = cmmdata.Parameters("@RightCode").Value
            End If
            GetUserRight = iResult
        End Function
    End Class


    ''' <summary>
    ''' Reads all right rows for one user id.
    ''' </summary>
    Public Class Cls_GetUserAllRight
        Inherits ClsAcNew
        Private i_UID As Integer
        Public Property UID() As Integer
            Get
                UID = i_UID
            End Get
            Set(ByVal Value As Integer)
                i_UID = Value
            End Set
        End Property

        Public Function GetUserAllRight(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetUserAllRight")
            cmmdata.Parameters.Add("@UID", SqlDbType.Int).Value = i_UID
            cmmEnd(GetUserAllRight, 1, 0)
        End Function

    End Class

    ''' <summary>
    ''' Lists users for a Mode and a Name; it passes 1 and 1 to cmmEnd.
    ''' </summary>
    Public Class Cls_GetUsers
        Inherits ClsAcNew
        Private m_iMode As Integer
        Public Property Mode() As Integer
            Get
                Mode = m_iMode
            End Get
            Set(ByVal Value As Integer)
                m_iMode = Value
            End Set
        End Property

        Private m_sName As String
        Public Property Name() As String
            Get
                Name = m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property
        Public Function GetUsers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetUsers")
            cmmdata.Parameters.Add("@Mode", SqlDbType.Int).Value = m_iMode
            cmmdata.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sName
            cmmEnd(GetUsers, 1, 1)
        End Function
    End Class
    ''' <summary>
    ''' Runs GetUserScript with no inputs and returns its rows.
    ''' </summary>
    Public Class Cls_GetUserScript
        Inherits ClsAcNew
        Public Function GetUserScript(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "GetUserScript")
            cmmEnd(GetUserScript, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Reads rows for one ZTCID string; it passes 0 and 0 to cmmEnd.
    ''' </summary>
    Public Class Cls_GetZTC
        Inherits ClsAcNex
        Private m_sZTCID As String
        Public Property ZTCID() As String
            Get
                ZTCID = m_sZTCID
            End Get
            Set(ByVal Value As String)
                m_sZTCID = Value
            End Set
        End Property

        Public Function GetZTC(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "getZTC")
            cmmdata.Parameters.Add("@ZTCID", SqlDbType.VarChar).Value = m_sZTCID
            cmmEnd(GetZTC, 0, 0)
        End Function
    End Class

    ''' <summary>
    ''' Holds the target, current and previous server/database names and role credentials, and
    ''' returns either the caller's connection or a new one from Cls_ConnectDb.
    ''' </summary>
    Public Class Cls_GetConnect
        Private m_sgServer As String
        Property gServer() As String
            Get
                gServer = m_sgServer
            End Get
            Set(ByVal Value As String)
                m_sgServer = Value
            End Set
        End Property
        Private m_sgDatabase As String
        Property gDatabase() As String
            Get
                gDatabase = m_sgDatabase
            End Get
            Set(ByVal Value As String)
                m_sgDatabase = Value
            End Set
        End Property
        Property PrevServer() As String
            Get
                PrevServer = m_sPrevServer
            End Get
            Set(ByVal Value As String)
                m_sPrevServer = Value
            End Set
        End Property
        Property PrevDatabase() As String
            Get
                PrevDatabase = m_sPrevDatabase
            End Get
            Set(ByVal Value As String)
                m_sPrevDatabase = Value
            End Set
        End Property
        Property CurrentServer() As String
            Get
                CurrentServer = m_sCurrentServer
            End Get
            Set(ByVal Value As String)
                m_sCurrentServer = Value
            End Set
        End Property
        Property CurrentDatabase() As String
            Get
                CurrentDatabase = m_sCurrentDatabase
            End Get
            Set(ByVal Value As String)
                m_sCurrentDatabase = Value
            End Set
        End Property
        Private m_sRoleName As String
        Property RoleName() As String
            Get
                RoleName = m_sRoleName
            End Get
            Set(ByVal Value As String)
                m_sRoleName = Value
            End Set
        End Property
        Private m_sRolePassword As String
        Property RolePassword() As String
            Get
                RolePassword = m_sRolePassword
            End Get
            Set(ByVal Value As String)
                m_sRolePassword = Value
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the same field as gServer, so setting one changes the other.
        ''' </summary>
        Property cccccer() As String
            Get
                cccccer = m_sgServer
            End Get
            Set(ByVal value As String)
                m_sgServer = value
            End Set
        End Property

        ''' <summary>
        ''' Returns currCnnDATA unchanged when the resolved current server and database equal the
        ''' previous ones; otherwise it opens a connection with the role name and password. On any
        ''' exception it writes a log entry and returns Nothing.
        ''' </summary>
        Public Function GetConnect(ByVal currCnnDATA As SqlClient.SqlConnection) As SqlClient.SqlConnection
            Try
                ' When the current names already equal the targets, or the current database is
                ' empty or Nothing, the current names are reset to the targets. With targets S1/D1
                ' and an unset current, current becomes S1/D1; a current of S2/D2 is kept.
                If (m_sCurrentServer = m_sgServer And m_sCurrentDatabase = m_sgDatabase) Or m_sCurrentDatabase = "" Then
                    m_sCurrentDatabase = m_sgDatabase
                    m_sCurrentServer = m_sgServer
                End If
                ' Reuse needs both names to match the previous pair and a non-Nothing connection;
                ' with current and previous both S1/D1 and a connection passed in, that connection
                ' is returned without opening another.
                If m_sCurrentServer = m_sPrevServer And m_sCurrentDatabase = m_sPrevDatabase And Not currCnnDATA Is Nothing Then
                    GetConnect = currCnnDATA
                    Exit Function
                End If
                ' A new Cls_ConnectDb is built on each call that does not reuse, and its Connect
                ' result becomes the return value.
                Dim objcnndb As New ClTo_C.Cls_ConnectDb
                With objcnndb
                    .DatabaseName = Me.m_sCurrentDatabase
                    .ServerName = Me.m_sCurrentServer
                    .User_Pwd = Me.m_sRolePassword
                    .User_uid = m_sRoleName
                    GetConnect = .Connect

                End With
            Catch
                ' Writes the error description to ErrLog.ini in the application's startup folder,
                ' using the current time as the section name; the function then returns Nothing.
                WritePrivateProfileStringw(Now, "GetConnect连接错误", Err.Description, Application.StartupPath & "\ErrLog.ini")
            End Try
        End Function
        ''' <summary>
        ''' Private, and changed only by the reset in GetConnect or through the properties; the
        ''' previous pair is changed only through PrevServer and PrevDatabase, so reuse happens only
        ''' after the caller records them.
        ''' </summary>
        Private m_sCurrentServer As String
        Private m_sCurrentDatabase As String
        Private m_sPrevServer As String
        Private m_sPrevDatabase As String
    End Class
End Module
