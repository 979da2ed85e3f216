' Restores a SQL Server database from a backup file picked on this form, by one of two routes
' chosen by the wh flag before the button is clicked. One route sends a parameterized RESTORE
' statement over the shared connection cunn; the other runs an SMO Restore whose Complete and
' PercentComplete events drive the progress bar and label. The backup path comes from
' PubMod.GetPath on load and is saved back through PubMod.SetPath when the user picks a file. On
' success either route sets sEnd and closes the form.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Public Class FormRstore

    Dim m_bwh As Boolean
    Public Sub frestore(ByVal dataName As String, ByVal diskPath As String)
        ' The database name and file path go in as parameters, not text joined into the SQL; cunn
        ' must already be open for ExecuteNonQuery to run.
        Dim cmd As New SqlCommand("restore database @dataName from disk=@diskPath", cunn)
        cmd.Parameters.AddWithValue("@dataName", dataName)
        cmd.Parameters.AddWithValue("@diskPath", diskPath)
        Try
            Dim i = cmd.ExecuteNonQuery()
            ' The integer result is read as a Boolean, so any nonzero count, including -1, takes
            ' the success branch.
            If i Then
                sEnd = "恢复数据完成！"
                Label2.Text = "恢复完成！"
                ProgressBar1.Value = 100
                Label2.Text = "恢复文件路径："

                ProgressBar1.Visible = False
                Me.Close()
            Else
                MsgBox("恢复失败，请检查恢复数据库是否存在、角色权限是否足够或SQL SERVER服务是否被打开" + Chr(13) + "信息：" + Err.Description)
                Label2.Text = "进度"
                Label2.Text = "恢复文件路径："
                ProgressBar1.Visible = False
            End If

        Catch ex As Exception
            MsgBox("恢复失败，请检查恢复数据库是否存在、角色权限是否足够或SQL SERVER服务是否被打开" + Chr(13) + "信息：" + Err.Description)
            Label2.Text = "进度"
            Label2.Text = "恢复文件路径："
            ProgressBar1.Visible = False
        End Try


    End Sub

    Public Property DbName() As String
        Get
            Return Me.LabDbName.Text

        End Get

        Set(ByVal Value As String)
            Me.LabDbName.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Set by the caller before the user clicks restore: True selects frestore, False selects the
    ''' SMO route in RSTORE.
    ''' </summary>
    Public WriteOnly Property wh() As Boolean
        Set(ByVal Value As Boolean)
            m_bwh = Value
        End Set
    End Property
    Dim tPath As String
    Private Sub FormBack_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty stored path falls back to a default backup file in the application's startup
        ' folder.
        tPath = PubMod.GetPath()
        If (tPath = "") Then
            tPath = Application.StartupPath + "\mireMexBk.bak"
        End If
        txtPath.Text = tPath
        ProgressBar1.Value = 0

    End Sub

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    Private Sub PicGetPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicGetPath.Click
        If (OfDiog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtPath.Text = OfDiog.FileName()
            ' Saves the chosen path, so GetPath returns it the next time the form loads.
            PubMod.SetPath(txtPath.Text)
        End If
    End Sub

    Private Sub butBak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBak.Click
        Dim sh = MessageBox.Show("是否开始恢复数据库'" + LabDbName.Text + "'从文件" + Chr(13) + Chr(10) + txtPath.Text + "?", "提示:请保证你的操作是否正确,有没选择错误?否则后果自负!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If (sh = Windows.Forms.DialogResult.No) Then
            Exit Sub
        End If
        ' The file is checked before the button is disabled, so a missing file leaves the form
        ' ready for another try.
        Dim bakFile As New IO.FileInfo(txtPath.Text)
        If Not (bakFile.Exists) Then
            MessageBox.Show("不存在文件：" + txtPath.Text + Chr(13) + Chr(10) + "请重新选择备份文件路径！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        butBak.Enabled = False
        Me.Label2.Text = "恢复数据中..."
        Me.ProgressBar1.Visible = True
        ' Repaints now so the label and bar show before the restore blocks the UI thread.
        Me.Refresh()
        If (m_bwh) Then
            frestore(LabDbName.Text, txtPath.Text)
        Else
            RSTORE(LabDbName.Text, txtPath.Text)
        End If
        ' Re-enabled after either route returns, including after a failure.
        butBak.Enabled = True
    End Sub
    '#################################################################
    '恢复相关
    Private WithEvents MyRestore As Restore = New Restore
    ''' <summary>
    ''' Set only on success, by frestore or by the Complete handler.
    ''' </summary>
    Public sEnd As String

    Public Sub RSTORE(ByVal DATABASENAME As String, ByVal restfilename As String)
        Dim srv As New Microsoft.SqlServer.Management.Smo.Server
        Try
            ' The SMO connect timeout is measured in seconds, so this waits up to 500 seconds.
            srv.ConnectionContext.ConnectTimeout = 500
            srv.ConnectionContext.Connect()

            ProgressBar1.Value = 0

            MyRestore.Action = RestoreActionType.Database

            MyRestore.Database = DATABASENAME

            ' Raises PercentComplete in 10 percent steps, e.g. 10, 20, … 100.
            MyRestore.PercentCompleteNotification = 10

            Dim bdi As New BackupDeviceItem("", DeviceType.File)

            bdi.Name = restfilename

            ' MyRestore is a field reused on every call, so old devices are cleared first;
            ' otherwise a second run would also read the previous file.
            MyRestore.Devices.Clear()

            MyRestore.Devices.Add(bdi)

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Runs synchronously; the progress and completion events fire before this call
            ' returns.
            MyRestore.SqlRestore(srv)

            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            MsgBox("恢复失败，请检查恢复数据库是否存在、角色权限是否足够或SQL SERVER服务是否被打开" + Chr(13) + "信息：" + Err.Description)
            Label2.Text = "进度"
            Label2.Text = "恢复文件路径："
            ProgressBar1.Visible = False
        Finally
            If srv.ConnectionContext.IsOpen Then
                srv.ConnectionContext.Disconnect()
            End If
        End Try
    End Sub

    Private Sub MyRestore_Complete(ByVal sender As Object, ByVal e As ServerMessageEventArgs) Handles MyRestore.Complete

        ' Appends the server's completion message to the result text.
        sEnd = "数据恢复完成！" + Chr(13) + Chr(10) + e.Error.Message
        Label2.Text = "恢复完成！"
        ProgressBar1.Value = 100
        Label2.Text = "恢复文件路径："
        ProgressBar1.Visible = False
        Me.Close()
    End Sub

    Private Sub MyRestore_PercentComplete(ByVal sender As Object, ByVal e As PercentCompleteEventArgs) Handles MyRestore.PercentComplete
        ' At 100 the label says the restore finished only if the bar had not already reached 100.
        If (e.Percent = 100 And ProgressBar1.Value < 100) Then
            Label2.Text = "恢复完成！"
        End If
        ProgressBar1.Value = e.Percent
        If (e.Percent = 100) Then
            Label2.Text = "恢复文件路径："
            ProgressBar1.Visible = False
        End If
    End Sub

End Class
