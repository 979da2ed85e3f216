' Copies stored files and their attachments from a SQL Server database into a folder tree on disk,
' and wraps a set of stored procedures that delete records, drop database objects and return
' investment report tables. Cls_DB2Disk reads a listing for the inherited CID, creates a folder
' for each row whose Suffix starts with "#", and for every other row reads the catalog suffix,
' fetches the content bytes and writes them out, then FuJian writes that row's numbered
' attachments into a sibling folder. Each remaining class keeps its inputs in properties and, in
' one method named like the class, calls cmmStar with the connection and a procedure name, adds
' the stored values to cmmdata, and calls cmmEnd to fill the method's return value. The properties
' are read only when that method runs, so they must be set before the call.
Option Strict Off
Option Explicit On
Imports System.data.sqlclient
Imports ZaltaTro.ClToMod
''' <summary>
''' The classes below are nested in this module, so outside code reaches them through the module
''' name or an import of it.
''' </summary>
Public Module ClTo_D
''' <summary>
''' Writes the database-held files for one CID to disk under Path. DB2Disk is the only public entry
''' point; FuJian and BinaryToFileQ are the steps it calls for each file row.
''' </summary>
Public Class Cls_DB2Disk
    Inherits ClToMod.ClsAcNec

    ''' <summary>
    ''' Root folder for the export, set through Path before DB2Disk runs; DB2Disk copies it into a
    ''' local and adds a trailing backslash there, so the stored value is never changed.
    ''' </summary>
    Private m_sPath As String
    Public Property Path() As String
        Get
            Return m_sPath
        End Get
        Set(ByVal value As String)
            m_sPath = value
        End Set
    End Property

    ''' <summary>
    ''' Walks the listing from GetFile2Disk once in row order: folder rows are created before the
    ''' loop moves on, and file rows expect their Path folder to be there when they are written. The
    ''' connection is passed unchanged to every query helper and to FuJian.
    ''' </summary>
    Public Sub DB2Disk(ByVal cnnData As SqlClient.SqlConnection)
        ' The three query helpers are created once and reused for every row; only their CID is
        ' reset before each query.
        Dim MyrsFile2Disk As New ClTo_G.Cls_GetFile2Disk
        Dim MyrsCatalog As New ClTo_G.Cls_GetCatalog
        Dim MyrsFile As New ClTo_G.Cls_GetFile
        Dim iSeq As Short
        Dim iCID As Long
        Dim iMode As Integer
        Dim rsFile2Disk As DataTable, rsFile As DataTable
        Dim sPath As String, sSubPath As String
        ' Working copy of the root, so adding the backslash below leaves m_sPath as the caller set
        ' it.
        Dim sRoot As String = m_sPath
        Dim sSubject As String
        Dim sSuffix As String, sTmp As String
        Dim iCount As Short
        Dim dr As DataRow
        ' Path must be set and non-empty: with an empty string Len gives 0 and Mid rejects a start
        ' of 0 with an exception. Example: "C:\Out" becomes "C:\Out\", while "C:\Out\" is kept as
        ' is.
        If Mid(sRoot, Len(sRoot), 1) <> "\" Then sRoot = sRoot & "\"
        ' m_iCID is inherited from ClsAcNec and selects which listing GetFile2Disk returns; iCID
        ' is overwritten per file row further down, after the listing has already been read.
        iCID = Me.m_iCID
        MyrsFile2Disk.CID = iCID
        rsFile2Disk = MyrsFile2Disk.GetFile2Disk(cnnData)
        ' Upper bound of a zero-based loop, so an empty listing gives -1 and the loop body never
        ' runs.
        iCount = rsFile2Disk.Rows.Count - 1
        For iSeq = 0 To iCount
            dr = rsFile2Disk.Rows(iSeq)
            ' A NULL Path is treated as the root itself; Option Strict Off lets the Object
            ' returned by IIf be assigned to a String.
            sSubPath = IIf(dr("Path") Is DBNull.Value, "", dr("Path"))
            ' Only a "#" as the first character marks a folder row: "#x" gives index 0 and is a
            ' folder, "x#" gives 1 and is treated as a file, and no "#" gives -1.
            If dr("Suffix").ToString.IndexOf("#"c) = 0 Then
                '为了解决在子目录下子目录命令重复
                If sSubPath = "" Then
                    ' With no parent path the folder sits directly under the root, e.g. Subject
                    ' "Docs" gives "Docs"; with Path "A" the next branch gives "A\Docs".
                    sSubPath = dr("Subject").ToString
                Else
                    sSubPath = sSubPath & "\" & dr("Subject")
                End If
                sPath = sRoot & sSubPath
                ' Dir with the Directory attribute returns the matching entry's name or an empty
                ' string; both sides are lowercased, so an existing "DOCS" counts as a match for
                ' Subject "docs" and no folder is made.
                sTmp = Dir(sPath, FileAttribute.Directory).ToLower
                If sTmp <> dr("Subject").ToString.ToLower Then
                    MkDir(sRoot & sSubPath)
                End If
            Else
                ' From here iCID is the row's own ID, used for the catalog lookup, the content
                ' fetch, fallback names and the attachment lookup.
                iCID = dr("ID")
                '20050830 子目录化
                sPath = sRoot + IIf(dr("Path") Is DBNull.Value, "", dr("Path"))
                ' The catalog query is only used for its first row's suffix and Mode, so it must
                ' return at least one row or Rows(0) throws.
                MyrsCatalog.CID = iCID
                rsFile = MyrsCatalog.GetCatalog(cnnData)
                sSubject = dr("subject").ToString
                ' A subject holding any of | / \ < > : ? * ", carriage return or line feed is
                ' replaced by "HHH_" plus the ID. Str puts a leading space before positive
                ' numbers, which Trim removes: ID 42 gives "HHH_42", not "HHH_ 42".
                If InStr(1, sSubject, "|", CompareMethod.Text) > 0 Or InStr(1, sSubject, "/", CompareMethod.Text) > 0 Or InStr(1, sSubject, "\", CompareMethod.Text) > 0 Or InStr(1, sSubject, "<", CompareMethod.Text) > 0 Or InStr(1, sSubject, ">", CompareMethod.Text) > 0 Or InStr(1, sSubject, ":", CompareMethod.Text) > 0 Or InStr(1, sSubject, "?", CompareMethod.Text) > 0 Or InStr(1, sSubject, "*", CompareMethod.Text) > 0 Or InStr(1, sSubject, Chr(34), CompareMethod.Text) > 0 Or InStr(1, sSubject, Chr(13), CompareMethod.Text) > 0 Or InStr(1, sSubject, Chr(10), CompareMethod.Text) > 0 Then sSubject = "HHH_" & (Trim(Str(iCID)))
                ' A blank or all-space subject gets the same "HHH_" plus ID name, so every written
                ' file has a non-empty base name.
                If Trim(sSubject) = "" Then sSubject = "HHH_" & (Trim(Str(iCID)))
                ' The catalog suffix is appended verbatim, so it has to carry its own dot, e.g.
                ' Subject "Report" with ".doc" gives "Report.doc".
                sSuffix = rsFile.Rows(0)("suffix").ToString
                iMode = rsFile.Rows(0)("Mode")
                MyrsFile.CID = iCID
                ' rsFile is reused: it now holds the content table that BinaryToFileQ writes from
                ' instead of the catalog row.
                rsFile = MyrsFile.GetFile(cnnData)
                ' Example: Path "A", Subject "Report", Suffix ".doc" under root "C:\Out\" writes
                ' "C:\Out\A\Report.doc".
                BinaryToFileQ(sPath & "\" & sSubject & sSuffix, rsFile)
                ' Attachments go into a folder named after the full file name plus the literal
                ' suffix shown, so each file's attachments stay apart even when files share a
                ' folder.
                FuJian(sPath & "\" & sSubject & sSuffix & "（附件）", iCID, cnnData)
            End If
            ' The row reference is released at the end of each pass; the next pass assigns a fresh
            ' row.
            dr = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Writes every attachment of record iID into folder sDir. It lists them with GetFile_Ext, then
    ''' fetches each one separately by sequence number with GetFile_Ext_No and writes it through
    ''' BinaryToFileQ. The folder is only created when there is at least one attachment, so records
    ''' without attachments leave no empty folder behind.
    ''' </summary>
    Private Sub FuJian(ByVal sDir As String, ByVal iID As Long, ByVal cnnData As SqlClient.SqlConnection)
        Dim MyrsFile As New ClTo_G.Cls_GetFile_Ext
        Dim MyrsFileExtNo As New ClTo_G.Cls_GetFile_Ext_No
        Dim rsFile As DataTable, rsFileNo As DataTable
        Dim iSeq As Integer
        Dim sSuffix As String, sSubject As String
        Dim iCount As Integer
        MyrsFile.CID = iID
        rsFile = MyrsFile.GetFile_ext(cnnData)
        iCount = rsFile.Rows.Count
        If iCount > 0 Then
            ' Dir returns an empty string when the folder does not exist yet; only then is it
            ' created, so an existing folder from an earlier run is reused.
            If Dir(sDir & "\", FileAttribute.Directory) = vbNullString Then
                Call MkDir(sDir)
            End If
            ' Sequences are requested as 1 through the listed row count, so each number in that
            ' range must exist for iID; an empty GetFile_Ext_No result makes Rows(0) below throw.
            ' The bound is evaluated once when the loop starts, so reusing iCount below does not
            ' change the number of passes.
            For iSeq = 1 To rsFile.Rows.Count
                MyrsFileExtNo.CID = iID
                MyrsFileExtNo.Sequence = iSeq
                ' Each attachment is fetched as its own one-row table, which BinaryToFileQ reads
                ' through Rows(0).
                rsFileNo = MyrsFileExtNo.GetFile_Ext_No(cnnData)
                sSuffix = rsFileNo.Rows(0)("Suffix").ToString
                sSubject = rsFileNo.Rows(0)("Subject").ToString
                ' iCount now holds the stored Sequence of this attachment and is used only in the
                ' fallback name.
                iCount = rsFileNo.Rows(0)("Sequence")
                ' Same character screen as for main files, but the fallback name also carries the
                ' sequence: ID 42 and sequence 3 give "HHH_42-3", so two attachments of one record
                ' with bad names do not collide.
                If InStr(1, sSubject, "|", CompareMethod.Text) > 0 Or InStr(1, sSubject, "/", CompareMethod.Text) > 0 Or InStr(1, sSubject, "\", CompareMethod.Text) > 0 Or InStr(1, sSubject, "<", CompareMethod.Text) > 0 Or InStr(1, sSubject, ">", CompareMethod.Text) > 0 Or InStr(1, sSubject, ":", CompareMethod.Text) > 0 Or InStr(1, sSubject, "?", CompareMethod.Text) > 0 Or InStr(1, sSubject, "*", CompareMethod.Text) > 0 Or InStr(1, sSubject, Chr(34), CompareMethod.Text) > 0 _
                    Or InStr(1, sSubject, Chr(13), CompareMethod.Text) > 0 Or InStr(1, sSubject, Chr(10), CompareMethod.Text) > 0 Then sSubject = "HHH_" & (Trim(Str(iID))) & "-" & (Trim(Str(iCount)))
                If Trim(sSubject) = "" Then sSubject = "HHH_" & (Trim(Str(iID))) & "-" & (Trim(Str(iCount)))
                BinaryToFileQ(sDir & "\" & sSubject & sSuffix, rsFileNo)
            Next
        End If
        ' Only the listing table is disposed here; it is the one table created before the loop.
        rsFile.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the byte array in column Content of the first row to sFileName. A Nothing table shows
    ''' a message box and writes nothing; a NULL Content returns quietly without creating a file; an
    ''' empty table throws at Rows(0).
    ''' </summary>
    Private Sub BinaryToFileQ(ByVal sFileName As String, ByVal rsFILE As DataTable)
        Dim Info As System.IO.FileInfo
        Dim fs As System.IO.FileStream
        Dim filebyte() As Byte
        If rsFILE Is Nothing Then
            MsgBox("正文丢失") : Exit Sub
        End If
        ' Checked before the file is opened, so a NULL content never leaves an empty file on disk.
        If rsFILE.Rows(0)("Content") Is DBNull.Value Then Exit Sub
        Info = New System.IO.FileInfo(sFileName)
        ' FileMode.Create overwrites an existing file of the same name, so two rows that resolve
        ' to the same name leave only the later one's bytes.
        fs = Info.Open(IO.FileMode.Create, IO.FileAccess.ReadWrite)
        ' The Content column must hold a Byte array; any other type fails this conversion.
        filebyte = CType(rsFILE.Rows(0)("Content"), Byte())
        fs.Position = 0
        fs.Write(filebyte, 0, filebyte.Length)
        fs.Flush()
        fs.Close()

    End Sub

End Class
''' <summary>
''' Runs DeleteCatalog and returns the first result table that has a FileDir column.
''' </summary>
Public Class Cls_DeleteCatalog
    Inherits ClToMod.ClsAcNec
    ''' <summary>
    ''' ByRef on the connection lets the callee replace the caller's variable; callers should not
    ''' expect it to stay the same object.
    ''' </summary>
    Public Function DeleteCatalog(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Dim i As Short
        Call cmmStar(cnndata, "DeleteCatalog")
        Call cmmEnd(DeleteCatalog, 1, 0, 0)
        ' If the table from cmmEnd has no FileDir column, this steps through the tables of its
        ' DataSet from index 1 upward until one has it or the last is reached. Example: three
        ' tables with FileDir in table 2 gives i = 1, then 2, and returns table 2. With no match
        ' the last table is returned, and the table must belong to a DataSet, since its DataSet
        ' property is read.
        Do While DeleteCatalog.Columns("FileDir") Is Nothing And i < DeleteCatalog.DataSet.Tables.Count - 1
            i = i + 1
            DeleteCatalog = DeleteCatalog.DataSet.Tables(i)
        Loop
    End Function
End Class
''' <summary>
''' Runs DelFile with no parameters of its own and returns the Integer produced by cmmEnd.
''' </summary>
Public Class Cls_DelFile
    Inherits ClToMod.ClsAcNec
    Public Function DelFile(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DelFile")
        Call cmmEnd(DelFile, 1, 0)
    End Function
End Class
''' <summary>
''' Uses base class ClsAcNew instead of ClsAcNec; the call pattern is the same.
''' </summary>
Public Class Cls_DelFileVers
    Inherits ClToMod.ClsAcNew
    Private m_iID As Integer
    Public Property ID() As Integer
        Get
            Return m_iID
        End Get
        Set(ByVal value As Integer)
            m_iID = value
        End Set
    End Property
    Public Function DelFileVers(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DelFileVers")
        ' Every class here that sends parameters adds them between cmmStar and cmmEnd, and that
        ' order must be kept when adding new ones.
        cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = m_iID
        Call cmmEnd(DelFileVers, 1, 0)
    End Function
End Class
Public Class Cls_DelFile_Ext_No
    Inherits ClToMod.ClsAcNec
    ''' <summary>
    ''' Only the attachment Sequence is sent as a parameter; a record ID, if any, would have to come
    ''' from the base class.
    ''' </summary>
    Private m_iSequence As Short
    Public Property Sequence() As Short
        Get
            Return m_iSequence
        End Get
        Set(ByVal value As Short)
            m_iSequence = value
        End Set
    End Property
    Public Function DelFile_Ext_No(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "Delfile_ext_No")
        cmmdata.Parameters.Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
        ' This call passes a third argument, 999, like the other table-returning classes below;
        ' the two-argument form is used where an Integer is returned.
        Call cmmEnd(DelFile_Ext_No, 1, 0, 999)
    End Function
End Class
Public Class Cls_DelMail_Attach
    Inherits ClToMod.ClsAcNec
    ''' <summary>
    ''' Stored as Integer, but the only writers are the Short setters below, so the values always
    ''' stay in Short range and the getters' narrowing cannot overflow.
    ''' </summary>
    Private m_iBatch As Integer
    Private m_iSequence As Integer
    Public Property Batch() As Short
        Get
            Return m_iBatch
        End Get
        Set(ByVal value As Short)
            m_iBatch = value
        End Set
    End Property
    Public Property Sequence() As Short
        Get
            Return m_iSequence
        End Get
        Set(ByVal value As Short)
            m_iSequence = value
        End Set
    End Property
    Public Function DelMail_Attach(ByVal cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DelMail_Attach")
        With cmmdata.Parameters
            ' Both values are sent as SmallInt, which matches the Short range the properties
            ' enforce.
            .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
            .Add("@Sequence", SqlDbType.SmallInt).Value = m_iSequence
        End With
        Call cmmEnd(DelMail_Attach, 1, 0)
    End Function

End Class
Public Class Cls_DelMailtoBatchSequence
    Inherits ClToMod.ClsAcNec
    ''' <summary>
    ''' Kept as Short but sent below as Int parameters; widening loses nothing.
    ''' </summary>
    Private m_iBatch As Short
    Private m_iSequence As Short
    Private m_iMailID As Long
    Public Property Batch() As Short
        Get
            Return m_iBatch
        End Get
        Set(ByVal value As Short)
            m_iBatch = value
        End Set
    End Property
    Public Property Sequence() As Short
        Get
            Return m_iSequence
        End Get
        Set(ByVal value As Short)
            m_iSequence = value
        End Set
    End Property
    Public Property MailID() As Long
        Get
            Return m_iMailID
        End Get
        Set(ByVal value As Long)
            m_iMailID = value
        End Set
    End Property

    Public Function DelMailtoBatchSequence(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DelMailtoBatchSequence")
        cmmdata.Parameters.Add("@Batch", SqlDbType.Int).Value = m_iBatch
        cmmdata.Parameters.Add("@Sequence", SqlDbType.Int).Value = m_iSequence
        ' MailID is a Long and is sent as BigInt, so the full 64-bit range is passed through.
        cmmdata.Parameters.Add("@MailID", SqlDbType.BigInt).Value = m_iMailID
        Call cmmEnd(DelMailtoBatchSequence, 1, 0)
    End Function
End Class
''' <summary>
''' Removes mail-to entries by PMMID through DelProcessMMailto and returns cmmEnd's Integer result.
''' </summary>
Public Class Cls_DelProcessMMailto
    Inherits ClToMod.ClsAcNew
    Private m_iPMMID As Integer
    Public Property PMMID() As Integer
        Get
            Return m_iPMMID
        End Get
        Set(ByVal value As Integer)
            m_iPMMID = value
        End Set
    End Property
    Public Function DelProcessMMailto(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DelProcessMMailto")
        cmmdata.Parameters.Add("@PMMID", SqlDbType.Int).Value = m_iPMMID
        Call cmmEnd(DelProcessMMailto, 1, 0)
    End Function
End Class
''' <summary>
''' Takes the connection ByVal, unlike most classes here, so the caller's variable cannot be
''' replaced by the callee.
''' </summary>
Public Class Cls_DelProcessModel
    Inherits ClToMod.ClsAcNew
    Private m_iPMID As Integer
    Public Property PMID() As Integer
        Get
            Return m_iPMID
        End Get
        Set(ByVal value As Integer)
            m_iPMID = value
        End Set
    End Property
    Public Function DelProcessModel(ByVal cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DelProcessModel")
        cmmdata.Parameters.Add("@PMID", SqlDbType.Int).Value = m_iPMID
        Call cmmEnd(DelProcessModel, 1, 0)
    End Function
End Class
Public Class Cls_DelRpt
    Inherits ClToMod.ClsAcNec
    Private m_iRptCID As Integer
    Public Property RptCID() As Integer
        Get
            Return m_iRptCID
        End Get
        Set(ByVal value As Integer)
            m_iRptCID = value
        End Set
    End Property
    Public Function DelRpt(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DelRpt")
        ' The value passed is the stored RptCID, sent as an Int.
        cmmdata.Parameters.Add("@RptID", SqlDbType.Int).Value = m_iRptCID
        Call cmmEnd(DelRpt, 1, 0)
    End Function
End Class
''' <summary>
''' Sends a database name and a server name to DropDbName; both are VarChar without a set size, so
''' SqlClient sizes each one from its value.
''' </summary>
Public Class Cls_DropDbName
    Inherits ClToMod.ClsAcNew
    Private m_sDatabaseName As String
    Private m_sServerName As String
    Public Property DatabaseName() As String
        Get
            Return m_sDatabaseName
        End Get
        Set(ByVal value As String)
            m_sDatabaseName = value
        End Set
    End Property
    Public Property ServerName() As String
        Get
            Return m_sServerName
        End Get
        Set(ByVal value As String)
            m_sServerName = value
        End Set
    End Property
    Public Function DropDbName(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DropDbName")
        cmmdata.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sDatabaseName
        cmmdata.Parameters.Add("@ServerName", SqlDbType.VarChar).Value = m_sServerName
        Call cmmEnd(DropDbName, 1, 0)
    End Function
End Class
''' <summary>
''' Sends one server name to DropServer and returns cmmEnd's Integer result.
''' </summary>
Public Class Cls_DropServer
    Inherits ClToMod.ClsAcNew
    Private m_sName As String
    Public Property Name() As String
        Get
            Return m_sName
        End Get
        Set(ByVal value As String)
            m_sName = value
        End Set
    End Property
    Public Function DropServer(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DropServer")
        cmmdata.Parameters.Add("@Name", SqlDbType.VarChar).Value = m_sName
        Call cmmEnd(DropServer, 1, 0)
    End Function
End Class
''' <summary>
''' Sends the integer Uid to DropUser and returns cmmEnd's Integer result.
''' </summary>
Public Class Cls_DropUser
    Inherits ClToMod.ClsAcNew

    Private m_iUid As Integer
    Public Property Uid() As Integer
        Get
            Return m_iUid
        End Get
        Set(ByVal value As Integer)
            m_iUid = value
        End Set
    End Property

    Public Function DropUser(ByRef cnndata As SqlClient.SqlConnection) As Integer
        Call cmmStar(cnndata, "DropUser")
        cmmdata.Parameters.Add("@Uid", SqlDbType.Int).Value = m_iUid
        Call cmmEnd(DropUser, 1, 0)
    End Function
End Class
''' <summary>
''' Uses base class ClsAcNex, a third base besides ClsAcNec and ClsAcNew; it sends a BigInt ID and
''' returns a table.
''' </summary>
Public Class Cls_DwtzFCName
    Inherits ClToMod.ClsAcNex
    Private m_iID As Long
    Public Property ID() As Long
        Get
            Return m_iID
        End Get
        Set(ByVal value As Long)
            m_iID = value
        End Set
    End Property
    Public Function DwtzFCName(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DwtzFCName")
        cmmdata.Parameters.Add("@ID", SqlDbType.BigInt).Value = m_iID
        Call cmmEnd(DwtzFCName, 1, 0, 999)
    End Function
End Class
''' <summary>
''' Sends all seventeen stored values to DwtzInfo on every call, whatever Operation holds, and
''' returns the result table. Any property left unset goes out with its default value rather than
''' being left out.
''' </summary>
Public Class Cls_DwtzInfo
    Inherits ClToMod.ClsAcNec
    Private m_sOperation As String
    Private m_iID As Long
    Private m_iSeq As Short
    ''' <summary>
    ''' Sent as SQL datetime, which only accepts dates from 1753 on, while an unset Date holds the
    ''' minimum .NET date; TzDate should therefore be set before every call.
    ''' </summary>
    Private m_dTzDate As Date
    Private m_sTzXM As String
    Private m_sTzDw As String
    ''' <summary>
    ''' Despite the i prefix, the eight amounts are Double and go out as Money, which SQL Server
    ''' stores with four decimal places.
    ''' </summary>
    Private m_iTzJe1 As Double
    Private m_iTzJe2 As Double
    Private m_iTzJe3 As Double
    Private m_iTzJe4 As Double
    Private m_iTzJe5 As Double
    Private m_iTzJe6 As Double
    Private m_iTzJe7 As Double
    Private m_iTzJe8 As Double
    Private m_sDesc1 As String
    Private m_sDesc2 As String
    Private m_sDesc3 As String
    Public Property Operation() As String
        Get
            Return m_sOperation
        End Get
        Set(ByVal value As String)
            m_sOperation = value
        End Set
    End Property
    Public Property ID() As Long
        Get
            Return m_iID
        End Get
        Set(ByVal value As Long)
            m_iID = value
        End Set
    End Property
    Public Property Seq() As Short
        Get
            Return m_iSeq
        End Get
        Set(ByVal value As Short)
            m_iSeq = value
        End Set
    End Property
    Public Property TzDate() As Date
        Get
            Return m_dTzDate
        End Get
        Set(ByVal value As Date)
            m_dTzDate = value
        End Set
    End Property
    Public Property TzXM() As String
        Get
            Return m_sTzXM
        End Get
        Set(ByVal value As String)
            m_sTzXM = value
        End Set
    End Property
    Public Property TzDw() As String
        Get
            Return m_sTzDw
        End Get
        Set(ByVal value As String)
            m_sTzDw = value
        End Set
    End Property
    Public Property TzJe1() As Double
        Get
            Return m_iTzJe1
        End Get
        Set(ByVal value As Double)
            m_iTzJe1 = value
        End Set
    End Property
    Public Property TzJe2() As Double
        Get
            Return m_iTzJe2
        End Get
        Set(ByVal value As Double)
            m_iTzJe2 = value
        End Set
    End Property
    Public Property TzJe3() As Double
        Get
            Return m_iTzJe3
        End Get
        Set(ByVal value As Double)
            m_iTzJe3 = value
        End Set
    End Property
    Public Property TzJe4() As Double
        Get
            Return m_iTzJe4
        End Get
        Set(ByVal value As Double)
            m_iTzJe4 = value
        End Set
    End Property
    Public Property TzJe5() As Double
        Get
            Return m_iTzJe5
        End Get
        Set(ByVal value As Double)
            m_iTzJe5 = value
        End Set
    End Property
    Public Property TzJe6() As Double
        Get
            Return m_iTzJe6
        End Get
        Set(ByVal value As Double)
            m_iTzJe6 = value
        End Set
    End Property
    Public Property TzJe7() As Double
        Get
            Return m_iTzJe7
        End Get
        Set(ByVal value As Double)
            m_iTzJe7 = value
        End Set
    End Property
    Public Property TzJe8() As Double
        Get
            Return m_iTzJe8
        End Get
        Set(ByVal value As Double)
            m_iTzJe8 = value
        End Set
    End Property
    Public Property Desc1() As String
        Get
            Return m_sDesc1
        End Get
        Set(ByVal value As String)
            m_sDesc1 = value
        End Set
    End Property
    Public Property Desc2() As String
        Get
            Return m_sDesc2
        End Get
        Set(ByVal value As String)
            m_sDesc2 = value
        End Set
    End Property
    Public Property Desc3() As String
        Get
            Return m_sDesc3
        End Get
        Set(ByVal value As String)
            m_sDesc3 = value
        End Set
    End Property
    Public Function DwtzInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DwtzInfo")
        With cmmdata.Parameters
            ' Operation is sent as a plain VarChar; any branching on it happens inside the
            ' procedure.
            .Add("@Operation", SqlDbType.VarChar).Value = m_sOperation
            .Add("@ID", SqlDbType.BigInt).Value = m_iID
            .Add("@Seq", SqlDbType.SmallInt).Value = m_iSeq
            .Add("@TzDate", SqlDbType.DateTime).Value = m_dTzDate
            .Add("@TzXM", SqlDbType.VarChar).Value = m_sTzXM
            .Add("@TzDw", SqlDbType.VarChar).Value = m_sTzDw
            .Add("@TzJe1", SqlDbType.Money).Value = m_iTzJe1
            .Add("@TzJe2", SqlDbType.Money).Value = m_iTzJe2
            .Add("@TzJe3", SqlDbType.Money).Value = m_iTzJe3
            .Add("@TzJe4", SqlDbType.Money).Value = m_iTzJe4
            .Add("@TzJe5", SqlDbType.Money).Value = m_iTzJe5
            .Add("@TzJe6", SqlDbType.Money).Value = m_iTzJe6
            .Add("@TzJe7", SqlDbType.Money).Value = m_iTzJe7
            .Add("@TzJe8", SqlDbType.Money).Value = m_iTzJe8
            .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
            .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
            .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
        End With
        Call cmmEnd(DwtzInfo, 1, 0, 999)
    End Function
End Class
''' <summary>
''' This and the four classes after it share one shape: a Short NianDu sent as SmallInt plus three
''' VarChar Desc values. They differ only in the procedure name given to cmmStar.
''' </summary>
Public Class Cls_DwtzTj_GDtzqytjb
    Inherits ClToMod.ClsAcNec
    ''' <summary>
    ''' Sent as SmallInt, so any year value fits.
    ''' </summary>
    Private m_iNianDu As Short

    Private m_sDesc1 As String
    Private m_sDesc2 As String
    Private m_sDesc3 As String

    Public Property NianDu() As Short
        Get
            Return m_iNianDu
        End Get
        Set(ByVal value As Short)
            m_iNianDu = value
        End Set
    End Property
    Public Property Desc1() As String
        Get
            Return m_sDesc1
        End Get
        Set(ByVal value As String)
            m_sDesc1 = value
        End Set
    End Property
    Public Property Desc2() As String
        Get
            Return m_sDesc2
        End Get
        Set(ByVal value As String)
            m_sDesc2 = value
        End Set
    End Property
    Public Property Desc3() As String
        Get
            Return m_sDesc3
        End Get
        Set(ByVal value As String)
            m_sDesc3 = value
        End Set
    End Property
    Public Function DwtzTj_GDtzqytjb(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DwtzTj_GDtzqytjb")
        With cmmdata.Parameters
            .Add("@NianDu", SqlDbType.SmallInt).Value = m_iNianDu
            .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
            .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
            .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
        End With
        ' Returns the result table of DwtzTj_GDtzqytjb built by cmmEnd.
        Call cmmEnd(DwtzTj_GDtzqytjb, 1, 0, 999)
    End Function
End Class
''' <summary>
''' Same inputs as Cls_DwtzTj_GDtzqytjb, aimed at procedure DwtzTj_TWDqy.
''' </summary>
Public Class Cls_DwtzTj_TWDqy
    Inherits ClToMod.ClsAcNec
    Private m_iNianDu As Short

    Private m_sDesc1 As String
    Private m_sDesc2 As String
    Private m_sDesc3 As String

    Public Property NianDu() As Short
        Get
            Return m_iNianDu
        End Get
        Set(ByVal value As Short)
            m_iNianDu = value
        End Set
    End Property
    Public Property Desc1() As String
        Get
            Return m_sDesc1
        End Get
        Set(ByVal value As String)
            m_sDesc1 = value
        End Set
    End Property
    Public Property Desc2() As String
        Get
            Return m_sDesc2
        End Get
        Set(ByVal value As String)
            m_sDesc2 = value
        End Set
    End Property
    Public Property Desc3() As String
        Get
            Return m_sDesc3
        End Get
        Set(ByVal value As String)
            m_sDesc3 = value
        End Set
    End Property
    Public Function DwtzTj_TWDqy(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DwtzTj_TWDqy")
        With cmmdata.Parameters
            .Add("@NianDu", SqlDbType.SmallInt).Value = m_iNianDu
            .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
            .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
            .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
        End With
        Call cmmEnd(DwtzTj_TWDqy, 1, 0, 999)
    End Function
End Class
''' <summary>
''' Same inputs as Cls_DwtzTj_GDtzqytjb, aimed at procedure DwtzTj_TWtztjb.
''' </summary>
Public Class Cls_DwtzTj_TWtztjb
    Inherits ClToMod.ClsAcNec
    Private m_iNianDu As Short

    Private m_sDesc1 As String
    Private m_sDesc2 As String
    Private m_sDesc3 As String

    Public Property NianDu() As Short
        Get
            Return m_iNianDu
        End Get
        Set(ByVal value As Short)
            m_iNianDu = value
        End Set
    End Property
    Public Property Desc1() As String
        Get
            Return m_sDesc1
        End Get
        Set(ByVal value As String)
            m_sDesc1 = value
        End Set
    End Property
    Public Property Desc2() As String
        Get
            Return m_sDesc2
        End Get
        Set(ByVal value As String)
            m_sDesc2 = value
        End Set
    End Property
    Public Property Desc3() As String
        Get
            Return m_sDesc3
        End Get
        Set(ByVal value As String)
            m_sDesc3 = value
        End Set
    End Property
    Public Function DwtzTj_TWtztjb(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DwtzTj_TWtztjb")
        With cmmdata.Parameters
            .Add("@NianDu", SqlDbType.SmallInt).Value = m_iNianDu
            .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
            .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
            .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
        End With
        Call cmmEnd(DwtzTj_TWtztjb, 1, 0, 999)
    End Function
End Class
''' <summary>
''' Same inputs as Cls_DwtzTj_GDtzqytjb, aimed at procedure DwtzTj_TWXztz.
''' </summary>
Public Class Cls_DwtzTj_TWXztz
    Inherits ClToMod.ClsAcNec
    Private m_iNianDu As Short

    Private m_sDesc1 As String
    Private m_sDesc2 As String
    Private m_sDesc3 As String

    Public Property NianDu() As Short
        Get
            Return m_iNianDu
        End Get
        Set(ByVal value As Short)
            m_iNianDu = value
        End Set
    End Property
    Public Property Desc1() As String
        Get
            Return m_sDesc1
        End Get
        Set(ByVal value As String)
            m_sDesc1 = value
        End Set
    End Property
    Public Property Desc2() As String
        Get
            Return m_sDesc2
        End Get
        Set(ByVal value As String)
            m_sDesc2 = value
        End Set
    End Property
    Public Property Desc3() As String
        Get
            Return m_sDesc3
        End Get
        Set(ByVal value As String)
            m_sDesc3 = value
        End Set
    End Property
    Public Function DwtzTj_TWXztz(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DwtzTj_TWXztz")
        With cmmdata.Parameters
            .Add("@NianDu", SqlDbType.SmallInt).Value = m_iNianDu
            .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
            .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
            .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
        End With
        Call cmmEnd(DwtzTj_TWXztz, 1, 0, 999)
    End Function
End Class
''' <summary>
''' Same inputs as Cls_DwtzTj_GDtzqytjb, aimed at procedure DwtzTj_TWZztz.
''' </summary>
Public Class Cls_DwtzTj_TWZztz
    Inherits ClToMod.ClsAcNec
    Private m_iNianDu As Short

    Private m_sDesc1 As String
    Private m_sDesc2 As String
    Private m_sDesc3 As String

    Public Property NianDu() As Short
        Get
            Return m_iNianDu
        End Get
        Set(ByVal value As Short)
            m_iNianDu = value
        End Set
    End Property
    Public Property Desc1() As String
        Get
            Return m_sDesc1
        End Get
        Set(ByVal value As String)
            m_sDesc1 = value
        End Set
    End Property
    Public Property Desc2() As String
        Get
            Return m_sDesc2
        End Get
        Set(ByVal value As String)
            m_sDesc2 = value
        End Set
    End Property
    Public Property Desc3() As String
        Get
            Return m_sDesc3
        End Get
        Set(ByVal value As String)
            m_sDesc3 = value
        End Set
    End Property
    Public Function DwtzTj_TWZztz(ByRef cnndata As SqlClient.SqlConnection) As DataTable
        Call cmmStar(cnndata, "DwtzTj_TWZztz")
        With cmmdata.Parameters
            .Add("@NianDu", SqlDbType.SmallInt).Value = m_iNianDu
            .Add("@Desc1", SqlDbType.VarChar).Value = m_sDesc1
            .Add("@Desc2", SqlDbType.VarChar).Value = m_sDesc2
            .Add("@Desc3", SqlDbType.VarChar).Value = m_sDesc3
        End With
        ' Returns the result table built by cmmEnd, the last of the report wrappers in this
        ' module.
        Call cmmEnd(DwtzTj_TWZztz, 1, 0, 999)
    End Function
End Class

End Module
