' Installs a database from template files. The form collects a database name, a target folder, and
' a login role name and password. It copies the template data file, the log file and a DLL from
' the application folder into the target folder, then attaches and configures the database.
' Attaching uses the shared master connection that starRun opens, so starRun must succeed before
' Button3 is clicked. The later steps use a second connection to the new database, which the
' Finally block disposes. When shown topmost from main, the form reports success and closes;
' otherwise it asks FormStar to refresh its database list.
Imports System.Data.SqlClient
Imports System.IO

Public Class FormTHInst

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim cunn2 As SqlConnection = Nothing
        Try
            ' All three fields are required, but the role password may be left empty.
            If txtDbName.Text = "" Or txtDbPath.Text = "" Or txtROleName.Text = "" Then
                MessageBox.Show("输入的设置信息不足,无法继续执行!")
                Exit Sub
            End If
            ' Comparing in upper case also rejects 'Sa', 'sA' and 'sa'.
            If txtROleName.Text.ToUpper = "SA" Then
                MessageBox.Show("数据库登录用户名不能为'sa',请另起一个名称!", "提示")
                Exit Sub
            End If
            Dim PathStar As String = Application.StartupPath
            Dim cls As ClsMod.Cls_AttachDatabase
            Dim dbLink As ClsMod.Cls_LinkDB
            Dim DbDataFileSource As String
            Dim DbLogFileSource As String
            Dim tempdbPath As String
            Dim tempLogPath As String
            Dim tempXpPath As String
            Dim tempXpFile As String
            Dim dbPath As String

            dbPath = txtDbPath.Text
            '创建数据库地址，不存在则创建
            Dim Pth As System.IO.DirectoryInfo
            ' DirectoryInfo.Create builds every missing folder in the path, so the copies below
            ' have a destination.
            Pth = New DirectoryInfo(dbPath)
            If Not Pth.Exists Then
                Pth.Create()
            End If
            Dim fil As FileInfo

            DbDataFileSource = PathStar + "\quatatix2009_data.mdf"
            DbLogFileSource = PathStar + "\quatatix2009_log.ldf"
            tempXpFile = PathStar + "\xp_rockey4ND.dll"
            ' Example: name QuatatixData2009 and folder C:\Data give C:\Data\QuatatixData2009_data.mdf.
            tempdbPath = dbPath + "\" + txtDbName.Text + "_data.mdf"
            tempLogPath = dbPath + "\" + txtDbName.Text + "_log.ldf"
            tempXpPath = dbPath + "\xp_rockey4ND.dll"

            '检查源文件是否存在
            fil = New FileInfo(DbDataFileSource)
            If Not fil.Exists Then
                MessageBox.Show("源数据库文件模板不存在,读取地址为:" + DbDataFileSource + vbCrLf + "请检查安装包完整性!", "提示")
                Exit Sub
            End If
            ' CopyTo without overwrite throws if a file of that name already exists. The outer
            ' Catch then shows the message and nothing is attached, but any copies already made
            ' stay on disk.
            fil.CopyTo(tempdbPath)
            fil = New FileInfo(DbLogFileSource)
            If Not fil.Exists Then
                MessageBox.Show("源数据库文件模板不存在,读取地址为:" + DbLogFileSource + vbCrLf + "请检查安装包完整性!", "提示")
                Exit Sub
            End If
            fil.CopyTo(tempLogPath)
            fil = New FileInfo(tempXpFile)
            If Not fil.Exists Then
                MessageBox.Show("安装目录找不到加密锁接口文件,读取地址为:" + tempXpFile + vbCrLf + "请检查安装包完整性!", "提示")
                Exit Sub
            End If
            Try
                ' Unlike the database files, an existing DLL at the target does not stop the
                ' install. Any copy error is ignored and the file already there is used.
                fil.CopyTo(tempXpPath, False)
            Catch ex As Exception
            End Try
            dbLink = New ClsMod.Cls_LinkDB()
            dbLink.DatabaseName = txtDbName.Text
            dbLink.DB_DataFile = tempdbPath
            dbLink.DB_LogFile = tempLogPath
            ' Uses the module-level master connection opened by starRun. A return of 0 is treated
            ' as failure.
            If dbLink.LinkDB(cunn) = 0 Then
                MessageBox.Show("master中存储过程sp_attach_db执行错误...请检查：" + vbCrLf + _
                       "1、确认数据库名是否存在或连接是否正常;" + vbCrLf + _
                       "2、确认是否05版数据库安装到2000等旧版数据库系统中。")
                Exit Sub
            End If

            ' Connects with Windows authentication to the local default instance, opening the
            ' newly attached database by name.
            cunn2 = New SqlConnection("workstation id=localhost;packet size=4096;integrated security=SSPI;" + _
                    "data source=localhost;persist security info=False;initial catalog=" + txtDbName.Text)
            Try
                cunn2.Open()
            Catch
                MessageBox.Show("连接数据库'" + txtDbName.Text + "'错误!" + vbCrLf + "Err:" + Err.Description)
                Exit Sub
            End Try
            If cunn2 Is Nothing = True Then
                MessageBox.Show("连接错误,请查看错误日志!", "提示")
                Exit Sub
            End If
            Dim fts As ClsMod.Cls_FullTextSearch
            fts = New ClsMod.Cls_FullTextSearch
            fts.OperationUid = 10001
            fts.Password = "<OPERATION_PASSWORD_HASH>"
            ' Runs before the role is created on the same connection. Its result is not checked.
            fts.FullTextSearch(cunn2)


            cls = New ClsMod.Cls_AttachDatabase()
            cls.DatabaseName = txtDbName.Text
            cls.QuatatixRole = txtROleName.Text
            cls.RolePassword = txtRolePassword.Text
            cls.RPath = tempXpPath
            ' A return of 0 is failure. The form closes here whichever way it was opened.
            If cls.AttachDatabase(cunn2) = 0 Then
                MessageBox.Show("存储过程AttachDatabase错误,加载未完成,请查看错误日志!")
                Me.Close()
                Exit Sub
            End If
            ' TopMost is set only by main when the command line contains THInst, so
            ' installer-launched runs end here instead of refreshing FormStar.
            If Me.TopMost = True Then
                MessageBox.Show("恭喜,3hmis数据库已安装到你的系统中！", "提示")
                Me.Close()
                Exit Sub
            End If
            FormStar.showDBList()

        Catch ex As Exception
            ' Err.Description carries the message of the caught exception, for example a failed
            ' copy to an existing file.
            MessageBox.Show(Err.Description)

        Finally
            ' Only cunn2 is released here. The shared master connection in PubMod stays open.
            If cunn2 IsNot Nothing Then cunn2.Dispose()
        End Try

    End Sub

    Private Sub FormTHInst_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' Cancelling the folder dialog leaves the typed path unchanged.
        If Fbdlog.ShowDialog() = DialogResult.OK Then
            txtDbPath.Text = Fbdlog.SelectedPath
        End If
    End Sub

End Class
