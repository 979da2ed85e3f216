Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_M
Imports GARRAVEX.DbFun
Imports GARRAVEX.Catalog

Namespace GARRAVEX.ProcessMail
''' <summary>
''' Mail attachment and process-right helpers built on MailBase. Some methods use MailBase's
''' UserUID, UserPsw and GetSqlDBconn, while others create a UserConn of their own.
''' </summary>
Public Class MailBase_More
    Inherits MailBase
    ''' <summary>
    ''' Takes one of two paths. When the file-system switch is on for the server and database and
    ''' OldBatch is 0, it reads each file of catalog CID from disk, adds it as a Mail_Attach row in
    ''' Batch, writes its bytes through rsToBin, and returns Nothing. Otherwise
    ''' Cls_Mail_Attach_Append does the work with Para 999 when OldBatch is 0 and 998 otherwise, and
    ''' its table is returned.
    ''' </summary>
    Public Function Mail_Attach_Append(ByVal CID As Long, ByVal Batch As Short, ByVal OldBatch As Short) As DataTable
        Dim file As New Drfile
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        ' And, not AndAlso, so FileSysSW runs even when OldBatch is not 0.
        If (file.FileSysSW(UserConn.SerSVName, UserConn.SerDBName) And OldBatch = 0) Then

            Dim CBase As New Catalog.CatalogBase
            Dim FilesTB As DataTable = CBase.GetFile_List(CID)

            Dim SqlCon As SqlClient.SqlConnection
            SqlCon = UserConn.GetSqlDBconn
            Dim FileRow As DataRow
            For Each FileRow In FilesTB.Rows
                Dim p As New Cls_AddMail_Attach
                ' The disk path is FileSysDir followed by the FileDir of the row matched by CID
                ' and the file's Sequence. Rows(0) throws when no such row exists.
                Dim D_File As DataTable = file.FilesDirInfo_GetCIDSeq(CID, CInt(FileRow("Sequence")))
                Dim MStream As Global.System.IO.Stream = Global.System.IO.File.Open(file.FileSysDir(UserConn.SerSVName, UserConn.SerDBName) & D_File.Rows(0)("FileDir"), Global.System.IO.FileMode.Open)
                Dim FileSuffix, Subject As String
                Dim D_Mail_Attach As DataTable
                FileSuffix = FileRow("Suffix")
                Subject = FileRow("Subject")
                p.OperationUid = UserConn.UserUID
                p.Password = UserConn.UserPsw
                p.CID = CID
                p.Subject = Subject
                p.FileDate = FileRow("FileDate")
                ' Size comes from the file on disk, not from the catalog row.
                p.Size = MStream.Length
                p.Suffix = FileSuffix
                p.Batch = Batch
                D_Mail_Attach = p.AddMail_Attach(SqlCon)
                Dim AttchId As Long = D_Mail_Attach.Rows(0)("ID")
                ' The bytes are stored against the ID that AddMail_Attach just returned, so each
                ' file gets its own row before its content is written.
                ZaltaTro.ClToMod.rsToBin(MStream, AttchId, p.OperationUid, FileSuffix, "Mail_Attach", SqlCon, "", 0)
            Next
            SqlCon.Close()
            Return Nothing
        Else
            Dim p As New Cls_Mail_Attach_Append
            Dim SqlCon As New SqlClient.SqlConnection
            Dim D_M_A As DataTable
            p.OperationUid = Me.UserUID
            p.Password = Me.UserPsw
            p.CID = CID
            p.Batch = Batch
            p.OldBatch = OldBatch
            If OldBatch = 0 Then
                p.Para = 999
            Else
                p.Para = 998
            End If
            SqlCon = Me.GetSqlDBconn
            D_M_A = p.Mail_Attach_Append(SqlCon)
            SqlCon.Close()
            SqlCon = Nothing
            Return D_M_A
        End If

    End Function
    ''' <summary>
    ''' Runs Cls_MailToFiles for CID and Batch. When the file-system switch is on, it then writes
    ''' out, through DrEdit, CID's file list as GetFileList_Db reads it after that database step.
    ''' </summary>
    Public Sub MailToFiles(ByVal CID As Long, ByVal Batch As Short)
        Dim File As New Drfile
        Dim p As New Cls_MailToFiles
        Dim SqlCon As New SqlClient.SqlConnection
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        p.CID = CID
        p.Batch = Batch
        p.OperationUid = Me.UserUID
        p.Password = Me.UserPsw
        SqlCon = Me.GetSqlDBconn
        p.MailToFiles(SqlCon)
        SqlCon.Close()
        SqlCon = Nothing
        If (File.FileSysSW(UserConn.SerSVName, UserConn.SerDBName)) Then
            Dim FileEdit As New GARRAVEX.DbFun.DrEdit
            FileEdit.WirteTo(FileEdit.GetFileList_Db(CID))
        End If
    End Sub

    ''' <summary>
    ''' Finds the state whose StateName equals Process among those GetState returns for CID 0;
    ''' quotes are doubled for the Select filter. It returns {OFR, PSR mod 10, PSR \ 10}; for
    ''' example, PSR 23 gives {OFR, 3, 2}. No match, or a value that cannot be converted such as
    ''' DBNull, gives {0, 0, 0}.
    ''' </summary>
    Public Function GetProcessRight(ByVal Process As String) As Integer()
        Dim Gst As New Cls_GetState
        Dim UConn As New UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection = UConn.GetSqlDBconn()
        Gst.CID = 0
        Dim Dtb As DataTable = Gst.GetState(SqlConn)
        SqlConn.Close()
        Dim Drrs() As DataRow = Dtb.Select("StateName='" & Replace(Process, "'", "''") & "'")
        Try
            If Drrs.Length > 0 Then
                Dim i, j, k As Integer
                k = Drrs(0)("OFR")
                i = CInt(Drrs(0)("PSR")) Mod 10
                j = CInt(Drrs(0)("PSR")) \ 10
                Return New Integer() {k, i, j}
            Else
                Return New Integer() {0, 0, 0}
            End If
        Catch ex As Exception
            Return New Integer() {0, 0, 0}
        End Try

    End Function
    ''' <summary>
    ''' Same lookup, but PSR is returned whole in both places; for example, PSR 23 gives {OFR, 23,
    ''' 23}.
    ''' </summary>
    Public Function GetProcessRight_old(ByVal Process As String) As Integer()
        Dim Gst As New Cls_GetState
        Dim UConn As New UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection = UConn.GetSqlDBconn()
        Gst.CID = 0
        Dim Dtb As DataTable = Gst.GetState(SqlConn)
        SqlConn.Close()
        Dim Drrs() As DataRow = Dtb.Select("StateName='" & Replace(Process, "'", "''") & "'")
        Try
            If Drrs.Length > 0 Then
                Dim i, j, k As Integer
                k = CInt(Drrs(0)("OFR"))
                i = CInt(Drrs(0)("PSR"))
                j = CInt(Drrs(0)("PSR"))
                Return New Integer() {k, i, j}
            Else
                Return New Integer() {0, 0, 0}
            End If
        Catch ex As Exception
            Return New Integer() {0, 0, 0}
        End Try

    End Function
End Class
End Namespace
