' Queues WorkerItem jobs in a linked list and starts them from a 400 ms timer, one per tick at
' most, while the panel holds fewer child controls than the concurrency limit m_itTimes.
' WorkerShow adds an item as a child control or removes and disposes it, so the control count is
' what throttles the timer. Calls from other threads are passed to the UI thread through Invoke
' with the WorkerCallback delegate before any control is touched. SetToolTip builds each item's
' caption and tooltip. AddTimerS and DelHandler attach and detach the mouse handlers that bring a
' job's window forward.
Imports BraneRa.AToMod
Imports System.Threading
Public Class PanelWorker
    Inherits System.Windows.Forms.Panel
    Friend WithEvents Timerler As System.Windows.Forms.Timer
    Dim TimerS As New UserClass.TimerR
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Taken as a writer lock with an infinite timeout (-1) around both mouse handlers.
    ''' </summary>
    Private _threadLock As New System.Threading.ReaderWriterLock
    ''' <summary>
    ''' Shared signature for the marshalling methods, each of which re-invokes itself through it off
    ''' the UI thread; the integer is a flag, a window handle or a text state depending on the
    ''' method.
    ''' </summary>
    Public Delegate Sub WorkerCallback(ByVal workerObject As WorkerItem, ByVal Hwnd As Integer)
    ''' <summary>
    ''' Upper bound on child controls before Timerler_Tick stops starting new items.
    ''' </summary>
    Dim m_itTimes As Short
    Dim m_loadImg As Image

    Public Event PWChange(ByVal num As Integer)
    ''' <summary>
    ''' Items added but not yet started: AddWork increments it, Timerler_Tick decrements it, and
    ''' PWChange reports it.
    ''' </summary>
    Dim Work_num As Integer
    ''' <summary>
    ''' Head and tail of the pending queue, linked through theNext; both are Nothing when the queue
    ''' is empty.
    ''' </summary>
    Dim Work_Begin As WorkerItem
    Dim Work_End As WorkerItem
    Public Sub New()
        MyBase.New()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timerler = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 200
        Me.ToolTip1.ReshowDelay = 100
        Me.Timerler.Interval = 400
        Me.Timerler.Enabled = False
        Me.ResumeLayout(False)
        PWorker = Me
        ' Read only here, so a changed ProCount affects only panels created afterwards.
        m_itTimes = GetRegVal("ProCount")
        If m_itTimes = 0 Then
            '缺省值定位3个进程同时进行
            m_itTimes = 3
        End If
        m_loadImg = My.Resources.loading
    End Sub
    Public ReadOnly Property tTimes As Short
        Get
            Return m_itTimes
        End Get
    End Property
    Public Sub DoingShow(ByVal workerObject As WorkerItem, ByVal Show As Integer)
        If Me.InvokeRequired Then
            Dim d As New WorkerCallback(AddressOf DoingShow)
            Me.Invoke(d, New Object() {workerObject, Show})
        Else
            ' Only Show = 0 has an effect, putting the loading image on the item's label; other
            ' values do nothing.
            If Show = 0 Then
                workerObject.LabItem.Image = m_loadImg
            End If
        End If
    End Sub
    Public Sub ErrShow(ByVal workerObject As WorkerItem, ByVal Show As Integer)
        If Me.InvokeRequired Then
            Dim d As New WorkerCallback(AddressOf ErrShow)
            Me.Invoke(d, New Object() {workerObject, Show})
        Else
            '展现结果
            If Show Then
                MessageBox.Show(workerObject._sText, workerObject.Text)
            Else
                WritePrivateProfileStringw(Now, "线程执行错误", workerObject._sText, Application.StartupPath & "\ErrLog\Err_" & Now.ToString("yyyy-MM-dd") & ".err")
            End If
        End If
    End Sub
    Public Sub WorkerShow(ByVal workerObject As WorkerItem, ByVal Show As Integer)
        Dim d As WorkerCallback, ex As Exception
        Try
            '展现结果
            If Me.InvokeRequired Then
                d = New WorkerCallback(AddressOf WorkerShow)
                Me.Invoke(d, New Object() {workerObject, Show})
                Exit Sub
            End If
            ' Layout is suspended so the add or remove and the PWChange handlers cause one layout
            ' pass.
            Me.SuspendLayout()
            ' A nonzero Show formats the item as a running job (state 0) and adds it, which takes
            ' a slot counted against m_itTimes; removal frees the slot and disposes the item.
            If Show Then
                SetToolTip(workerObject, 0)
                Me.Controls.Add(workerObject)
            Else
                '展示时去掉显示
                Me.Controls.Remove(workerObject)
                workerObject.Dispose()
            End If
            ' Sends the count of queued items, not the number displayed.
            RaiseEvent PWChange(Work_num)
            Me.ResumeLayout()
        Catch ex
            Show = Show
        End Try
    End Sub
    ''' <summary>
    ''' 添加自动隐藏计次器
    ''' </summary>
    ''' <param name="workerObject"></param>
    ''' <param name="Hwnd"></param>
    ''' <remarks></remarks>
    Public Sub AddTimerS(ByVal workerObject As WorkerItem, ByVal Hwnd As Integer)
        If Me.InvokeRequired Then
            Dim d As New WorkerCallback(AddressOf AddTimerS)
            Me.Invoke(d, New Object() {workerObject, Hwnd})
        Else
            ' Registers the handle with TimerS and maps it to the item in itemProcS before hooking
            ' the mouse events.
            TimerS.AddHwnd(Hwnd)
            UserClass.itemProcS.Add(Hwnd, workerObject)
            AddHandler workerObject.MouseDown, AddressOf ProcPic_MouseDown
            AddHandler workerObject.LabItem.MouseClick, AddressOf ProcLab_MouseClick
            ' Switches the tooltip to the editing text (state 1).
            SetToolTip(workerObject, 1)
        End If
    End Sub
    ''' <summary>
    ''' 取消事件
    ''' </summary>
    ''' <param name="workerObject"></param>
    ''' <remarks></remarks>
    Public Sub DelHandler(ByVal workerObject As WorkerItem, ByVal val As Integer)
        If Me.InvokeRequired Then
            Dim d As New WorkerCallback(AddressOf DelHandler)
            Me.Invoke(d, New Object() {workerObject, val})
        Else
            ' Uses the same handler addresses as AddTimerS so RemoveHandler matches them.
            RemoveHandler workerObject.MouseDown, AddressOf ProcPic_MouseDown
            RemoveHandler workerObject.LabItem.MouseClick, AddressOf ProcLab_MouseClick
        End If
    End Sub
    Public Event PWMove()
#Region "编辑一个Tooltip"
    Public Sub SetToolTip(ByVal workerObject As WorkerItem, ByVal TextState As Integer)
        If Me.InvokeRequired Then
            Dim d As New WorkerCallback(AddressOf SetToolTip)
            Me.Invoke(d, New Object() {workerObject, TextState})
        Else
            Try
                Dim tFSz As String
                With workerObject
                    ' Size text is the first five characters of the quotient, truncated: 5000
                    ' bytes gives 4.8828125, shown as "4.882 KB"; 2500000 bytes gives "2.384 MB".
                    If .FileSize < 1024 Then
                        tFSz = vbCrLf & "共:" & .FileSize & " Byte"
                    ElseIf .FileSize < 1048576 Then '1024*1024
                        tFSz = vbCrLf & "共:" & Strings.Left(.FileSize / 1024, 5) & " KB"
                    Else
                        tFSz = vbCrLf & "共:" & Strings.Left(.FileSize / (1024 * 1024), 5) & " MB"
                    End If
                    Select Case TextState
                        Case 0
                            '若是下载,上传工作-添加样式和菜单事件
                            If ImgL16 Is Nothing Then
                                ImgL16 = New ImageList
                                ImgL16.ImageSize = New Size(16, 16)
                            End If
                            Try
                                ' Icons are cached in ImgL16 by lowercase extension, so GetIcon
                                ' runs once per extension; a failure shows a message and the label
                                ' keeps that key anyway.
                                If ImgL16.Images.Keys.IndexOf(.Finfo.Extension.ToLower) < 0 Then
                                    ImgL16.Images.Add((.Finfo.Extension.ToLower), GetIcon(.Finfo.Extension, 1))
                                End If
                            Catch ex As Exception
                                MessageBox.Show(Err.Description & "|~|")
                            End Try
                            .LabItem.ImageList = ImgL16
                            .LabItem.ImageKey = .Finfo.Extension.ToLower
                            .Cursor = Cursors.Hand
                            .Font = New Font("宋体", 9)
                            ' Each item docks to the right at width 32, so running items line up
                            ' from the right edge.
                            .Dock = DockStyle.Right
                            .Width = 32
                            Select Case .wkdo
                                Case UserClass.workDo.Open
                                    .Text = "打开文件"
                                    ._sText = "正在下载打开'" & .Subject & "'的正文" & tFSz
                                Case UserClass.workDo.Down
                                    .Text = "发到磁盘"
                                    ._sText = "正在将'" & .Subject & "'的正文发送到路径：" & vbCrLf & .FullName & vbCrLf & "如果正文过大,可能要等待一段时间..." & tFSz
                                Case UserClass.workDo.upData
                                    .Text = "引入文件"
                                    ._sText = "正在引入'" & .Subject & "'的正文" & tFSz
                                Case UserClass.workDo.upChange
                                    .Text = "更换正文:"
                                    ._sText = "正在更换'" & .Subject & "'的正文" & tFSz
                                Case UserClass.workDo.PrintIng
                                    .Text = "打印活动"
                                    ._sText = "正在处理'" & .Subject & "'的打印Excel文件" & tFSz
                                Case UserClass.workDo.writePrint
                                    .Text = "编辑打模"
                                    ._sText = "正在下载打印模板'" & .Subject & tFSz
                            End Select
                        Case 1
                            ._sText = "正在编辑：" & .Subject & vbCrLf & tFSz
                        Case 2
                            ' If the old _sText begins with "已上传", it is kept after the size line;
                            ' otherwise it is replaced.
                            ._sText = "正在将'" & .Subject & "'的正文" & vbCrLf _
                                   & .FullName & vbCrLf & "上传到数据库中,如果正文过大,可能要等待一段时间..." & IIf(._sText.IndexOf("已上传") = 0, tFSz & vbCrLf & ._sText, tFSz)
                    End Select
                    ToolTip1.SetToolTip(workerObject.LabItem, ._sText)
                End With
            Catch ex As Exception
                MessageBox.Show(Err.Description & " SetToolTip函数错误,参数：" & TextState)
            End Try
        End If
    End Sub
    Private Sub ProcLab_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim worker As WorkerItem = CType(CType(sender, Windows.Forms.Label).Parent, WorkerItem)
            _threadLock.AcquireWriterLock(-1)
            SetForegroundWindow(worker.MainHwnd)
            ' When the child handle differs from the main one, the main window also flashes and
            ' message &H201 is sent to the child.
            If worker.MainHwnd <> worker.ChilHwnd Then
                FlashWindow(worker.MainHwnd, 3)
                SendMessage(worker.ChilHwnd, &H201, 0, 0)
            End If
            _threadLock.ReleaseWriterLock()
        End If
    End Sub
    Private Sub ProcPic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _threadLock.AcquireWriterLock(-1)
        RaiseEvent PWMove()
        _threadLock.ReleaseWriterLock()
    End Sub
#End Region
    Public Sub AddWork(ByVal worker As WorkerItem)
        ' A Nothing worker is ignored. The first item into an empty queue starts the timer, and
        ' later items are linked after the tail.
        If Not worker Is Nothing Then
            If Work_Begin Is Nothing Then
                Work_Begin = worker
                Work_End = worker
                Timerler.Start()
            Else
                Work_End.theNext = worker
                Work_End = Work_End.theNext
            End If
            worker.Owner = Me
            Work_num = Work_num + 1
        End If
    End Sub
    Private Sub Timerler_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timerler.Tick
        '@功能：计时器，开始处理工作
        '并发现有一个任务已中止,开始新的工作
        If Me.Controls.Count < m_itTimes And Not Work_Begin Is Nothing Then
            Work_Begin.Go()
            Work_Begin = Work_Begin.theNext
            Work_num = Work_num - 1
            '发现工作队列播放尽后，停止计时器
            If Work_Begin Is Nothing Then
                ' Clears the tail as well, so the next AddWork takes the empty-queue branch and
                ' restarts the timer.
                Work_End = Work_Begin
                Timerler.Stop()
            End If
        End If
    End Sub

    End Class
