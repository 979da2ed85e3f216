' Backs up a SQL Server database to a .bak file chosen on the form, using one of two routes. When
' butBak is clicked and wh was set True, fbackup sends a T-SQL BACKUP command over PubMod.cunn.
' Otherwise BACKUP drives the shared SMO MyBackup object against the local server, and its
' PercentComplete and Complete events update the form. On success either route stores a message in
' sEnd and closes the form. On failure it shows a message box and resets the label and progress
' bar.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.IO
Public Class FormBack
    Public Sub fbackup(ByVal dataName As String, ByVal diskPath As String)
        ' The database name and path are bound as parameters rather than concatenated into the
        ' BACKUP statement text.
        Dim sqlC As New SqlCommand("backup database @dataName to disk=@diskPath", PubMod.cunn)
        sqlC.Parameters.AddWithValue("@dataName", dataName)
        sqlC.Parameters.AddWithValue("@diskPath", diskPath)

        Dim n As Integer
        Try
            n = sqlC.ExecuteNonQuery
            ' The Integer is treated as a Boolean here: any nonzero count from ExecuteNonQuery
            ' takes the success branch, and zero takes the failure branch.
            If n Then
                sEnd = "备份数据完成！"
                Label2.Text = "备份完成！"
                ProgressBar1.Value = 100

                Label2.Text = "备份文件路径："
                ProgressBar1.Visible = False
                Me.Close()
            Else
                MsgBox("备份失败，请检查源数据库是否存在、角色权限是否足够或SQL SERVER服务是否被打开" & vbCr & "信息：" & Err.Description)

                Label2.Text = "备份文件路径："
                ProgressBar1.Visible = False
            End If
        Catch ex As Exception
            MsgBox("备份失败，请检查源数据库是否存在、角色权限是否足够或SQL SERVER服务是否被打开" & vbCr & "信息：" & Err.Description)

            Label2.Text = "备份文件路径："
            ProgressBar1.Visible = False
        End Try
    End Sub
    Public Property DbName() As String
        Get
            Return LabDbName.Text
        End Get
        Set(ByVal Value As String)
            LabDbName.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Chooses the backup route when butBak is clicked: True uses fbackup, and False (the default)
    ''' uses the SMO-based BACKUP method.
    ''' </summary>
    Public WriteOnly Property wh As Boolean
        Set(ByVal value As Boolean)
            m_bwh = value
        End Set
    End Property
    Private m_bwh As Boolean
    Private tPath As String
    Public sEnd As String
    Private Sub FormBack_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tPath = PubMod.GetPath
        ' With no stored path, the form defaults to mireMexBk.bak in the application's startup
        ' folder.
        If tPath = "" Then tPath = Application.StartupPath & "\mireMexBk.bak"
        txtPath.Text = tPath
        ProgressBar1.Value = 0
    End Sub

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    Private Sub butBak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBak.Click
        If System.Windows.Forms.MessageBox.Show("是否开始备份数据库'" & LabDbName.Text & "'到文件" & vbCrLf & txtPath.Text & "?", "提示:请保证你的操作是否正确,有没选择错误?否则后果自负!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub

        Dim bakFile As FileInfo
        bakFile = New FileInfo(txtPath.Text)
        If bakFile.Exists Then
            If System.Windows.Forms.MessageBox.Show("已存在文件：" & txtPath.Text & vbCrLf & "是否确定覆盖它？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End If
        butBak.Enabled = False
        Label2.Text = "备份数据中..."
        ProgressBar1.Visible = True
        ' Repaints the label and progress bar before the backup call, which runs on the UI thread
        ' and blocks until it finishes.
        Me.Refresh()
        If m_bwh = True Then
            fbackup(LabDbName.Text, txtPath.Text)
        Else
            BACKUP(LabDbName.Text, txtPath.Text)
        End If
        ' Re-enabled after either route returns, including after a failure handled inside it.
        butBak.Enabled = True
    End Sub

    Private Sub PicGetPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicGetPath.Click
        If OfDiog.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPath.Text = OfDiog.FileName
            PubMod.SetPath(txtPath.Text)
        End If
    End Sub

    ''' <summary>
    ''' One Backup object is kept for the form's lifetime so that its events reach the handlers
    ''' below, and BACKUP resets its devices on each call.
    ''' </summary>
    Private WithEvents MyBackup As New Backup
    Private Sub MyBackup_Complete(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Common.ServerMessageEventArgs) Handles MyBackup.Complete
        sEnd = "备份数据完成！" & vbCrLf & e.Error.Message
        Label2.Text = "备份完成！"
        ProgressBar1.Value = 100

        Label2.Text = "备份文件路径："
        ProgressBar1.Visible = False
        Me.Close()
    End Sub

    Private Sub MyBackup_PercentComplete(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs) Handles MyBackup.PercentComplete
        ' Notifications arrive every 10 percent, as set in BACKUP. When 100 arrives while the bar
        ' still reads below 100 (for example 90), the bar is hidden before its value is set.
        If e.Percent = 100 And ProgressBar1.Value < 100 Then
            Label2.Text = "备份完成！"
            Label2.Text = "备份文件路径："
            ProgressBar1.Visible = False
        End If
        ProgressBar1.Value = e.Percent
    End Sub

    Public Sub BACKUP(ByVal DATABASENAME As String, ByVal backfilename As String)
        '----------------------MSSQL备份数据库------------------------------------------
        Dim myServer As Server = Nothing
        Dim bkDI As BackupDeviceItem
        Try
            myServer = New Server("localhost")
            ' ConnectTimeout is in seconds, so the connection attempt may wait up to 500 seconds.
            myServer.ConnectionContext.ConnectTimeout = 500
            myServer.ConnectionContext.Connect()
            '--------------------------显示进度条---------------------------------------
            ProgressBar1.Value = 0
            '-----------------------执行备份数据库的过程--------------------------------
            '定义MyBackup对象的属性
            MyBackup.Action = BackupActionType.Database
            MyBackup.BackupSetName = DATABASENAME & "Backup"
            MyBackup.Database = DATABASENAME
            ' Initialize True overwrites any backup sets already in the target file, which matches
            ' the overwrite prompt in butBak_Click.
            MyBackup.Initialize = True
            MyBackup.Checksum = True
            MyBackup.ContinueAfterError = True
            MyBackup.Incremental = False
            MyBackup.LogTruncation = BackupTruncateLogType.Truncate
            MyBackup.PercentCompleteNotification = 10
            '创建备份设备对象，用于定义备份的目的
            bkDI = New BackupDeviceItem("", DeviceType.File)
            bkDI.Name = backfilename '指定备份的路径
            ' Clearing first stops a path from an earlier call on the shared MyBackup from also
            ' being written to.
            MyBackup.Devices.Clear() '清空所有目标备份的路径
            MyBackup.Devices.Add(bkDI) '添加新的备份路径
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor '把鼠标附上一个沙漏的符号，表示系统正忙，不能使用
            ' Runs synchronously. PercentComplete and Complete fire during this call, and Complete
            ' closes the form.
            MyBackup.SqlBackup(myServer) '执行数据库的备份
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default '鼠标符号改回箭头
        Catch ex As Exception
            MsgBox("备份失败，请检查源数据库是否存在、角色权限是否足够或SQL SERVER服务是否被打开" & vbCr & "信息：" & Err.Description)

            Label2.Text = "备份文件路径："
            ProgressBar1.Visible = False
        Finally
            ' Disconnects only when a connection is open, so a failure in the Server constructor
            ' or in Connect is not followed by a second error here.
            If myServer IsNot Nothing AndAlso myServer.ConnectionContext.IsOpen Then
                myServer.ConnectionContext.Disconnect()
            End If
        End Try
    End Sub
End Class
