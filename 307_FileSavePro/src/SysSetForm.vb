''' <summary>
''' Shows and saves where file bodies and attachments are stored: in the database, or in a folder on
''' a file server. FormLoad shows the connection's server and database names and reads the storage
''' mode and folder path from system parameters. When OK is pressed, SetSys writes the chosen values
''' back through sDbInfoS and then calls FormLoad again. The folder picker (PictureBox1) is shown
''' only in file-server mode.
''' </summary>
Public Class SysSetForm
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        '保存文件系统参数设置
        SetSys()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SysSetForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        FormLoad()
    End Sub

    Public Sub FormLoad()
        Me.ServerName.Text = Pub3HmisToZenteNia.cnQuatatix.DataSource
        Me.DbName.Text = Pub3HmisToZenteNia.cnQuatatix.Database
        '获取文件存储选择方式
        gSysP.SysPara = "FileSysSW"
        If gSysP.GetSysPara(cnQuatatix).ToUpper = "ON" Then
            Me.FileType.Text = "文件服务器" '文件系统方式
            Me.PictureBox1.Visible = True
        Else
            Me.FileType.Text = "数据库" '数据库方式
            Me.PictureBox1.Visible = False
        End If
        gSysP.SysPara = "FileSysDir"
        zdPath = gSysP.GetSysPara(cnQuatatix) '获取正文磁盘路径
        ' An empty stored path leaves the Filepath box unchanged, and a path that no longer exists
        ' is reported but not copied into the box.
        If zdPath = "" Then

        Else
            Dim CheckDir As New IO.DirectoryInfo(zdPath)
            If CheckDir.Exists Then
                Me.Filepath.Text = zdPath
            Else
                MessageBox.Show("正文存放路径" & zdPath & "不存在,请重新选择!", "提示")
            End If
        End If
    End Sub

    Public Sub SetSys()
        MessageBox.Show("文件正文附件存放方式一旦确定请尽量不要更改！", "提示")
        If Me.FileType.Text = "文件服务器" Then  '是否是文件系统
            sDbInfoS("FileSysSW", "ON")
        Else
            sDbInfoS("FileSysSW", "OFF")
        End If

        ' The folder path is saved in both modes; with folder storage an empty path keeps the stored one.
        If Me.Filepath.Text <> "" OrElse Me.FileType.Text <> "文件服务器" Then
            sDbInfoS("FileSysDir", Me.Filepath.Text) '设置文件存放路径
        End If

        ' Reloading rereads both parameters, so the form shows what was stored rather than what
        ' was typed.
        FormLoad()
    End Sub

    Public Sub sDbInfoS(ByVal InfoName As String, ByVal Value As String)
        ' Writes a single named parameter; SetSys calls this once for the mode and at most once
        ' for the path.
        Dim UpdateSys As New ClsMode.Cls_UpdateQuatatix_Sys

        UpdateSys.InfoName = InfoName
        UpdateSys.InfoValue = Value
        UpdateSys.RightCode = 4096
        UpdateSys.UpdateQuatatix_Sys(cnQuatatix)
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' The dialog opens at the application folder, not the current path, and cancelling leaves
        ' Filepath as it was.
        Foldlog.SelectedPath = Application.StartupPath
        If Foldlog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Me.Filepath.Text = Foldlog.SelectedPath
    End Sub

    Private Sub FileType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileType.TextChanged
        ' Keeps the picker's visibility matched to the mode during editing, using the same rule
        ' FormLoad applies.
        If Me.FileType.Text = "文件服务器" Then
            Me.PictureBox1.Visible = True
        Else
            Me.PictureBox1.Visible = False
        End If
    End Sub
End Class
