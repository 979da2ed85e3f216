''' <summary>
''' Runs a set of delete and drop database commands, and exports a catalog's folders and files from
''' the database to disk. Each command class keeps its inputs in properties. Its one method starts a
''' command named after itself through cmmStar, adds any parameters to cmmdata, and hands its own
''' return value to cmmEnd with 1 and 0. Cls_DB2Disk reads a listing for the inherited CID, creates
''' a folder for each row whose Suffix starts with "#", and writes every other row's content as a
''' file, with its attachments in a sibling "（附件）" folder. Every target path is first checked by
''' IsUnderBase against the base folder.
''' </summary>
Public Module ClTo_D
    Public Class Cls_DeleteCatalog
        Inherits ClsAcNec
        'zaltatro 的 catalog
        Public Function DeleteCatalog(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            '0:失败 1：成功
            cmmStar(cnndata, "DeleteCatalog")
            cmmEnd(DeleteCatalog, 1, 0)
        End Function
    End Class

    Public Class Cls_DelFile
        Inherits ClsAcNec
        '删除db File记录
        Public Function DelFile(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            '0:失败 1：成功
            cmmStar(cnndata, "DelFile")
            cmmEnd(DelFile, 1, 0)
        End Function
    End Class

    Public Class Cls_DB2Disk
        Inherits ClsAcNec
        'db2disk

        Private m_sPath As String
        Public Property Path() As String
            Get
                Path = m_sPath
            End Get
            Set(ByVal Value As String)
                m_sPath = Value
            End Set
        End Property

        ''' <summary>
        ''' Walks the listing once in table order, so the base folder set through Path must already
        ''' exist.
        ''' </summary>
        Public Sub DB2Disk(ByVal cnnData As SqlClient.SqlConnection)
            Dim j As Short
            Dim tt As Long
            Dim t, t1 As DataTable
            Dim sFullPath As String
            Dim k As Integer
            Dim sPath As String
            sPath = Me.m_sPath
            ' Adds a trailing backslash so later concatenation yields a proper path, e.g. "C:\out"
            ' becomes "C:\out\"; an empty Path makes Mid start at 0, which raises an error.
            If Mid(sPath, Len(sPath), 1) <> "\" Then sPath = sPath & "\"
            Dim cFF2D As New Cls_GetFile2Disk
            Dim cGF As New Cls_GetFile
            Dim cGC As New Cls_GetCatalog
            ' CID, OperationUId and Password are inherited from ClsAcNec and select which listing
            ' GetFile2Disk returns.
            tt = Me.m_iCID
            cFF2D.OperationUid = m_iOperationUId
            cFF2D.Password = m_sPassword
            cFF2D.CID = tt
            t = cFF2D.GetFile2Disk(cnnData)
            For j = 0 To t.Rows.Count - 1
                Dim myRow As DataRow
                Dim sSubPath, sPath1, sSubject, sSuffix As String
                myRow = t.Rows(j)
                ' A DBNull Path places the item directly under the base folder.
                sSubPath = IIf(myRow("Path") Is System.DBNull.Value, "", myRow("Path"))
                ' A Suffix whose first character is "#" marks a folder row; any other row is
                ' treated as a file whose ID drives the later lookups.
                If myRow("Suffix").ToString.IndexOf("#"c) = 0 Then
                    If sSubPath = "" Then
                        sSubPath = myRow("Subject").ToString
                    Else
                        sSubPath = sSubPath & "\" & myRow("Subject")
                    End If
                    sFullPath = sPath & sSubPath
                    If IsUnderBase(sPath, sFullPath) Then
                        ' Dir returns the matching name, or "" when nothing exists, and both sides
                        ' are lowercased so a folder that differs only in case is not created
                        ' again. MkDir creates only the last level, so a parent folder's row must
                        ' come before the rows inside it.
                        sPath1 = Dir(sFullPath, vbDirectory).ToLower
                        If sPath1 <> myRow("Subject").ToString.ToLower Then
                            MkDir(sPath & sSubPath)
                        End If
                    End If
                Else
                    ' tt now holds the row's own ID and is reused for the catalog, file and
                    ' attachment lookups below.
                    tt = myRow("ID")
                    sFullPath = sPath + IIf(myRow("Path") Is System.DBNull.Value, "", myRow("Path")) 'path
                    cGC.CID = tt
                    t1 = cGC.GetCatalog(cnnData)
                    sSubject = myRow("subject").ToString
                    ' A subject holding a character that Windows forbids in file names is replaced
                    ' by "HHH_" plus the ID. Str(42) gives " 42" with a sign space, which the
                    ' trims remove, so ID 42 becomes "HHH_42".
                    If InStr(1, sSubject, "|", CompareMethod.Text) > 0 Or InStr(1, sSubject, "/", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, "\", CompareMethod.Text) > 0 Or InStr(1, sSubject, "<", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, ">", CompareMethod.Text) > 0 Or InStr(1, sSubject, ":", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, "?", CompareMethod.Text) > 0 Or InStr(1, sSubject, "*", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, """", CompareMethod.Text) Or InStr(1, sSubject, vbCr, CompareMethod.Text) _
                        Or InStr(1, sSubject, vbLf, CompareMethod.Text) > 0 Then sSubject = "HHH_" & RTrim(LTrim(Str(tt)))
                    If Trim(sSubject) = "" Then sSubject = "HHH_" & RTrim(LTrim(Str(tt)))
                    ' GetCatalog must return at least one row for this ID, because its first row
                    ' supplies the extension that is appended to the subject.
                    sSuffix = t1.Rows(0).Item("suffix").ToString  'suffix
                    k = t1.Rows(0).Item("Mode")
                    cGF.CID = tt
                    t1 = cGF.GetFile(cnnData)
                    sPath1 = sFullPath
                    ' The file and its attachment folder are both checked, and if either falls
                    ' outside the base folder, neither is written.
                    If IsUnderBase(sPath, sPath1 & "\" & sSubject & sSuffix) _
                        And IsUnderBase(sPath, sFullPath & "\" & sSubject & sSuffix & "（附件）") Then
                        BinaryToFileQ(sPath1 & "\" & sSubject & sSuffix, t1)
                        ' Attachments go into a folder named after the full file name plus "（附件）",
                        ' e.g. "report.doc（附件）" beside "report.doc".
                        Me.FuJian(sFullPath & "\" & sSubject & sSuffix & "（附件）", tt, cnnData)
                    End If
                End If
                myRow = Nothing
            Next
        End Sub

        ''' <summary>
        ''' Writes every attachment of item iID into sDir, creating the folder only when at least
        ''' one attachment exists.
        ''' </summary>
        Private Sub FuJian(ByVal sDir As String, ByVal iID As Long, ByVal cnnData As SqlClient.SqlConnection)
            Dim t As DataTable
            Dim cfe As New Cls_GetFile_Ext
            Dim cfe1 As New Cls_GetFile_Ext_No
            Dim iSeq, iCount As Integer
            Dim sSubject, sSuffix As String
            cfe.CID = iID
            t = cfe.GetFile_ext(cnnData)
            iCount = t.Rows.Count
            If iCount > 0 Then
                ' Dir on the folder path with a trailing backslash returns "" when the folder does
                ' not exist.
                If Dir(sDir & "\", vbDirectory) = "" Then
                    MkDir(sDir)
                End If
                ' Each attachment is fetched again by its sequence number, so sequences are
                ' expected to run from 1 up to the row count.
                For iSeq = 1 To t.Rows.Count
                    Dim t1 As DataTable
                    cfe1.CID = iID
                    cfe1.Sequence = iSeq
                    t1 = cfe1.GetFile_Ext_No(cnnData)

                    sSuffix = t1.Rows(0).Item("Suffix").ToString
                    sSubject = t1.Rows(0).Item("Subject").ToString
                    ' iCount is overwritten with the row's own Sequence for naming; the loop bound
                    ' was already taken from t.Rows.Count, so the loop is not affected.
                    iCount = t1.Rows(0).Item("Sequence")
                    If InStr(1, sSubject, "|", CompareMethod.Text) > 0 Or InStr(1, sSubject, "/", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, "\", CompareMethod.Text) > 0 Or InStr(1, sSubject, "<", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, ">", CompareMethod.Text) > 0 Or InStr(1, sSubject, ":", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, "?", CompareMethod.Text) > 0 Or InStr(1, sSubject, "*", CompareMethod.Text) > 0 _
                        Or InStr(1, sSubject, """", CompareMethod.Text) Or InStr(1, sSubject, vbCr, CompareMethod.Text) _
                        Or InStr(1, sSubject, vbLf, CompareMethod.Text) > 0 Then
                        ' For ID 42 and sequence 3, an unusable subject becomes "HHH_42-3", so
                        ' each attachment of one item gets its own name.
                        sSubject = "HHH_" & RTrim(LTrim(Str(iID))) & "-" & RTrim(LTrim(Str(iCount)))
                    End If
                    If Trim(sSubject) = "" Then
                        ' A blank attachment name gets "HHH_<ID>-<Sequence>" too.
                        sSubject = "HHH_" & RTrim(LTrim(Str(iID))) & "-" & RTrim(LTrim(Str(iCount)))
                    End If
                    ' Checked against sDir rather than the export base, so an attachment cannot
                    ' leave its own folder.
                    If IsUnderBase(sDir, sDir & "\" & sSubject & sSuffix) Then
                        Me.BinaryToFileQ(sDir & "\" & sSubject & sSuffix, t1)
                    End If
                Next
            End If
            t.Dispose()
        End Sub

        ''' <summary>
        ''' GetFullPath resolves ".." and "." segments before comparing, so "C:\out\..\x.txt"
        ''' becomes "C:\x.txt" and fails against base "C:\out". The comparison ignores case, as
        ''' Windows paths do.
        ''' </summary>
        Private Function IsUnderBase(ByVal sBase As String, ByVal sTarget As String) As Boolean
            Dim sFullBase As String = System.IO.Path.GetFullPath(sBase)
            ' The trailing separator stops a sibling such as "C:\out2\a" from matching base
            ' "C:\out".
            If Not sFullBase.EndsWith("\") Then sFullBase = sFullBase & "\"
            Dim sFullTarget As String = System.IO.Path.GetFullPath(sTarget)
            Return sFullTarget.StartsWith(sFullBase, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Writes the byte array in the first row's Content column to sFileName. A missing table
        ''' shows a message box and writes nothing, and a DBNull Content also leaves no file.
        ''' </summary>
        Private Sub BinaryToFileQ(ByVal sFileName As String, ByVal rsFILE As DataTable)
            If rsFILE Is Nothing Then
                MsgBox("正文丢失")
                Exit Sub
            End If
            If rsFILE.Rows(0).Item("Content") Is System.DBNull.Value Then Exit Sub
            Dim bin() As Byte
            Dim fInfo As New System.IO.FileInfo(sFileName) 'create
            ' FileMode.Create makes a new file or truncates an existing one, so a repeated export
            ' overwrites earlier output.
            Dim fstream As System.IO.FileStream = fInfo.Open(System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
            bin = rsFILE.Rows(0).Item("Content")
            With fstream
                .Position = 0
                .Write(bin, 0, bin.Length)
                .Flush()
                .Close()
            End With
        End Sub
    End Class

    Public Class Cls_DropServer
        Inherits ClsAcNew
        Private m_sName As String
        Public Property Name() As String
            Get
                Name = m_sName
            End Get
            Set(ByVal Value As String)
                m_sName = Value
            End Set
        End Property

        Public Function DropServer(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "DropServer")
            ' The server name is sent as VarChar @Name; an unset name leaves the value Nothing.
            cmmdata.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sName
            cmmEnd(DropServer, 1, 0)
        End Function

    End Class

    Public Class Cls_DropDbName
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
        Public Function DropDbName(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "DropDbName")
            ' The database name goes into @Name and the server into @ServerName.
            cmmdata.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sDatabaseName
            cmmdata.Parameters.Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
            cmmEnd(DropDbName, 1, 0)
        End Function

    End Class

    Public Class Cls_DropUser
        Inherits ClsAcNew
        Private m_iUid As Integer
        Public Property Uid() As Integer
            Get
                Uid = m_iUid
            End Get
            Set(ByVal Value As Integer)
                m_iUid = Value
            End Set
        End Property
        Public Function DropUser(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "DropUser")
            ' The user to drop is identified by the integer @Uid.
            cmmdata.Parameters.Add("@Uid", SqlDbType.Int).Value = m_iUid
            cmmEnd(DropUser, 1, 0)
        End Function
    End Class

    Public Class Cls_DelRpt
        Inherits ClsAcNec
        Private m_iRptCID As Integer
        Public Property RptCID() As Integer
            Get
                RptCID = m_iRptCID
            End Get
            Set(ByVal VALUE As Integer)
                m_iRptCID = VALUE
            End Set
        End Property
        Public Function DelRpt(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "DelRpt")
            ' The property is RptCID, but its value is sent as @RptID.
            cmmdata.Parameters.Add("@RptID", SqlDbType.Int).Value = m_iRptCID
            cmmEnd(DelRpt, 1, 0)
        End Function
    End Class

    Public Class Cls_DelMail_Attach
        Inherits ClsAcNec
        'del Mail Attach
        Private m_iBatch As Integer
        ''' <summary>
        ''' The property is Short while the backing field is Integer, so values set through it stay
        ''' within -32768 to 32767.
        ''' </summary>
        Public Property Batch() As Short
            Get
                Batch = m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property

        Private m_iSequence As Integer
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property

        Public Function DelMail_Attach(ByVal cnndata As System.Data.SqlClient.SqlConnection) As Integer
            Dim cmm As SqlClient.SqlParameterCollection
            cmmStar(cnndata, "DelMail_Attach")
            cmm = cmmdata.Parameters
            ' Both values are sent as SmallInt, matching the Short range of the properties.
            cmm.Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
            cmm.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            cmm = Nothing
            cmmEnd(DelMail_Attach, 1, 0)
        End Function
    End Class
    Public Class Cls_DelFile_Ext_No
        Inherits ClsAcNec
        'del File Ext_imageNO
        Private m_iSequence As Short
        Public Property Sequence() As Short
            Get
                Sequence = m_iSequence
            End Get
            Set(ByVal Value As Short)
                m_iSequence = Value
            End Set
        End Property
        Public Function DelFile_Ext_No(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "Delfile_ext_No")
            ' Only @Sequence is added here, so any other key the command needs has to come from
            ' the base class.
            cmmdata.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
            cmmEnd(DelFile_Ext_No, 1, 0)
        End Function
    End Class
    Public Class Cls_DelMailtoBatchSequence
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

        Private m_iMailID As Integer
        Public Property MailID() As Integer
            Get
                MailID = m_iMailID
            End Get
            Set(ByVal Value As Integer)
                m_iMailID = Value
            End Set
        End Property
        Public Function DelMailtoBatchSequence(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "DelMailtoBatchSequence")
            ' The Short fields are widened into Int parameters, so every value set through the
            ' properties fits.
            cmmdata.Parameters.Add("@Batch", SqlDbType.Int).Value = m_iBatch
            cmmdata.Parameters.Add("@Sequence", SqlDbType.Int).Value = m_iSequence
            cmmdata.Parameters.Add("@MailID", SqlDbType.Int).Value = m_iMailID
            cmmEnd(DelMailtoBatchSequence, 1, 0)
        End Function
    End Class

End Module
