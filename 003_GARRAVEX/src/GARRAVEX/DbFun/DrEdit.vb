' Keeps catalog deletes, recycle-bin emptying, moves and copies in step with file contents. Those
' contents sit either in database tables or on disk under DrFile.FileSysDir, depending on
' DrFile.FileSysSw. Each public method calls a private wrapper. The wrapper opens a connection
' from UserConn, fills a ZaltaTro command object, runs it and closes the connection. The public
' method then acts on the returned DataTable: it deletes the disk files named in FileDir, or it
' reads contents at the source and writes them to the new catalog ids through WirteTo.
' Cross-database moves and copies call ReSet to point the connection at the source, then call
' ReSet again to return to the home server and database before writing.
Imports ZaltaTro
Imports ZaltaTro.ClTo_D
Imports ZaltaTro.ClTo_E
Imports ZaltaTro.ClTo_M
Imports ZaltaTro.ClTo_C
Imports ZaltaTro.ClTo_G
Imports System.Data
Imports System.Data.SqlClient


Namespace GARRAVEX.DbFun
Public Class DrEdit
    ''' <summary>
    ''' Deletes a catalog node and, when file system storage is on, the disk files of the rows the
    ''' delete returns. The node is read before the delete so its Pid and RecycleID can be compared
    ''' afterwards.
    ''' </summary>
    Public Sub DrDelCatalog(ByVal CatId As Long)

        Dim dr As New GARRAVEX.DbFun.DrFile

        If dr.FileSysSw Then

            Dim CaTmp As New GARRAVEX.Catalog.CatalogBase
            Dim dt0, dt1 As DataTable
            Dim dir As String

            dt0 = CaTmp.GetCatalog(CatId) ''取得被删除节点的父节点ID

            dt1 = DelCatalog(CatId)

            dir = dr.FileSysDir

            ' Disk files are removed only when the node's parent is not the recycle bin; a node
            ' directly under the recycle bin keeps its files. Rows(0) needs GetCatalog to return a
            ' row, and by this point DelCatalog has already run.
            If dt0.Rows(0).Item("Pid").ToString <> dt0.Rows(0).Item("RecycleID").ToString Then

                For Each dtr As DataRow In dt1.Rows
                    ' An empty FileDir means the row has no disk file. FileDir is joined to the
                    ' root by plain concatenation, so root "store\" with FileDir "a\1.bin" gives
                    ' "store\a\1.bin".
                    If dtr("FileDir").ToString <> "" Then
                        If Global.System.IO.File.Exists(dir + dtr("FileDir").ToString) Then
                            Global.System.IO.File.Delete(dir + dtr("FileDir").ToString)
                        End If
                    End If
                Next

            End If

        Else
            ' With database storage the contents go with the rows, so the returned table is not
            ' needed.
            DelCatalog(CatId)
        End If


    End Sub

    ''' <summary>
    ''' Sends the catalog id plus the current user's UID and password, and hands back the table
    ''' DeleteCatalog returns. DrDelCatalog reads FileDir from that table.
    ''' </summary>
    Private Function DelCatalog(ByVal CatId As Long) As DataTable
        Dim clto As New Cls_DeleteCatalog
        Dim conn As New UserConn.UserConn

        Dim objconn As SqlConnection
        objconn = conn.GetSqlDBconn()

        clto.CID = CatId
        clto.OperationUid = conn.UserUID
        clto.Password = conn.UserPsw

        Dim dt As DataTable = clto.DeleteCatalog(objconn)
        objconn.Close()
        Return dt

    End Function

    ''' <summary>
    ''' Empties the recycle bin given by CatId and returns the removed rows. Unlike DrDelCatalog
    ''' there is no parent check, so every returned FileDir that exists on disk is deleted.
    ''' </summary>
    Public Function DrEatCatalog(ByVal CatId As Long) As DataTable

        Dim dr As New GARRAVEX.DbFun.DrFile

        If dr.FileSysSw Then

            Dim dir As String
            dir = dr.FileSysDir

            Dim dt0 As DataTable
            dt0 = EatCatalog(CatId)

            For Each dtr As DataRow In dt0.Rows
                If dtr("FileDir").ToString <> "" Then
                    If Global.System.IO.File.Exists(dir + dtr("FileDir").ToString) Then
                        Global.System.IO.File.Delete(dir + dtr("FileDir").ToString)
                    End If
                End If
            Next

            Return dt0

        Else
            Return EatCatalog(CatId)
        End If


    End Function

    ''' <summary>
    ''' CatId is passed as RecycleBinID, with the current user's credentials.
    ''' </summary>
    Private Function EatCatalog(ByVal CatId As Long) As DataTable
        Dim clto As New Cls_EatCatalog
        Dim conn As New UserConn.UserConn

        Dim objconn As SqlConnection
        objconn = conn.GetSqlDBconn()
        clto.OperationUid = conn.UserUID
        clto.Password = conn.UserPsw
        clto.RecycleBinID = CatId

        Dim dt As DataTable = clto.EatCatalog(objconn)

        objconn.Close()
        Return dt

    End Function

    ''' <summary>
    ''' The database move runs first. Contents are carried over only when the source server or
    ''' database differs from the home one. For each moved row, the old Id is read at the source and
    ''' its catalog is deleted there, then the contents are written under NewCID at home. A row is
    ''' skipped when neither side uses file system storage.
    ''' </summary>
    Public Sub MoveDrCatalog(ByVal FromSv As String _
                             , ByVal FromDb As String _
                             , ByVal FromCid As Long _
                             , ByVal ToCid As Long)
        Dim dr As New GARRAVEX.DbFun.DrFile
        Dim conn As New UserConn.UserConn
        Dim sdbn As String = conn.SerDBName
        Dim ssvn As String = conn.SerSVName

        Dim dtfrom, dtSet, dtFl As DataTable
        dtfrom = Move_DbToDb(FromSv, FromDb, FromCid, ToCid)
        dtSet = Nothing

        ' The comparison ignores case, so "SRV1"/"MAIN" and "srv1"/"Main" count as the home
        ' database and nothing is transferred.
        If ssvn.ToUpper <> FromSv.ToUpper Or sdbn.ToUpper <> FromDb.ToUpper Then

            For Each dtr As DataRow In dtfrom.Rows

                ' If the source stores files on disk, they are read from disk without deletion.
                ' Otherwise, if only the home side uses the file system, contents are read from
                ' the source database tables.
                If dr.FileSysSw(FromSv, FromDb) Then
                    conn.ReSet(FromSv, FromDb)
                    dtFl = GetFileList_Dr(dtr("Id"), False)
                    DelCatalog(dtr("Id"))
                    ' The switch back must come before WirteTo so the contents land in the home
                    ' database.
                    conn.ReSet(ssvn, sdbn)
                    WirteTo(dtFl, dtr("NewCID"))
                ElseIf dr.FileSysSw(ssvn, sdbn) Then
                    conn.ReSet(FromSv, FromDb)
                    dtFl = GetFileList_Db(dtr("Id"))
                    DelCatalog(dtr("Id"))
                    conn.ReSet(ssvn, sdbn)
                    WirteTo(dtFl, dtr("NewCID"))
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Sets State to CA_MOVE, and the returned rows carry each old Id with its NewCID. No user
    ''' credentials are set here, unlike the delete and empty calls.
    ''' </summary>
    Private Function Move_DbToDb(ByVal FromSv As String _
                              , ByVal FromDb As String _
                              , ByVal FromCid As Long _
                              , ByVal ToCid As Long) As DataTable
        Dim clto As New Cls_MoveCatalog
        Dim cont As New UserConn.UserConn

        Dim objconn As SqlConnection
        objconn = cont.GetSqlDBconn()


        clto.FromServerName = FromSv
        clto.FromDatabaseName = FromDb
        clto.FromCID = FromCid
        clto.ToCID = ToCid
        clto.State = EM_CA_MOVE.CA_MOVE


        Dim dt As DataTable = clto.MoveCatalog(objconn)
        objconn.Close()
        Return dt

    End Function

    ''' <summary>
    ''' Fetches stored contents for every file row of catalog Id and merges them into one DataSet.
    ''' Same-named result tables combine, so the first table holds all rows.
    ''' </summary>
    Public Function GetFileList_Db(ByVal Id As Long) As DataTable

        Dim catalog As New GARRAVEX.Catalog.CatalogBase
        Dim cont As New UserConn.UserConn
        '取得文件列表，并取回内容，返回DATATable实例对象
        Dim dtal As DataTable = catalog.GetFile_List(Id)
        Dim dstal As New DataSet
        Dim dttem As DataTable
        '在本方法中，内容在类内部取回，放在dt实例中，但不绑定，即不写回数据库
        For Each df As DataRow In dtal.Rows

            Dim gfile As New Cls_GetFileContent
            gfile.CID = Id

            gfile.ID = df("Sequence")

            ' Sequence 0 lives in Files and any other sequence in Files_Ext; for example, Sequence
            ' 2 reads from Files_Ext.
            gfile.TableName = IIf(gfile.ID = 0, "Files", "Files_Ext")
            Dim objconn As SqlConnection
            objconn = cont.GetSqlDBconn()

            dttem = gfile.GetFileContent(objconn)
            objconn.Close()

            If dttem IsNot Nothing Then
                Try
                    ' A merge failure is swallowed, so that file's content is left out of the
                    ' result.
                    dstal.Merge(dttem)
                Catch ex As Exception
                End Try
            End If

        Next

        ' No file (a folder) or no content merged: an empty list.
        GetFileList_Db = If(dstal.Tables.Count > 0, dstal.Tables(0), New DataTable)

    End Function

    ''' <summary>
    ''' Writes each row with Content back to the row's own Cid. A row's position picks both table
    ''' and sequence: index 0 goes to Files as sequence 0, and index 3 goes to Files_Ext as sequence
    ''' 3. Skipped null rows still hold their index, so row order must match the original sequences.
    ''' </summary>
    Public Sub WirteTo(ByVal Dt As DataTable)

        Dim conn As New UserConn.UserConn

        Dim sq As SqlConnection
        sq = conn.GetSqlDBconn()

        For Each dr As DataRow In Dt.Rows

            If IsDBNull(dr("Content")) = False Then
                ClToMod.rsToBin(dr("Content") _
                                , dr("Cid") _
                                , conn.UserUID _
                                , dr("Suffix") _
                                , IIf(Dt.Rows.IndexOf(dr) = 0, "Files", "Files_Ext") _
                                , sq _
                                , "" _
                                , CShort(Dt.Rows.IndexOf(dr)))

            End If

        Next

        sq.Close()

    End Sub

    ''' <summary>
    ''' Same as the other overload, but every row is written to NewId instead of its own Cid.
    ''' </summary>
    Public Sub WirteTo(ByVal Dt As DataTable, ByVal NewId As Long)

        Dim conn As New UserConn.UserConn

        Dim sq As SqlConnection
        sq = conn.GetSqlDBconn()

        For Each dr As DataRow In Dt.Rows

            If IsDBNull(dr("Content")) = False Then
                ClToMod.rsToBin(dr("Content") _
                                , NewId _
                                , conn.UserUID _
                                , dr("Suffix") _
                                , IIf(Dt.Rows.IndexOf(dr) = 0, "Files", "Files_Ext") _
                                , sq _
                                , "" _
                                , CShort(Dt.Rows.IndexOf(dr)))

            End If
        Next
        sq.Close()
    End Sub


    ''' <summary>
    ''' Copies in the database, then for each copied row reads the contents of the old Id and writes
    ''' them under NewCid. Unlike the move, this runs even when the source is the home database, and
    ''' nothing is deleted at the source.
    ''' </summary>
    Public Sub CopyDrCatalog(ByVal FromSv As String _
                             , ByVal FromDb As String _
                             , ByVal FromCid As Long _
                             , ByVal ToCid As Long)
        Dim dr As New GARRAVEX.DbFun.DrFile
        Dim conn As New UserConn.UserConn
        Dim sdbn As String = conn.SerDBName
        Dim ssvn As String = conn.SerSVName

        Dim dtfrom As DataTable = Copy_DbToDb(FromSv, FromDb, FromCid, ToCid)
        Dim dtsf As DataTable
        For Each dtr As DataRow In dtfrom.Rows
            ' Reset per row so a table from an earlier row is never written again.
            dtsf = Nothing
            If ssvn.ToUpper <> FromSv.ToUpper Or sdbn.ToUpper <> FromDb.ToUpper Then
                conn.ReSet(FromSv, FromDb)
            End If

            If dr.FileSysSw(FromSv, FromDb) Then
                dtsf = GetFileList_Dr(dtr("Id"), False)
            ElseIf dr.FileSysSw(ssvn, sdbn) Then
                dtsf = GetFileList_Db(dtr("Id"))
            End If

            If ssvn.ToUpper <> FromSv.ToUpper Or sdbn.ToUpper <> FromDb.ToUpper Then
                conn.ReSet(ssvn, sdbn)
            End If

            ' Repeats the two checks that chose a reader. When neither side uses the file system,
            ' dtsf stays Nothing and no write happens.
            If dr.FileSysSw(ssvn, sdbn) Or dr.FileSysSw(FromSv, FromDb) Then
                WirteTo(dtsf, dtr("NewCid"))
            End If

        Next

    End Sub

    ''' <summary>
    ''' ToCid is passed as ToFolderID, and the result rows carry Id and NewCid for each copied node.
    ''' </summary>
    Private Function Copy_DbToDb(ByVal FromSv As String _
                           , ByVal FromDb As String _
                           , ByVal FromCid As Long _
                           , ByVal ToCid As Long) As DataTable
        Dim clto As New Cls_CopyCatalog
        Dim cont As New UserConn.UserConn

        Dim objconn As SqlConnection
        objconn = cont.GetSqlDBconn()

        clto.FromServerName = FromSv
        clto.FromDatabaseName = FromDb
        clto.FromCID = FromCid
        clto.ToFolderID = ToCid


        Dim dt As DataTable
        dt = clto.CopyCatalog(objconn)
        objconn.Close()

        Return dt

    End Function

    ''' <summary>
    ''' Adds a byte-array Content column to the file list of catalog Id, then fills it for each
    ''' Sequence from the disk path found by FilesDirInfo_GetCIDSeq. A row with no path or a missing
    ''' file keeps a DBNull Content, which WirteTo skips. When Dele is True, each file read is
    ''' deleted.
    ''' </summary>
    Public Function GetFileList_Dr(ByVal Id As Long, ByVal Dele As Boolean) As DataTable

        Dim ctlg As New GARRAVEX.Catalog.CatalogBase
        Dim conn As New UserConn.UserConn

        '取得文件列表，并与内容合并，返回DATATable实例对象
        Dim dtal As DataTable = ctlg.GetFile_List(Id)
        dtal.Columns.Add("Content", Global.System.Type.GetType("System.Byte[]"))
        Dim dr As New GARRAVEX.DbFun.DrFile

        For Each df As DataRow In dtal.Rows
            Dim dt As DataTable = dr.FilesDirInfo_GetCIDSeq(Id, df("Sequence"))

            If dt.Rows.Count > 0 Then
                If (Global.System.IO.File.Exists(dr.FileSysDir & dt.Rows(0).Item("FileDir"))) Then
                    Dim rs As New Global.System.IO.FileStream(dr.FileSysDir & dt.Rows(0).Item("FileDir"), IO.FileMode.Open, IO.FileAccess.Read)
                    ' An upper bound of Length-1 gives exactly Length bytes; a zero-length file
                    ' gives an empty array.
                    Dim rb(rs.Length - 1) As Byte
                    rs.Read(rb, 0, rs.Length)
                    rs.Close()
                    df("Content") = rb
                    If Dele Then Global.System.IO.File.Delete(dr.FileSysDir & dt.Rows(0).Item("FileDir"))
                End If
            End If
        Next
        Return dtal

    End Function

    ''' <summary>
    ''' Same disk read limited to one sequence. The row comes from Cls_GetFileContent with the
    ''' current user's credentials, using the same Files/Files_Ext rule by sequence.
    ''' </summary>
    Public Function GetFileList_Dr(ByVal Id As Long, ByVal Seq As Integer, ByVal Dele As Boolean) As DataTable

        Dim ctlg As New GARRAVEX.Catalog.CatalogBase
        Dim conn As New UserConn.UserConn

        Dim objconn As SqlConnection
        objconn = conn.GetSqlDBconn
        Dim gfile As New Cls_GetFileContent
        gfile.CID = Id
        gfile.ID = Seq
        gfile.OperationUid = conn.UserUID
        gfile.Password = conn.UserPsw
        gfile.TableName = IIf(gfile.ID = 0, "Files", "Files_Ext")
        Dim dtal As DataTable = gfile.GetFileContent(objconn)
        objconn.Close()

        dtal.Columns.Add("Content", Global.System.Type.GetType("System.Byte[]"))
        Dim dr As New GARRAVEX.DbFun.DrFile

        For Each df As DataRow In dtal.Rows
            Dim dt As DataTable = dr.FilesDirInfo_GetCIDSeq(Id, df("Sequence"))

            If dt.Rows.Count > 0 Then
                If (Global.System.IO.File.Exists(dr.FileSysDir & dt.Rows(0).Item("FileDir"))) Then
                    Dim rs As New Global.System.IO.FileStream(dr.FileSysDir & dt.Rows(0).Item("FileDir"), IO.FileMode.Open, IO.FileAccess.Read)
                    Dim rb(rs.Length - 1) As Byte
                    rs.Read(rb, 0, rs.Length)
                    rs.Close()
                    df("Content") = rb
                    If Dele Then Global.System.IO.File.Delete(dr.FileSysDir & dt.Rows(0).Item("FileDir"))
                End If
            End If
        Next
        Return dtal

    End Function

End Class

End Namespace
