Imports ZaltaTro
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_C
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_D
Imports ZaltaTro.ClTo_I
Imports ZaltaTro.ClTo_U
Imports GARRAVEX.DbFun
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.IO
Imports System.Web
Imports System.Web.Security

Partial Class File_XMLHTTP
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Serves file data through one ASP.NET page, and the posted "type" field picks one of four
    ''' actions: type 1 writes an XML listing of the requested catalogue entries, types 2 and 3
    ''' stream a byte range of a file or of one of its attachments, and type 4 drops a cached
    ''' result. The XML from gPathXml describes each file as FilePart ranges of at most 512 KB, in
    ''' the same start-end form that types 2 and 3 read from partStart and partEnd. Range requests
    ''' load the whole content into a DataTable and cache it under a key of id, sequence, user id
    ''' and password. They then copy out the requested slice and send it with flushData. TOXML fills
    ''' the connection and credential fields before any worker method runs, and it closes the
    ''' connection afterwards.
    ''' </summary>
    Private tdbcon As SqlConnection
    Private urlsv As String
    Private urldb As String
    ''' <summary>
    ''' User id and password for the current action. In type 1 they come from ClsPub; in types 2 and
    ''' 3 they are decrypted from the login cookie.
    ''' </summary>
    Dim uid As String
    Dim psw As String
    ''' <summary>
    ''' Role credentials from ASClass.DbConn. Types 2 and 3 connect with them, and GetUrlImgData is
    ''' handed them through UrlParam.
    ''' </summary>
    Dim rusr As String
    Dim rpsw As String
    ''' <summary>
    ''' Chunk size for flushData and WBase65. flushData's buffer is declared with this upper bound,
    ''' so it holds 4097 bytes and every chunk fits.
    ''' </summary>
    Const buffersize As Integer = 4096
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Buffering is turned on and any page markup is cleared, so the response body holds only
        ' what the chosen action writes.
        Response.Buffer = True
        Response.ClearContent()
        If IsPostBack = False Then
            TOXML()
        End If
    End Sub
    ''' <summary>
    ''' Reads type, CID, Seq, partStart and partEnd from the posted form and sends the work to one
    ''' action. Each database action closes its connection once the worker has written the response.
    ''' </summary>
    Public Sub TOXML()
        Dim dc As New GARRAVEX.UserConn.UserConn

        Dim cdb As New ClTo_C.Cls_ConnectDb
        Dim cui As New ClTo_I.Cls_IsUserName
        Dim Sys As New ClsPub
        Dim usrtype As Integer = CInt(Request.Form("type"))
        Dim cid As String = Request.Form("CID")
        Me.urlsv = ASClass.DbConn.SvName '服务器、数据库和角色取自SysInitVal.ini，不在表单和cookie中
        Me.urldb = ASClass.DbConn.DbName
        Dim ES As Integer = CInt(Request.Form("Seq"))
        Dim ps As Long = Request.Form("partStart")
        Dim pe As Long = Request.Form("partEnd")
        Me.rusr = ASClass.DbConn.RoleName
        Me.rpsw = ASClass.DbConn.RolePsw
        Dim usrconn As New GARRAVEX.UserConn.UserConn
        usrconn.SerSVName() = urlsv
        usrconn.SerDBName = urldb
        usrconn.SerRoleName = rusr
        usrconn.SerRolePsw = rpsw
        ' These cookie reads run before the Select for every type, so each request needs a login
        ' cookie with x5 and x2 values. They are what type 4 uses to rebuild a cache key.
        usrconn.UserUID = CInt(ClsPub.DecryptDES(Request.Cookies("login").Values("x5"), "YOUR_KEY"))
        usrconn.UserPsw = ClsPub.DecryptDES(Request.Cookies("login").Values("x2"), "YOUR_KEY")
        Select Case usrtype
            Case 1
                Me.tdbcon = Sys.cnQuatatix
                uid = ClsPub.OperationUid
                psw = ClsPub.Password
                ' The incoming login cookie is copied into the response, and then only its x5
                ' value is replaced with the encrypted ClsPub.OperationUid. The client leaves
                ' holding the id that type 1 used.
                Response.Cookies.Set(Request.Cookies("login"))
                Response.Cookies("login").Values("x5") = ClsPub.EncryptDES(uid, "YOUR_KEY")
                gPathXml(cid, uid, psw, Me.tdbcon)
                If Not (tdbcon Is Nothing) Then
                    tdbcon.Close()
                End If
            Case 2
                cdb.ServerName = urlsv
                cdb.DatabaseName = urldb
                cdb.User_Pwd = rpsw
                cdb.User_uid = rusr

                uid = ClsPub.DecryptDES(Request.Cookies("login").Values("x5"), "YOUR_KEY")
                psw = ClsPub.DecryptDES(Request.Cookies("login").Values("x2"), "YOUR_KEY")
                ' Unlike type 1, this connection uses the role account from the configuration. The
                ' user id and password decrypted from the cookie are only passed on for the
                ' content query and the cache key.
                Me.tdbcon = cdb.Connect(Nothing)

                getFileData(cid, uid, psw, ps, pe, Me.tdbcon)
                If Not (tdbcon Is Nothing) Then
                    tdbcon.Close()
                End If
            Case 3
                cdb.ServerName = urlsv
                cdb.DatabaseName = urldb
                cdb.User_Pwd = rpsw
                cdb.User_uid = rusr

                uid = ClsPub.DecryptDES(Request.Cookies("login").Values("x5"), "YOUR_KEY")
                psw = ClsPub.DecryptDES(Request.Cookies("login").Values("x2"), "YOUR_KEY")
                Me.tdbcon = cdb.Connect(Nothing)
                getFileAmData(cid, ES, uid, psw, ps, pe, Me.tdbcon)
                If Not (tdbcon Is Nothing) Then
                    tdbcon.Close()
                End If
            Case 4
                ' Builds the same key format as getFileData and getFileAmData:
                ' cid|Seq|uid|password. With Seq 0 it removes a type 2 entry, and with an
                ' attachment sequence it removes a type 3 entry.
                Cache.Remove(CStr(cid & "|" & ES & "|" & usrconn.UserUID & "|" & usrconn.UserPsw))
        End Select
    End Sub
    ''' <summary>
    ''' Writes the bytes as application/octet-stream in chunks of up to buffersize, flushing after
    ''' each one. For 10000 bytes that gives 4096, 4096 and then 1808 bytes. If the client
    ''' disconnects, fileSize is set to -1 so the loop ends without sending the rest.
    ''' </summary>
    Public Sub flushData(ByVal filedata As Byte())
        Dim readcount As Long = 0
        Dim tempdata(buffersize) As Byte
        Dim readsize As Long = 0
        Dim fileSize As Long = filedata.Length
        Dim fileindex As Long = 0
        Try
            fileSize = filedata.Length
            Response.ContentType = "application/octet-stream"
            Do While fileSize > 0
                If Response.IsClientConnected Then
                    If fileSize > buffersize Then
                        readsize = buffersize
                    Else
                        readsize = fileSize
                    End If
                    Array.Copy(filedata, fileindex, tempdata, 0, readsize)
                    Response.OutputStream.Write(tempdata, 0, readsize)
                    Response.Flush()
                    fileSize = fileSize - readsize
                    fileindex = fileindex + readsize
                Else
                    fileSize = -1
                End If
            Loop
        Catch ex As Exception
            ' Any exception is written into the same response as text after whatever bytes were
            ' already sent.
            Response.Write("Error : " & ex.Message)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sends the slice partStart to partEnd of a file's content from table Files. The key uses "0"
    ''' as the sequence, so type 4 with Seq 0 can remove it. When there is no row or the content is
    ''' null, a buffer of the requested size is sent with its first byte set to zero.
    ''' </summary>
    Public Sub getFileData(ByVal fId As Integer, ByVal uid As Integer, ByVal psw As String, ByVal partStart As Long, ByVal partEnd As Long, ByRef tempDBcon As SqlConnection)
        Dim filedata() As Byte
        Dim dt As DataTable
        ' The buffer has |partEnd - partStart - 1| + 1 elements. For the range 0-524288 that is
        ' 524288 bytes, the same length as the range.
        Dim partdata(0 To System.Math.Abs(partEnd - partStart - 1)) As Byte
        Dim cClsFileContent As New ClTo_G.Cls_GetFileContent
        Dim datasize As Long = 0
        '-----获取数据
        cClsFileContent.OperationUid = uid
        cClsFileContent.Password = psw
        cClsFileContent.TableName = "Files"
        cClsFileContent.CID = fId
        '-----2011.10.01 设置缓存增加QUERY语句，加上返回结果集(按用户缓存：GetFileContent认可该用户后才有)
        If Not Cache.Item(fId & "|" & "0" & "|" & uid & "|" & psw) Is Nothing Then
            dt = CType(Cache.Item(fId & "|" & "0" & "|" & uid & "|" & psw), DataTable)
        Else
            Dim drf As New GARRAVEX.DbFun.DrFile
            ' FileSysSW picks where content is kept: DrEdit.GetFileList_Dr when it is on,
            ' Cls_GetFileContent through the open connection when it is off. Both results are
            ' cached the same way.
            If drf.FileSysSW Then
                Dim dre As New GARRAVEX.DbFun.DrEdit
                dt = dre.GetFileList_Dr(fId, 0, False)
            Else
                dt = cClsFileContent.GetFileContent(tempDBcon)
            End If
            ' Only a non-null table is cached, so a failed lookup is tried again on the next
            ' request. A cached table holds the full content, and later range requests copy from
            ' it without querying again.
            If Not dt Is Nothing Then Cache.Insert(fId & "|" & "0" & "|" & uid & "|" & psw, dt)
        End If
        '-----
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item("content")) Then
                filedata = CType(dt.Rows(0).Item("Content"), Byte())
                ' The copy length is the requested span, capped at the total content length. A
                ' range of 524288-1048576 copies 524288 bytes starting at offset 524288.
                datasize = partEnd - partStart
                If datasize > filedata.Length Then datasize = filedata.Length
                Array.Copy(filedata, partStart, partdata, 0, datasize)
                flushData(partdata)
            Else
                partdata(0) = 0
                flushData(partdata)
            End If
        Else
            partdata(0) = 0
            flushData(partdata)
        End If
    End Sub
    ''' <summary>
    ''' Returns a file's entire content, used by gPathXml to embed HTML. When FileSysSW is on, the
    ''' file at FileSysDir plus the FileDir column is read from disk. Otherwise
    ''' ClsPub.getFileContent loads it from the database. A missing row, missing file or null
    ''' content gives a one-byte array holding 0.
    ''' </summary>
    Public Function getFileData(ByRef tempDBcon As SqlConnection, ByVal uid As Integer, ByVal psw As String, ByVal fId As Integer) As Byte()
        Dim td As New GARRAVEX.DbFun.DrFile
        Dim dt As DataTable
        Dim nodata() As Byte
        If td.FileSysSW Then
            Dim dtx As DataTable = td.FilesDirInfo_GetCIDSeq(fId, 0)
            If dtx.Rows.Count = 0 Then
                ReDim nodata(0)
                nodata(0) = 0
                Return nodata
            Else
                If System.IO.File.Exists(CStr(td.FileSysDir & dtx.Rows(0).Item("FileDir"))) = False Then
                    ReDim nodata(0)
                    nodata(0) = 0
                    Return nodata
                End If
            End If

            Dim fls As New IO.FileStream(CStr(td.FileSysDir & dtx.Rows(0).Item("FileDir")), IO.FileMode.Open, IO.FileAccess.Read)
            ' The array is sized from the stream length, and Read is asked for the whole length in
            ' one call.
            Dim b(fls.Length - 1) As Byte
            fls.Read(b, 0, CInt(fls.Length))
            fls.Close()
            Return b
        End If

        Dim ClsP As New ClsPub()
        dt = ClsP.getFileContent(tempDBcon, uid, psw, fId)
        If (Not dt Is Nothing) AndAlso dt.Rows.Count > 0 AndAlso Not (IsDBNull(dt.Rows(0).Item("content"))) Then
            Return CType(dt.Rows.Item(0).Item("Content"), Byte())
        Else
            If (Not dt Is Nothing) Then
                dt.Dispose()
            End If
            ReDim nodata(0)
            nodata(0) = 0
            Return nodata
        End If
    End Function
    ''' <summary>
    ''' Writes a NewDataSet XML document in gb2312 to the response. It holds one Table1 element per
    ''' entry for each comma-separated id in cid. Folders carry only a name and path, HTML pages are
    ''' embedded as base64 together with their images, and other files and their attachments are
    ''' listed as FilePart byte ranges.
    ''' </summary>
    Public Sub gPathXml(ByVal cid As String, ByVal uid As Integer, ByVal psw As String, ByRef dbcon As SqlConnection)
        Response.ContentType = "text/xml"
        Response.Charset = "gb2312"
        Dim FName, FPath As String
        Dim cClsFile As New ClTo_G.Cls_GetFile2Disk
        Dim cClsCatalog As New ClTo_G.Cls_GetCatalog
        Dim dt As DataTable, dta As DataTable
        Dim suffix, RFname, f_path, img_path, img_name As String
        Dim tID As Object
        Dim fp, bz, seq As Object
        Dim aseq As Integer
        Dim dtCatalog As New DataTable
        Dim clsf As New Cls_GetFile_Ext
        Dim rimg As New GARRAVEX.Html.ReplaceImg
        cClsFile.OperationUid = uid
        cClsFile.Password = psw
        cClsCatalog.OperationUid = uid
        cClsCatalog.Password = psw
        Dim xmlTextW As New XmlTextWriter(Response.OutputStream, System.Text.Encoding.GetEncoding("gb2312"))
        xmlTextW.Formatting = System.Xml.Formatting.Indented
        xmlTextW.Indentation = 4
        xmlTextW.IndentChar = " "
        xmlTextW.WriteStartDocument()
        xmlTextW.WriteStartElement("NewDataSet") '\\开始节点NewDataSet
        '-------读附件内容，写为xml
        For Each cid_ As String In cid.Split(",")
            cClsFile.CID = cid_
            dt = cClsFile.GetFile2Disk(dbcon)
            If Not dt Is Nothing Then
                For Each dr As DataRow In dt.Rows
                    suffix = dr.Item("suffix")
                    RFname = dr.Item("subject")
                    tID = dr.Item("ID")
                    ' A suffix starting with "#" marks a folder entry. It is written with its name
                    ' added to the path and without a FileData element, because fp is Nothing.
                    If suffix(0) = "#" Then
                        f_path = IIf(IsDBNull(dr.Item("Path")), "", dr.Item("Path")) & "\" & RFname
                        fp = Nothing
                        bz = Nothing
                        seq = Nothing
                        WBase66(xmlTextW, RFname, f_path, fp, seq, bz)
                    Else
                        ' This is a substring test against ".HTML.HTM", so both ".htm" and ".html"
                        ' match in any letter case.
                        If (".HTML.HTM").Contains(suffix.ToUpper) Then
                            Dim imgInfo As New ArrayList
                            f_path = IIf(IsDBNull(dr.Item("Path")), "", dr.Item("Path"))
                            img_path = f_path & "\" & RFname & "_files"
                            img_name = RFname & "_files\ImgData"
                            RFname = RFname & suffix
                            fp = getFileData(dbcon, uid, psw, tID)
                            ' ReplaceStrImg rewrites the page's image references to the img_name
                            ' prefix and collects their source URLs into imgInfo. Each image is
                            ' then fetched and embedded as ImgData0.jpg, ImgData1.jpg and so on,
                            ' under the "<name>_files" folder.
                            fp = rimg.ReplaceStrImg(img_name, fp, imgInfo)
                            WBase66(xmlTextW, RFname, f_path, fp)
                            If imgInfo.Count > 0 Then
                                Dim urlinfo As UrlParam
                                urlinfo.svname = urlsv
                                urlinfo.dbname = urldb
                                urlinfo.roleusr = rusr
                                urlinfo.rolepsw = rpsw
                                urlinfo.usrid = uid
                                urlinfo.usrpsw = psw

                                fp = Nothing
                                Dim imgi As Integer = 0
                                For Each str As String In imgInfo
                                    RFname = "ImgData" & imgi & ".jpg"
                                    fp = GetUrlImgData(str, urlinfo)
                                    WBase66(xmlTextW, RFname, img_path, fp)
                                    imgi = imgi + 1
                                Next
                            End If
                        Else
                            RFname = RFname & suffix
                            f_path = IIf(IsDBNull(dr.Item("Path")), "", dr.Item("Path")) & "\"
                            ' For an ordinary file the FileData element carries the file's ID as
                            ' FID and 0 as EID. Its size comes from the catalogue, so the client
                            ' can request the bytes later in ranges.
                            fp = tID
                            bz = getFileSize(cClsCatalog, dtCatalog, dbcon, tID)
                            WBase66(xmlTextW, RFname, f_path, fp, 0, bz)
                            clsf.OperationUid = uid
                            clsf.Password = psw
                            clsf.CID = tID

                            dta = clsf.GetFile_ext(dbcon)
                            If Not dta Is Nothing Then
                                If dta.Rows.Count > 0 Then
                                    ' Each attachment is listed under "<name>(附件)" with the parent
                                    ' ID as FID and its Sequence as EID. Type 3 requests take
                                    ' these as CID and Seq.
                                    For Each dra As DataRow In dta.Rows
                                        FName = dra.Item("Subject") & dra.Item("Suffix")
                                        FPath = f_path & "\" & RFname & "(附件)" & "\"
                                        aseq = dra.Item("Sequence")
                                        bz = dra.Item("size")
                                        IIf(bz <> 0, bz - 1, 0)
                                        WBase66(xmlTextW, FName, FPath, tID, aseq, bz)
                                    Next
                                End If
                                dta.Dispose()
                            End If

                        End If

                    End If
                Next
                dt.Dispose()
            End If
        Next
        ' Closing NewDataSet and flushing the writer here completes the XML; Close also closes the
        ' response output stream.
        xmlTextW.WriteEndElement()
        xmlTextW.WriteEndDocument()
        xmlTextW.Flush()

        xmlTextW.Close()

    End Sub
    ''' <summary>
    ''' Works like the Sub form of getFileData, but reads from table Files_Ext, selects the
    ''' attachment by seq, and puts seq in the cache key. Type 4 with the same Seq removes that
    ''' entry.
    ''' </summary>
    Public Sub getFileAmData(ByVal fId As Integer, ByVal seq As Integer, ByVal uid As Integer, ByVal psw As String, ByVal partStart As Long, ByVal partEnd As Long, ByRef tempDBcon As SqlConnection)
        Dim filedata() As Byte
        Dim partdata(0 To System.Math.Abs(partEnd - partStart - 1)) As Byte
        Dim dt As DataTable
        Dim cClsFileContent As New ClTo_G.Cls_GetFileContent
        Dim datasize As Long = 0
        '-----获取数据
        cClsFileContent.OperationUid = uid
        cClsFileContent.Password = psw
        cClsFileContent.TableName = "Files_Ext"
        cClsFileContent.CID = fId
        cClsFileContent.ID = seq

        '-----2011.10.01 设置缓存增加QUERY语句，加上返回结果集(按用户缓存：GetFileContent认可该用户后才有)
        If Not Cache.Item(fId & "|" & seq & "|" & uid & "|" & psw) Is Nothing Then
            dt = CType(Cache.Item(fId & "|" & seq & "|" & uid & "|" & psw), DataTable)
        Else
            Dim drf As New GARRAVEX.DbFun.DrFile
            If drf.FileSysSW Then
                Dim dre As New GARRAVEX.DbFun.DrEdit
                dt = dre.GetFileList_Dr(fId, seq, False)
            Else
                dt = cClsFileContent.GetFileContent(tempDBcon)
            End If
            If Not dt Is Nothing Then Cache.Insert(fId & "|" & seq & "|" & uid & "|" & psw, dt)
        End If
        '-----
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item("content")) Then
                filedata = CType(dt.Rows(0).Item("Content"), Byte())
                filedata = CType(dt.Rows(0).Item("Content"), Byte())
                datasize = partEnd - partStart
                If datasize > filedata.Length Then datasize = filedata.Length
                Array.Copy(filedata, partStart, partdata, 0, datasize)
                flushData(partdata)
            Else
                partdata(0) = 0
                flushData(partdata)
            End If
        Else
            partdata(0) = 0
            flushData(partdata)
        End If
    End Sub
    ''' <summary>
    ''' Sets the catalogue id, runs GetCatalog and returns the first row's size, or 0 when there is
    ''' no row. Because dt is passed ByRef, the caller's table is replaced on every call.
    ''' </summary>
    Public Function getFileSize(ByRef gct As Cls_GetCatalog, ByRef dt As DataTable, ByRef dbcon As SqlConnection, ByVal fid As Integer) As Long
        gct.CID = fid
        dt = gct.GetCatalog(dbcon)
        Dim bz As Long
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            bz = dt.Rows(0).Item("size")
        End If
        getFileSize = bz

    End Function
    ''' <summary>
    ''' Writes a Table1 element with FID and EID attributes and FilePart children that split
    ''' FileSize into 512 KB ranges. For example, 1200000 gives PID 1 "0-524288", PID 2
    ''' "524288-1048576" and PID 3 "1048576-1200000". A size of 0 gives the single part "0-0".
    ''' </summary>
    Public Sub WBase66(ByRef xmlTW As XmlTextWriter, ByRef FileName As String, ByRef FilePath As String, ByRef FileData As Object, ByVal FileSeq As Object, ByVal FileSize As Long)
        xmlTW.WriteStartElement("Table1")
        If Not FileName Is Nothing Then
            xmlTW.WriteElementString("FileName", FileName)
        End If
        If Not FilePath Is Nothing Then
            xmlTW.WriteElementString("FilePath", FilePath)
        End If

        If Not FileData Is Nothing Then
            xmlTW.WriteStartElement("FileData")
            xmlTW.WriteAttributeString("FID", FileData)
            If Not FileSeq Is Nothing Then
                xmlTW.WriteAttributeString("EID", FileSeq)
            End If
            Dim count As Integer = 1
            Dim spart As Integer = 0
            Dim epart As Integer = 0
            Dim fsize As Long = FileSize
            ' The loop only writes full 512 KB parts. The final part, written after the loop,
            ' always ends at FileSize itself, so the last range can be shorter.
            Do While fsize > 512 * 1024
                epart = epart + (512 * 1024)
                xmlTW.WriteStartElement("FilePart")
                xmlTW.WriteAttributeString("PID", count)
                xmlTW.WriteString(spart & "-" & epart)
                xmlTW.WriteEndElement()
                spart = epart
                fsize = fsize - (512 * 1024)
                count = count + 1
            Loop
            xmlTW.WriteStartElement("FilePart")
            xmlTW.WriteAttributeString("PID", count)
            xmlTW.WriteString(spart & "-" & FileSize)
            xmlTW.WriteEndElement()
            xmlTW.WriteEndElement()
        End If
        '------
        xmlTW.WriteEndElement() '\\结束节点Table1
    End Sub
    ''' <summary>
    ''' Base64-encodes the byte array into the writer in reads of 5120 bytes. The loop stops at the
    ''' first read shorter than 5120, which also ends it when the length is an exact multiple of
    ''' 5120, after one empty read.
    ''' </summary>
    Public Sub WBase64(ByRef Btyes() As Byte, ByRef Xtw As XmlWriter)
        Dim ms As New MemoryStream(Btyes)
        Dim br As New BinaryReader(ms)
        Dim ibyte() As Byte
        Dim readsize As Long
        Try
            ReDim ibyte(5120)
            Do
                readsize = br.Read(ibyte, 0, 5120)
                Xtw.WriteBase64(ibyte, 0, readsize)
            Loop While readsize = 5120
        Catch ex As Exception
        Finally
            br.Close()
            ms.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Base64-encodes the byte array in 4096-byte pieces copied into a scratch buffer. For 10000
    ''' bytes the pieces are 4096, 4096 and 1808, and strpos reaches 10000 to end the loop. Arrays
    ''' of 4096 bytes or fewer are written in one call.
    ''' </summary>
    Public Sub WBase62(ByRef Bytes() As Byte, ByRef Xtw As XmlWriter)
        Dim gd() As Byte
        Dim strpos As Long = 0
        Dim partsize As Long
        Dim counted As Long
        Try
            partsize = 4096
            ReDim gd(4096)
            strpos = 0
            If Bytes.Length > 4096 Then
                Do
                    Array.Copy(Bytes, strpos, gd, 0, partsize)
                    Xtw.WriteBase64(gd, 0, partsize)
                    strpos = strpos + 4096
                    counted = Bytes.Length - strpos
                    If counted > 4096 Then
                        partsize = 4096
                    Else
                        partsize = counted
                    End If
                Loop While strpos < Bytes.Length
            Else
                Array.Copy(Bytes, gd, Bytes.Length)
                Xtw.WriteBase64(Bytes, 0, Bytes.Length)
            End If
        Catch ex As Exception
        Finally


        End Try

    End Sub
    ''' <summary>
    ''' In the large-input branch, each piece of up to 4096 bytes is copied into a new MemoryStream
    ''' and read back into gd before it is base64-encoded. Piece sizes follow the same pattern as
    ''' WBase62.
    ''' </summary>
    Public Sub WBase63(ByRef Bytes() As Byte, ByRef Xtw As XmlTextWriter)
        Dim gd() As Byte
        Dim ms As MemoryStream = Nothing
        Dim br As BinaryReader = Nothing
        Dim strpos As Long = 0
        Dim buffersize As Long
        Dim counted As Long
        Dim rmsc As Long = 0
        Try
            buffersize = 4096
            ReDim gd(4096)
            strpos = 0
            If Bytes.Length > 4096 Then
                Do
                    ms = New MemoryStream
                    ms.Write(Bytes, strpos, buffersize)
                    ms.Seek(0, SeekOrigin.Begin)
                    br = New BinaryReader(ms)
                    rmsc = br.Read(gd, 0, ms.Length)
                    Xtw.WriteBase64(gd, 0, rmsc)
                    strpos = strpos + 4096
                    counted = Bytes.Length - strpos
                    If counted > 4096 Then
                        buffersize = 4096
                    Else
                        buffersize = counted
                    End If
                    ms.Close()
                    br.Close()
                Loop While strpos < Bytes.Length
            Else
                ms = New MemoryStream(Bytes)
                br = New BinaryReader(ms)
                rmsc = br.Read(gd, 0, rmsc)
                Xtw.WriteBase64(gd, 0, rmsc)

            End If
        Catch ex As Exception
        Finally
            If Not ms Is Nothing Then
                ms.Close()
                br.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Reads the stream from its current position in buffersize chunks and base64-encodes them. It
    ''' stops after the first read shorter than 4096 bytes. Closing the BinaryReader at the end also
    ''' closes the caller's stream.
    ''' </summary>
    Public Sub WBase65(ByRef Ms As MemoryStream, ByRef Xtw As XmlTextWriter)
        Dim br As New BinaryReader(Ms)
        Dim ibyte() As Byte
        Dim readsize As Long
        Try
            ReDim ibyte(4096)
            Do
                readsize = br.Read(ibyte, 0, buffersize)
                Xtw.WriteBase64(ibyte, 0, readsize)
            Loop While readsize = 4096

        Catch
        Finally
            If Not br Is Nothing Then
                br.Close()
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Writes a Table1 element whose FileData is the content itself, base64-encoded through
    ''' WBase62. It is tagged with the dt:dt bin.base64 datatype attribute so a reader can decode
    ''' it. FileName and FilePath are written only when they are non-null.
    ''' </summary>
    Public Sub WBase66(ByRef xmlTW As XmlTextWriter, ByRef FileName As String, ByRef FilePath As String, ByRef FileData As Byte())
        xmlTW.WriteStartElement("Table1")
        If Not FileName Is Nothing Then
            xmlTW.WriteElementString("FileName", FileName)
        End If
        If Not FilePath Is Nothing Then
            xmlTW.WriteElementString("FilePath", FilePath)
        End If
        If Not FileData Is Nothing Then
            xmlTW.WriteStartElement("FileData")
            xmlTW.WriteAttributeString("dt:dt", "bin.base64")
            xmlTW.WriteAttributeString("xmlns:dt", "urn:schemas-microsoft-com:datatypes")
            WBase62(FileData, xmlTW)
            xmlTW.WriteEndElement()
        End If
        xmlTW.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Loads one image from table DayBookImg, using the dayBookID, bid and ImgID query parameters
    ''' of the URL as CID, ID and ImgID. It opens its own connection and closes it after the query.
    ''' The result is the first row's Content, or an empty array when there is no table or no row.
    ''' </summary>
    Public Function GetUrlImgData(ByVal url As String, ByVal urlinfo As UrlParam) As Byte()
        Dim sdb As New GARRAVEX.UserConn.UserConn

        Dim sda As New ZaltaTro.ClTo_G.Cls_GetFileContent
        Dim sdt As DataTable
        Dim sdbcon As SqlConnection = sdb.GetSqlDBconn
        sda.CID = RequestUrl(url, "dayBookID")
        sda.ID = RequestUrl(url, "bid")
        sda.ImgID = RequestUrl(url, "ImgID")

        sda.OperationUid = sdb.UserUID
        sda.Password = sdb.UserPsw
        sda.TableName = "DayBookImg"
        sdt = sda.GetFileContent(sdbcon)
        sdbcon.Close()
        If Not sdt Is Nothing Then
            If sdt.Rows.Count > 0 Then
                GetUrlImgData = CType(sdt.Rows(0).Item("Content"), Byte())
            Else
                ReDim GetUrlImgData(-1)
            End If

        Else
            ReDim GetUrlImgData(-1)
        End If
    End Function
    ''' <summary>
    ''' Returns the value of one query parameter, found without regard to letter case, or "" if the
    ''' name does not appear after the "?". For "p.aspx?dayBookID=12&amp;bid=3", the name "bid"
    ''' gives "3" and "dayBookID" gives "12", cut at the next "&amp;".
    ''' </summary>
    Public Function RequestUrl(ByVal Url As String, ByVal Name As String) As String
        Dim i As String
        i = Url.Remove(0, Url.IndexOf("?"))
        If i.ToLower.IndexOf(Name.ToLower) = -1 Then
            RequestUrl = ""
            Exit Function
        End If
        i = i.Remove(0, i.ToLower.IndexOf(Name.ToLower & "=")).Remove(0, Name.Length + 1)
        If i.IndexOf("&") = -1 Then
            RequestUrl = i
            Exit Function
        End If
        i = i.Remove(i.IndexOf("&"))
        RequestUrl = i
    End Function

    ''' <summary>
    ''' Carries the server, database, role and user credentials that gPathXml gathers for each image
    ''' fetch.
    ''' </summary>
    Public Structure UrlParam
        Public svname As String
        Public dbname As String
        Public roleusr As String
        Public rolepsw As String
        Public usrid As Integer
        Public usrpsw As String
    End Structure

End Class
