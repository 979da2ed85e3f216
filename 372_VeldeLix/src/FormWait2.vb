' Runs a download or upload of one stored document on a background worker while this form shows
' progress, then closes itself. The caller sets the connection values (SV, DB, UID, Psw), the
' document keys (CID, PID, Seq, Batch) and HowDo before showing the form. Load starts the worker
' only when HowDo is positive. Mode 1 fetches the document list and its content through service
' classes and writes the bytes to a per-user temporary file. Mode 2 sends the file held in fInfo
' back in chunks whose size adapts to the speed. The caller then reads Dook, ErrDesc and FullName
' to learn the outcome.
Imports BraneRa
Imports System.IO
Imports System.Data.SqlClient
Public Class FormWait2
    Dim cnn As SqlConnection
    ''' <summary>
    ''' Name of the content table, set only by the Seq and Batch setters, so order matters: setting
    ''' Batch after Seq makes "Mail_Attach" win, while setting Seq afterwards overwrites it.
    ''' </summary>
    Dim TabName As String

    Private _howDo As Short
    ''' <summary>
    ''' The string is converted implicitly to Short, so "1" selects download and "2" selects upload,
    ''' and a non-numeric string throws here. Any other positive value starts the worker, but DoWork
    ''' does nothing for it and Dook stays False.
    ''' </summary>
    WriteOnly Property HowDo() As String
        Set(ByVal Value As String)
            _howDo = Value
        End Set
    End Property
    ''' <summary>
    ''' Empty on success; otherwise holds either Err.Description or a fixed message for the step
    ''' that failed.
    ''' </summary>
    Private iErrDesc As String
    ''' <summary>
    ''' 错误描述
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ErrDesc() As String
        Get
            Return iErrDesc
        End Get
    End Property

    ''' <summary>
    ''' The file on disk. Mode 1 assigns it under the startup folder, and mode 2 reads it as the
    ''' source to upload; only mode 1 assigns it in this class.
    ''' </summary>
    Dim fInfo As FileInfo
    ReadOnly Property tfInfo() As FileInfo
        Get
            Return fInfo
        End Get
    End Property
    Dim nfInfo As FileInfo
    ReadOnly Property FullName() As String
        Get
            ' Empty string until a file location has been built.
            Return If(Not fInfo Is Nothing, fInfo.FullName, "")
        End Get
    End Property

    Private _sv As String
    Property SV() As String
        Get
            Return _sv
        End Get
        Set(ByVal Value As String)
            _sv = Value
        End Set
    End Property
    Private _db As String
    Property DB() As String
        Get
            Return _db
        End Get
        Set(ByVal Value As String)
            _db = Value
        End Set
    End Property
    Private _uid As Integer
    Property UID() As Integer
        Get
            Return _uid
        End Get
        Set(ByVal Value As Integer)
            _uid = Value
        End Set
    End Property
    Private _psw As String
    Property Psw() As String
        Get
            Return _psw
        End Get
        Set(ByVal Value As String)
            _psw = Value
        End Set
    End Property
    Private _pid As Int64
    Property PID() As Int64
        Get
            Return _pid
        End Get
        Set(ByVal Value As Int64)
            _pid = Value
        End Set
    End Property
    Private _cid As Int64
    Property CID() As Int64
        Get
            Return _cid
        End Get
        Set(ByVal Value As Int64)
            _cid = Value
        End Set
    End Property
    Private _seq As Short
    Property Seq() As Short
        Get
            Return _seq
        End Get
        Set(ByVal Value As Short)
            _seq = Value
            ' Positive sequence numbers use the extension table and zero or below use the main
            ' files table, e.g. Seq=3 gives "Files_Ext".
            If _seq > 0 Then
                TabName = "Files_Ext"
            Else
                TabName = "files"
            End If
        End Set
    End Property
    Private _batch As Short
    Property Batch() As Short
        Get
            Return _batch
        End Get
        Set(ByVal Value As Short)
            _batch = Value
            ' A zero or negative batch leaves the table chosen by Seq untouched.
            If Value > 0 Then
                TabName = "Mail_Attach"
            End If
        End Set
    End Property
    ''' <summary>进度条提示字符串</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property LabText() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal Value As String)
            Label1.Text = Value
        End Set
    End Property
    Private _Dook As Boolean
    ReadOnly Property Dook() As Boolean
        Get
            Return _Dook
        End Get
    End Property

    Private Sub FormWait2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A HowDo of zero, its default, closes the form at once, so nothing runs and Dook stays
        ' False.
        If _howDo > 0 Then
            BackgroundWorker1.RunWorkerAsync()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Both outcome fields are reset so that a rerun on the same instance does not report stale
        ' results.
        _Dook = False
        iErrDesc = ""
        Select Case _howDo
            Case 1
                Try
                    Dim FileReadOnly As Boolean
                    BackgroundWorker1.ReportProgress(1, "读取文档列表...")
                    Dim dtab As DataTable
                    Dim rows As DataRow()
                    ' The attachment list is requested with Sequence 0, and the wanted row is then
                    ' picked locally by _seq, just as in the document-list branch.
                    If _batch > 0 Then
                        Dim cGetMA As New ClassTo_G.Cls_GetMail_Attach
                        With cGetMA
                            .OperationUid = _uid
                            .Password = _psw
                            .CID = _cid
                            .Batch = _batch
                            .Sequence = 0
                            dtab = .GetMail_Attach(_sv, _db, Nothing)
                            rows = dtab.Select("Sequence=" & _seq)
                        End With
                    Else
                        With PublicVar.cGetFL
                            .OperationUid = _uid
                            .Password = _psw
                            .CID = _cid
                        End With
                        dtab = PublicVar.cGetFL.GetFileList(_sv, _db, Nothing)
                        ' Only the document-list branch checks for Nothing; a null table here is
                        ' reported as the web server being unavailable.
                        If dtab Is Nothing Then
                            iErrDesc = "连接数据库错误,Web服务器端未启用！"
                            Exit Select
                        End If
                        rows = dtab.Select("Sequence=" & _seq)
                    End If
                    ' No row with Sequence equal to Seq means the requested document part does not
                    ' exist.
                    If rows.Length = 0 Then
                        iErrDesc = "不存在此文件内容或文件内容已损坏！"
                        Exit Select
                    End If
                    BackgroundWorker1.ReportProgress(10, "建立临时文件位置...")
                    Dim sTemp As String = System.Windows.Forms.Application.StartupPath & "\QuatatixTempFile\user" & _uid & "\key" & _cid
                    Directory.CreateDirectory(sTemp)
                    fInfo = New IO.FileInfo(sTemp & "\key" & _cid & rows(0).Item("Suffix").ToString) '生成全路径的文件名 edit 090207

                    BackgroundWorker1.ReportProgress(20, "读取文档用户权限...")
                    ' FileReadOnly is a new local that is still False here, so the rights query
                    ' runs on every download; a CanWrite of False turns it True.
                    If FileReadOnly = False Then
                        PublicVar.cGR.ID = _cid
                        With PublicVar.cGR
                            .OperationUid = _uid
                            .Password = _psw
                        End With
                        PublicVar.cGR.GetRight(_sv, _db, Nothing)
                        FileReadOnly = PublicVar.cGR.CanWrite = False
                    End If
                    BackgroundWorker1.ReportProgress(30, "读取服务器正文中...")
                    ' A read-only file left by an earlier download would make Open fail, so its
                    ' attributes are reset first.
                    If fInfo.Exists Then
                        fInfo.Attributes = IO.FileAttributes.Normal '清除 readonly 属性
                    End If
                    ' FileMode.Create truncates any existing content. The stream stays open in
                    ' iFStream until RunWorkerCompleted closes it.
                    iFStream = fInfo.Open(IO.FileMode.Create)
                    Dim tdc As DataTable
                    ' A batch of 0 reads from the table named by TabName, and a positive batch
                    ' fetches the single attachment by Sequence. A negative batch takes neither
                    ' branch, which leaves tdc Nothing and leads into the missing-content path.
                    If _batch = 0 Then
                        Dim cGFS As New ClassTo_G.Cls_GetFileContent
                        With cGFS
                            .OperationUid = _uid
                            .Password = _psw
                            .CID = _cid
                            .ID = _seq
                            .TableName = TabName
                            tdc = cGFS.GetFileContent(_sv, _db, Nothing)
                        End With
                    ElseIf _batch > 0 Then
                        Dim cGMA As New ClassTo_G.Cls_GetMail_Attach
                        With cGMA
                            .OperationUid = _uid
                            .Password = _psw
                            .CID = _cid
                            .Batch = _batch
                            .Sequence = _seq
                            tdc = cGMA.GetMail_Attach(_sv, _db, Nothing)
                        End With
                    End If
                    ' The stream is closed before Delete so that the handle is released and the
                    ' empty placeholder file can be removed.
                    If tdc Is Nothing Then
                        iErrDesc = "此正文丢失或你没有阅读权限，请检查数据库！文件CID号为:" & _cid
                        iFStream.Close()
                        fInfo.Delete()
                        Exit Select
                    End If
                    ' A DBNull Content leaves a zero-length file, yet it still counts as success.
                    If Not tdc.Rows(0).Item("Content") Is DBNull.Value Then
                        BackgroundWorker1.ReportProgress(80, "写入正文到临时文件...")
                        Dim xB() As Byte = tdc.Rows(0).Item("Content") '读出文件内容
                        iFStream.Position = 0
                        iFStream.Write(xB, 0, xB.Length) '写入 cFileInfo
                        tdc.Dispose()
                    End If
                    _Dook = True
                Catch ex As Exception
                    ' Any exception, including an empty result table at Rows(0), ends here with
                    ' Dook left False.
                    iErrDesc = Err.Description
                End Try
            Case 2
                Try
                    ' Four 500 ms pauses report 5, 10, 15 and 20 percent before any upload starts,
                    ' about two seconds in total.
                    For ii As Short = 1 To 4
                        BackgroundWorker1.ReportProgress(5 * ii, "初始化上传线程...")
                        Threading.Thread.Sleep(500)
                    Next
                    ' The stream is opened on an overwritten copy named sl_ plus the original name
                    ' in the same folder, not on the file itself.
                    iFStream = fInfo.CopyTo(fInfo.DirectoryName & "\sl_" & fInfo.Name, True).OpenRead
                    ' For extension rows the sequence number is passed as the batch value, which
                    ' also makes tmID use PID below.
                    If TabName.ToLower = "files_ext" Then
                        _batch = _seq
                    End If
                    If iFStream.Length > 0 Then
                        Dim UploadBuf() As Byte = New Byte() {}
                        Dim BufferSize As Int32 = 8192 '每次拷贝的字节数
                        Dim nowT As DateTime
                        Dim usedtime As DateTime = Now
                        Dim clnt As New AToMod.ClsTo_Zot
                        Dim tmID As Int64 = IIf(_batch > 0, _pid, _cid) '定位指针
                        Dim seconds As Int16
                        Dim si0 As Int16 = _seq '增加序号
                        ' sn1 is the chunk number sent in the header, and 32766 marks the final
                        ' chunk. The server's reply replaces it, so the next chunk is numbered
                        ' from that reply.
                        Dim sn1 As Int16 = 0
                        Do While iFStream.Position <= iFStream.Length
                            ' Example: a 20000-byte file with an 8192-byte buffer sends chunk 1 of
                            ' 8192 bytes. If that took under 2 seconds the buffer becomes 16384,
                            ' so the remaining 11808 bytes go as the last chunk, flagged 32766.
                            If iFStream.Length - iFStream.Position <= BufferSize Then '写入最后一个分段
                                sn1 = 32766
                                ReDim UploadBuf(CInt(iFStream.Length - iFStream.Position - 1)) '收缩尺寸
                            Else
                                sn1 += 1
                                If UploadBuf.Length <> BufferSize Then ReDim UploadBuf(BufferSize - 1)
                            End If
                            iFStream.Read(UploadBuf, 0, UploadBuf.Length)
                            nowT = Now
                            ' When cnn holds a connection, the chunk goes straight to the database
                            ' through PubFun; otherwise it goes through the web service client.
                            ' Both receive the header extension|chunk|total length, e.g.
                            ' ".doc|1|20000".
                            If cnn Is Nothing Then
                                sn1 = clnt.SerConnect.upDataFile(_sv, _db, _uid, _psw, tmID, _seq, TabName, _batch, si0, fInfo.Extension & "|" & sn1 & "|" & iFStream.Length, UploadBuf)
                            Else
                                sn1 = PubFun.upDataFile(cnn, _uid, _psw, tmID, _seq, TabName, _batch, si0, fInfo.Extension & "|" & sn1 & "|" & iFStream.Length, UploadBuf)
                            End If
                            ' A reply of 0 stops the upload with Dook False; 32767 is the reply
                            ' that Dook treats as completion.
                            If sn1 = 0 Or sn1 = 32767 Then Exit Do
                            seconds = Now.Subtract(usedtime).TotalSeconds
                            ' TotalSeconds is rounded to whole seconds, and forcing a minimum of 1
                            ' avoids dividing by zero in the rate.
                            If seconds = 0 Then seconds = 1
                            ' The percentage is position over length, e.g. 8192 of 20000 bytes
                            ' shows 40.96%, and the rate is the KB sent so far divided by the
                            ' elapsed seconds.
                            BackgroundWorker1.ReportProgress(iFStream.Position / iFStream.Length * 100, "已上传:" & (iFStream.Position / iFStream.Length * 100).ToString("0.00") & "%" & ControlChars.CrLf & "用时:" & seconds & "秒 (" & (iFStream.Position / 1024 / seconds).ToString("0.00") & " KB/秒)")
                            seconds = Now.Subtract(nowT).TotalSeconds
                            ' The buffer adapts to each chunk's time: under 2 seconds doubles it
                            ' up to 262144 bytes, and over 4 seconds halves it down to 1024.
                            If seconds < 2 Then
                                If BufferSize < 262144 Then BufferSize = BufferSize * 2
                            ElseIf seconds > 4 Then
                                If BufferSize > 1024 Then BufferSize = BufferSize / 2
                            End If
                        Loop
                        _Dook = sn1 = 32767
                    Else
                        ' An empty file counts as uploaded without contacting the server.
                        _Dook = True
                    End If
                Catch ex As Exception
                    iErrDesc = Err.Description
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Shared between the worker and RunWorkerCompleted, which closes it whichever mode ran.
    ''' </summary>
    Dim iFStream As FileStream

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' Runs on the UI thread; every percentage reported by the worker lies between 0 and 100.
        ProgressBar1.Value = e.ProgressPercentage
        Label2.Text = e.UserState.ToString
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Cleanup runs after either mode, on success or failure; the stream is closed here because
        ' the worker leaves it open.
        If Not cnn Is Nothing Then cnn.Close()
        If Not iFStream Is Nothing Then
            iFStream.Close()
            iFStream.Dispose()
        End If
        If _Dook Then
            ProgressBar1.Value = 100
        End If
        Label2.Text = ""
        ' With HowDo reset, showing this instance again without setting it closes the form
        ' immediately.
        _howDo = 0
        GC.Collect()
        Me.Close()
    End Sub
End Class
