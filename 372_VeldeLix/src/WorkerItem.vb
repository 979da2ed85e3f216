' Runs one file job for a stored document on a thread-pool thread and shows it as a control inside
' an optional PanelWorker. Depending on wkdo, the job downloads a file's bytes from the database
' into a local file, opens it in an external program and uploads it after editing, uploads it
' directly, or prints it through a report class. Go queues Start, which waits for room in the
' owner, opens a connection, dispatches on wkdo, and ends at label 1, which closes the connection
' and reports back to the owner. The Open and writePrint jobs block on a ManualResetEvent until
' NextPaused is called or Cancel is set to True. Connection settings, identifiers and Finfo must
' be set through the properties before Go.
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Threading
Imports System.Diagnostics

Imports BraneRa
Imports BraneRa.ClassTo_G
Imports System.Data.SqlClient

Public Class WorkerItem : Inherits UserControl

    ''' <summary>
    ''' Optional panel that receives progress and error calls. Every call is guarded by a Nothing
    ''' check, and without an owner some paths set LabItem's image directly instead.
    ''' </summary>
    Public Owner As PanelWorker

    ''' <summary>
    ''' Holds the message text, which is set just before each Owner.ErrShow call so that the text
    ''' travels with this item.
    ''' </summary>
    Public _sText As String
    ''' <summary>
    ''' Checked by the throttle loop, before the work starts and after each wait. Start also forces
    ''' it to True when it finishes.
    ''' </summary>
    Private _isCancelled As Boolean

    ''' <summary>
    ''' Created unsignalled and never reset in this class. Once NextPaused or Cancel=True sets it,
    ''' every later WaitOne returns at once.
    ''' </summary>
    Private _paused As New ManualResetEvent(False)

    ''' <summary>
    ''' When True, forUpData uploads whatever the timestamps say. The print job passes it as
    ''' IfPrtAll.
    ''' </summary>
    Private imuchWrite As Boolean
    Private ibReadOnly As Boolean
    ''' <summary>
    ''' Chooses the data source. A value of 0 downloads file content by Sequence from TableName, and
    ''' a positive value downloads a mail attachment by Batch and Sequence. On upload, a positive
    ''' Batch sends PID instead of CID.
    ''' </summary>
    Private iBatch As Short
    Private iSequence As Integer

    Private iPID As Integer
    Private iCID As Integer
    Private iSubject As String
    Private iHasopen As String
    Private iSV As String
    Private iDB As String
    Private iUID As Integer
    Private iPSW As String

    Private iMainHwnd As Integer
    Private iChilHwnd As Integer

    ''' <summary>
    ''' Defaults to "files". It is passed both to the content fetch and to rsToBin.
    ''' </summary>
    Private iTableName As String = "files"
    Private iFinfo As FileInfo
    Private iViewErr As Boolean
    Private iNext As WorkerItem

    ''' <summary>
    ''' Set from a Long stream length just before an upload. A file larger than Integer.MaxValue
    ''' bytes would make that conversion throw, and the catch in forUpData would then report the
    ''' error.
    ''' </summary>
    Private iFileSize As Integer

    ''' <summary>
    ''' Opened at the start of each run by newCnn.Connect and closed at label 1. The read-only cnn
    ''' property exposes it.
    ''' </summary>
    Private icnn As SqlConnection

    Public Property theNext() As WorkerItem
        Get
            Return iNext
        End Get
        Set(ByVal value As WorkerItem)
            iNext = value
        End Set
    End Property

    Public Property ViewErr() As Boolean
        Get
            Return iViewErr
        End Get
        Set(ByVal value As Boolean)
            iViewErr = value
        End Set
    End Property

    Public Property Finfo() As FileInfo
        Get
            Return iFinfo
        End Get
        Set(ByVal value As FileInfo)
            iFinfo = value
        End Set
    End Property

    Public Property muchWrite() As Boolean
        Get
            Return imuchWrite
        End Get
        Set(ByVal value As Boolean)
            imuchWrite = value
        End Set
    End Property
    Public Property bReadOnly() As Boolean
        Get
            Return ibReadOnly
        End Get
        Set(ByVal value As Boolean)
            ibReadOnly = value
        End Set
    End Property

    Public Property Sequence() As Integer
        Get
            Return iSequence
        End Get
        Set(ByVal value As Integer)
            iSequence = value
        End Set
    End Property

    Public Property Batch() As Short
        Get
            Return iBatch
        End Get
        Set(ByVal value As Short)
            iBatch = value
        End Set
    End Property

    Public Property PID() As Integer
        Get
            Return iPID
        End Get
        Set(ByVal value As Integer)
            iPID = value
        End Set
    End Property
    Public Property CID() As Integer
        Get
            Return iCID
        End Get
        Set(ByVal value As Integer)
            iCID = value
        End Set
    End Property
    Public Property Subject() As String
        Get
            Return iSubject
        End Get
        Set(ByVal value As String)
            iSubject = value
        End Set
    End Property
    Public Property Hasopen() As String
        Get
            Return iHasopen
        End Get
        Set(ByVal value As String)
            iHasopen = value
        End Set
    End Property

    Public Property SV() As String
        Get
            Return iSV
        End Get
        Set(ByVal value As String)
            iSV = value
        End Set
    End Property
    Public Property DB() As String
        Get
            Return iDB
        End Get
        Set(ByVal value As String)
            iDB = value
        End Set
    End Property
    Public Property UID() As Integer
        Get
            Return iUID
        End Get
        Set(ByVal value As Integer)
            iUID = value
        End Set
    End Property
    Public Property PSW() As String
        Get
            Return iPSW
        End Get
        Set(ByVal value As String)
            iPSW = value
        End Set
    End Property

    Public Property MainHwnd() As Integer
        Get
            Return iMainHwnd
        End Get
        Set(ByVal value As Integer)
            iMainHwnd = value
        End Set
    End Property
    Public Property ChilHwnd() As Integer
        Get
            Return iChilHwnd
        End Get
        Set(ByVal value As Integer)
            iChilHwnd = value
        End Set
    End Property
    ''' <summary>
    ''' Throws NullReferenceException if Finfo has not been set.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return iFinfo.FullName
        End Get
    End Property
    Private _wkdo As workDo

    Public Property wkdo() As workDo
        Get
            Return _wkdo
        End Get
        Set(ByVal value As workDo)
            _wkdo = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return iTableName
        End Get
        Set(ByVal value As String)
            iTableName = value
        End Set
    End Property
    Public Property FileSize() As Integer
        Get
            Return iFileSize
        End Get
        Set(ByVal value As Integer)
            iFileSize = value
        End Set
    End Property

    Public ReadOnly Property cnn() As SqlConnection
        Get
            Return icnn
        End Get
    End Property

#Region "方法"
    ''' <summary>
    ''' Creates or truncates the local file, fetches a one-row DataTable by Batch, and writes its
    ''' Content bytes into the file. Returns True on a written file, or on an empty file when
    ''' Content is DBNull. Returns False when the fetch gives Nothing, or when an exception falls
    ''' through to the function's default value.
    ''' </summary>
    Private Function forDown() As Boolean
        ' Clears a ReadOnly attribute that an earlier Open run may have set. Without this, opening
        ' with FileMode.Create would be refused.
        If iFinfo.Exists Then
            iFinfo.Attributes = FileAttributes.Normal
        End If
        Dim iDownStream As FileStream = Nothing
        Try

            iDownStream = iFinfo.Open(FileMode.Create)
            Dim iDstRs As DataTable

            If iBatch = 0 Then
                Dim iCls_G As New Cls_GetFileContent
                With iCls_G
                    .OperationUid = Me.iUID
                    .Password = Me.iPSW
                    .CID = Me.iCID
                    .ID = Me.iSequence
                    .TableName = Me.iTableName
                    iDstRs = .GetFileContent(iSV, iDB, icnn)
                End With

            ElseIf iBatch > 0 Then
                Dim iCls_G As New Cls_GetMail_Attach
                With iCls_G
                    .OperationUid = Me.iUID
                    .Password = Me.iPSW
                    .CID = Me.iCID
                    .Batch = Me.iBatch
                    .Sequence = Me.iSequence
                    iDstRs = .GetMail_Attach(iSV, iDB, icnn)
                End With
            End If

            ' Nothing means no row or no read permission. The stream is closed and cleared before
            ' Delete so that the open handle does not block the delete and Finally skips the
            ' closed stream.
            If iDstRs Is Nothing Then
                MessageBox.Show(iSubject & " 的正文丢失或你没有阅读权限，请检查数据库！" & "文件CID号为:" & iCID, "打开文件", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                iDownStream.Close()
                iDownStream = Nothing
                iFinfo.Delete()
                Return False
            End If

            ' A DBNull Content leaves a zero-length file but still counts as success.
            If Not iDstRs.Rows(0).Item("Content") Is DBNull.Value Then
                Dim myIB As Byte() = iDstRs.Rows(0).Item("Content")
                iDownStream.Position = 0
                iDownStream.Write(myIB, 0, myIB.Length)
                iDstRs.Dispose()
            End If
            ' Finally still runs after this Return, flushing and closing the stream.
            Return True

        Catch ex As Exception
            If iViewErr Then
                MessageBox.Show(Err.Description)
            End If
        Finally
            If Not iDownStream Is Nothing Then
                iDownStream.Flush()
                iDownStream.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Shows progress, then uploads only when forced by muchWrite, or when the file is not
    ''' read-only and was written after its creation time. Start sets the two timestamps equal right
    ''' after a download. For example, a file downloaded with both stamps at 10:00:00 and saved at
    ''' 10:05:00 has LastWriteTime &gt; CreationTime, so it is uploaded.
    ''' </summary>
    Private Function forUpData() As Boolean
        Try
            If Not Owner Is Nothing Then
                Owner.DoingShow(Me, 0)
            Else
                LabItem.Image = My.Resources.loading
            End If

            If imuchWrite Or (Not bReadOnly And iFinfo.LastWriteTime > iFinfo.CreationTime) Then
                Thread.Sleep(500)
                Dim iread As FileStream = iFinfo.OpenRead
                iFileSize = iread.Length()
                If Not Owner Is Nothing Then
                    Owner.SetToolTip(Me, 2)
                End If

                ' The owner id is PID for attachments (Batch > 0) and CID otherwise. Any result
                ' other than Short.MaxValue is treated as a failed upload.
                If PubFun.rsToBin(iSV, iDB, iUID, iPSW, IIf(iBatch > 0, iPID, iCID), iFinfo.Extension, TableName, iread, iSequence, iBatch, iSequence, Me) <> Short.MaxValue Then
                    _sText = "'" & iSubject & "'的文件上传出错,请检查原因并重新上传。"
                    If Not Owner Is Nothing Then
                        Owner.ErrShow(Me, 1)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Err.Description & "|34")
        End Try
    End Function

    ''' <summary>
    ''' Returns immediately. Start then runs on a pool thread, so every Owner call and LabItem
    ''' change in Start happens off the thread that called Go.
    ''' </summary>
    Public Sub Go()
        ThreadPool.QueueUserWorkItem(AddressOf Start)
    End Sub


    ''' <summary>
    ''' Releases a Start thread blocked in the Open or writePrint job. Because the event is never
    ''' reset, any later wait returns at once as well.
    ''' </summary>
    Public Sub NextPaused()
        _paused.Set()
    End Sub
    ''' <summary>
    ''' Setting True also signals the event, so a blocked thread wakes, sees the flag and jumps to
    ''' cleanup. Setting False does not reset the event.
    ''' </summary>
    Public Property Cancel() As Boolean
        Get
            Return _isCancelled
        End Get
        Set(ByVal value As Boolean)
            _isCancelled = value
            If value Then _paused.Set()
        End Set
    End Property

    Private Sub LabItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabItem.MouseEnter
        Me.ParentForm.Activate()
    End Sub
#Region "线程处理"
    ''' <summary>
    ''' Throttles the job first: if the owner holds more than 7 controls, an Open job posts a
    ''' notice, and every job polls every 2 seconds until the count is 7 or less. For example, 8
    ''' controls means waiting and 7 means proceeding.
    ''' </summary>
    Public Sub Start(ByVal state As Object)
        If Not Owner Is Nothing Then
            If Owner.Controls.Count > 7 AndAlso _wkdo = workDo.Open Then
                _sText = "已超过允许打开的最大文件量,此请求将会在其它文件关闭后有空闲资源时自动执行！" & vbCrLf & vbCrLf & "文件：" & iSubject & iFinfo.Extension
                Owner.ErrShow(Me, -1)
            End If

            ' Cancelling here returns without reaching label 1. As a result, the owner never gets
            ' WorkerShow(Me, 0) and the Hasopen entry is not removed.
            Do While Owner.Controls.Count > 7
                Thread.Sleep(2000)
                If _isCancelled Then
                    Return
                End If
            Loop
        End If

        If _isCancelled Then
            Return
        End If

        ' Marks the job as started. It is paired with WorkerShow(Me, 0) at label 1.
        If Not Owner Is Nothing Then
            Owner.WorkerShow(Me, -1)
        End If

        Try
            icnn = newCnn.Connect()

            Select Case _wkdo

                Case workDo.Open

                    If Not forDown() Then GoTo 1

                    ' Making the stamps equal right after the download means the later
                    ' LastWriteTime > CreationTime test in forUpData fires only for saves made
                    ' after opening.
                    iFinfo.CreationTime = iFinfo.LastWriteTime
                    iFinfo.CreationTime = iFinfo.LastWriteTime
                    Dim iInfo As New ProcessStartInfo
                    iInfo.FileName = iFinfo.FullName
                    iInfo.CreateNoWindow = True
                    iInfo.UseShellExecute = True
                    Dim iTProc As Process
                    Try
                        ' Picks the program in this order: a registered program path from
                        ' GetRegExtPath; then, for extensions containing "htm" or "mht", a fixed
                        ' editor executable with a fixed browser executable as fallback; otherwise
                        ' shell execution. If any start throws, an error is shown, the local copy
                        ' is deleted and the job goes to cleanup.
                        Dim iExtPath As String = GetRegExtPath(iFinfo.Extension)
                        If iExtPath <> "" Then
                            iTProc = Process.Start(iExtPath, """" & iFinfo.FullName & """")
                        ElseIf iFinfo.Extension.ToLower.IndexOf("htm") <> -1 Or iFinfo.Extension.ToLower.IndexOf("mht") <> -1 Then
                            Try
                                iTProc = Process.Start("FRONTPG.EXE", """" & iFinfo.FullName & """")
                            Catch ex As Exception
                                iTProc = Process.Start("IEXPLORE.EXE", iFinfo.FullName)
                            End Try
                        Else
                            iTProc = Process.Start(iInfo)
                        End If
                    Catch
                        _sText = "找不到与该文件关联的程序！"
                        If Not Owner Is Nothing Then
                            Owner.ErrShow(Me, iViewErr)
                        End If

                        PubFun.DelFile(iFinfo)
                        GoTo 1
                    End Try

                    ' Shell execution can return Nothing when an already running program takes the
                    ' file. In that case the first running process with a matching name is used:
                    ' fixed names for .doc and .xls, otherwise the extension without its dot
                    ' (".pdf" gives "pdf"). If no such process exists, the job ends without an
                    ' upload.
                    If iTProc Is Nothing Then
                        Dim sExtLower As String = iFinfo.Extension.ToLower()

                        Dim iaProc() As Process
                        If sExtLower = ".doc" Then
                            iaProc = Process.GetProcessesByName("WinWord")
                        ElseIf sExtLower = ".xls" Then
                            iaProc = Process.GetProcessesByName("Excel")
                        Else
                            iaProc = Process.GetProcessesByName(iFinfo.Extension.TrimStart("."c))
                        End If

                        If iaProc.Length() <= 0 Then
                            GoTo 1
                        Else
                            iTProc = iaProc(0)
                        End If
                    End If


                    ' Waits until the program's message loop is idle so that MainWindowHandle is
                    ' filled in. A process without a user interface throws here, and the outer
                    ' Catch reports it.
                    iTProc.WaitForInputIdle()

                    Dim mHwnd As Integer = iTProc.MainWindowHandle.ToInt32()

                    iMainHwnd = mHwnd

                    Dim wText As [String] = Nothing
                    ' The appended dot keeps partial extensions from matching. ".jpg" becomes
                    ' ".jpg." and is found, but ".jp" becomes ".jp." and is not. The image warning
                    ' is only shown, and the job continues.
                    If iFinfo.Extension <> "" AndAlso ".jpg.jpeg.bmp.tif.tiff.gif.".IndexOf(iFinfo.Extension.ToLower() & ".") > -1 Then
                        _sText = "你正在修改图型文件,这类文件在3hmisweb系统中同一时间只能修改一个," & vbCrLf & "请不要在同一时间修改多个图形文件!"
                        If Not Owner Is Nothing Then
                            Owner.ErrShow(Me, 1)
                        End If
                    ElseIf ".html".IndexOf(iFinfo.Extension.ToLower()) > -1 Then
                        Thread.Sleep(1500)
                    Else
                        Thread.Sleep(1000)
                    End If

                    ' A True result deletes the local copy and skips the upload entirely.
                    If PubFun.FindHwnd(mHwnd, iFinfo.Name, wText) Then
                        PubFun.DelFile(iFinfo)
                        GoTo 1
                    End If

                    iChilHwnd = mHwnd
                    ' Marks the file read-only on disk and tags the window title. Null characters
                    ' are replaced because the Win32 title string would end at the first one.
                    If ibReadOnly Then
                        iFinfo.Attributes = FileAttributes.ReadOnly
                        wText &= "--<mireMexNet权限为只读>"
                        SetWindowText(mHwnd, wText.Replace(ControlChars.NullChar, "-"c))
                    End If
                    ' After passing the window handle to the owner, the thread blocks until
                    ' NextPaused or Cancel releases it. Only an uncancelled release reaches the
                    ' upload.
                    If Not Owner Is Nothing Then
                        Owner.AddTimerS(Me, mHwnd)
                    End If

                    ' Wait for PanelWorker to get some work
                    _paused.WaitOne()

                    If _isCancelled Then GoTo 1


                    forUpData()

                ' The progress indicator is updated whether or not the download failed.
                Case workDo.Down
                    If Not forDown() Then
                        _sText = "'" & iSubject & "'的文件下载出错,请检查原因并重新下载。"
                        If Not Owner Is Nothing Then
                            Owner.ErrShow(Me, 1)
                        End If
                    End If
                    If Not Owner Is Nothing Then
                        Owner.DoingShow(Me, 0)
                    Else
                        LabItem.Image = My.Resources.loading
                    End If

                ' Both modes share the same path. The muchWrite flag and the timestamp test in
                ' forUpData decide whether anything is sent.
                Case workDo.upData, workDo.upChange
                    forUpData()

                ' The downloaded file serves as the report template. On failure, the job goes
                ' straight to cleanup without building the report.
                Case workDo.PrintIng
                    If Not forDown() Then
                        _sText = "打印错误!请检查是否已关闭上次打印的Excel表；" & vbCrLf & vbCrLf & "或者可能是" & iSubject & "'的模板不存在或损坏，请重新选择一个打印模板!"
                        If Not Owner Is Nothing Then
                            Owner.ErrShow(Me, iViewErr)
                        End If
                        GoTo 1
                    End If

                    LabItem.ImageList = ImgL16
                    LabItem.ImageKey = Finfo.Extension

                    Dim iRpt As Cls_QuatatixRpt = New Cls_QuatatixRpt()
                    With iRpt
                        .SV = Me.iSV
                        .DB = Me.iDB
                        ' Tag must hold a DataTable, otherwise CType throws and the outer Catch
                        ' reports it. A copy is used so the report's renaming does not touch the
                        ' stored table.
                        .StarRs = CType(Me.Tag, DataTable).Copy()
                        ' The Integer is converted to text implicitly, so PID 42 names the table
                        ' "42".
                        .StarRs.TableName = Me.iPID
                        .IfPrtAll = Me.imuchWrite
                        .RptTag = Me.iHasopen
                        .FileName = Me.iFinfo.FullName
                        .StarRpt()
                    End With
                    If Not Owner Is Nothing Then
                        Owner.DoingShow(Me, 0)
                    Else
                        LabItem.Image = My.Resources.loading
                    End If

                ' Unlike Open, nothing is downloaded. The job only waits for release and then
                ' uploads.
                Case workDo.writePrint
                    _paused.WaitOne()
                    If _isCancelled Then
                        GoTo 1
                    End If

                    forUpData()

            End Select


        Catch ex As Exception
            ' Any exception in the dispatch is reported here, and control then falls through to
            ' label 1.
            _sText = "线程错误!Err:" & Err.Description
            If Not Owner Is Nothing Then
                Owner.ErrShow(Me, iViewErr)
            End If

        End Try
1:

        ' Label 1 is reached by every path except the early returns before WorkerShow(Me, -1). It
        ' closes the connection, pauses 800 ms unless cancelled, drops the Hasopen key from
        ' itemProcS and notifies the owner.
        If Not icnn Is Nothing Then icnn.Close()

        If Not _isCancelled Then
            Thread.Sleep(800)
        End If

        If Not iHasopen Is Nothing Then itemProcS.Remove(iHasopen)

        ' Forcing the flag to True marks the item as finished. A second Go then returns at the
        ' cancellation check unless Cancel is first set back to False.
        _isCancelled = True
        If Not Owner Is Nothing Then
            Owner.WorkerShow(Me, 0)
        End If


    End Sub

#End Region
#End Region

End Class
