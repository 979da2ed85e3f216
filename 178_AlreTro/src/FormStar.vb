' Main window of a SQL Server maintenance tool: it lists the databases on the server behind the
' shared connection PubMod.cunn and lets the user back up, restore, attach, detach or install a
' database, and check a hardware lock through a database. Each toolbar button, menu item and form
' button calls one helper per task, so each task behaves the same from every entry point. The name
' selected in ListDbase is the input for every database-specific action. Backup, restore and
' attach run as default-instance dialogs; the parent reads the public sEnd text after each dialog
' and then clears it.
Imports System.Data.SqlClient
Imports System.Text

Public Class FormStar
    ''' <summary>
    ''' 表示是否安装过3Hmis
    ''' </summary>
    Dim haInst As Boolean
    
    Private Sub FormStar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The rest of the form depends on PubMod.starRun succeeding; it is what PubMod.cunn is
        ' used after.
        If PubMod.starRun() = False Then
            Me.Close()
        End If
        ''获取sql版本信息，根据以获得的版本信息调明文件夹
        Me.txtSqlInfo.Text = New SqlCommand("Select  @@VERSION", PubMod.cunn).ExecuteScalar.ToString.Trim
        ' The spaces around the year match it only as a separate word, so a banner like "Microsoft
        ' SQL Server 2008 (SP1) ..." gives a positive index and sets wh on both the backup and
        ' restore forms before they are first shown.
        If txtSqlInfo.Text.IndexOf(" 2008 ") > 0 Then
            FormBack.wh = True
            FormRstore.wh = True
        End If
        showDBList()
    End Sub

    ''' <summary>
    ''' 显示当前服务器上的数据库列表
    ''' </summary>
    Sub showDBList()
        ' Binding DefaultView with ValueMember "name" makes ListDbase.Text the database name that
        ' every later action reads; rows whose sid equals 0x01 are left out by the query.
        Dim dbList As SqlDataAdapter
        dbList = New SqlDataAdapter("select name from sysdatabases where sid <> 0x01", PubMod.cunn)
        Dim tb_dbList As New DataTable
        dbList.Fill(tb_dbList)
        Me.ListDbase.DataSource = tb_dbList.DefaultView
        Me.ListDbase.ValueMember = "name"
        Me.ListDbase.Focus()
    End Sub

    '退出
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Other actions use PubMod.cunn, so it is disposed only here on exit; the check avoids a
        ' NullReferenceException when no connection exists.
        If PubMod.cunn IsNot Nothing Then PubMod.cunn.Dispose()
        Me.Close()
    End Sub
    '备份数据库
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.FormBackSub()
    End Sub
    '恢复数据库
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.FormRstoreSub()
    End Sub

    '分离数据库
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.FormFenLiSub()
    End Sub

    '附加数据库
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.FormFujiaSub()
    End Sub

    '安装数据库
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        FormTHInst.ShowDialog()
    End Sub

    '检测加密锁
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.CheckKey()
    End Sub

    Sub CheckKey()
        Dim appStartPath As String  '启动路径
        '获取启动路径
        appStartPath = Application.StartupPath
        Dim retRcokey As DataTable
        '使用开发包-读取信息
        Dim passRcokey As ClsMod.Cls_GetSS
        Dim cuConn As SqlClient.SqlConnection

        ' A separate connection, using Windows authentication against the local server, is opened
        ' to the selected database, so the lock check runs inside that database rather than on
        ' PubMod.cunn.
        cuConn = New SqlClient.SqlConnection("workstation id=localhost;packet size=4096;integrated security=SSPI;data source=localhost;persist security info=False;initial catalog=" & Me.ListDbase.Text)
        Try
            cuConn.Open()
        Catch ex As Exception
            MessageBox.Show("连接数据库'" & Me.ListDbase.Text & "'错误！Err:" & Err.Description)
            Exit Sub
        End Try

        Dim xp_rockey4ND As System.IO.FileInfo   '读取xp_rockey4ND.dll
        ' The DLL must sit in the startup folder because that same folder is passed as Path to the
        ' procedure-copy step below.
        xp_rockey4ND = New System.IO.FileInfo(Application.StartupPath & "\xp_rockey4ND.dll")
        If xp_rockey4ND.Exists = False Then
            MessageBox.Show("安装源目源找不到 xp_rockey4ND.dll 文件,请确定安装包是否完整!")
            Exit Sub
        End If
        passRcokey = New ClsMod.Cls_GetSS
        passRcokey.OperationUid = 10001  '操作人员id
        passRcokey.Password = ""    '永远为空
        ' If GetSS returns Nothing, the helper copies the extended procedure into the database and
        ' then reads the lock once more; that second read runs whatever count QuatatixRockey
        ' returns.
        retRcokey = passRcokey.GetSS(cuConn)
        If retRcokey Is Nothing Then
            Dim sloarockey As New ClsMod.Cls_QuatatixRockey  '复制扩展过程
            sloarockey.Path = appStartPath
            If sloarockey.QuatatixRockey(cuConn) > 0 Then
            End If
            retRcokey = passRcokey.GetSS(cuConn)    '在复制扩展过程以后再读取密码
        End If
        Dim rtMsg As New StringBuilder
        Dim tt As New StringBuilder
        ' A result of Nothing after the retry becomes a "not detected" message; otherwise only row
        ' 0 of the returned table is read.
        If retRcokey Is Nothing Then
            tt.Append("提示")
            If Me.haInst = True Then
                rtMsg.Append("未检测到密码锁,数据库已安装,使用时必须在数据库服务器的USB口插入3Hmis密码锁...")
            Else
                rtMsg.Append("未检测到密码锁...")
            End If
        Else
            '将加密锁信息中的客户信息复制到tt中
            If IsDBNull(retRcokey.Rows(0).Item("QUATATIX04")) = False Then tt.Append(retRcokey.Rows(0).Item("QUATATIX04"))
            If IsDBNull(retRcokey.Rows(0).Item("QUATATIX05")) = False Then tt.Append("-" & retRcokey.Rows(0).Item("QUATATIX05"))
            If Me.haInst = True Then rtMsg.Append("数据库安装完成!" & vbCrLf)
            ' QUATATIX02 is appended without a DBNull check, and QUATATIX06 follows on the same
            ' line only when present.
            rtMsg.Append("系列号：" & vbCrLf & " " & retRcokey.Rows(0).Item("QUATATIX02"))
            If IsDBNull(retRcokey.Rows(0).Item("QUATATIX06")) = False Then rtMsg.Append(" " & retRcokey.Rows(0).Item("QUATATIX06"))
        End If
        MessageBox.Show(rtMsg.ToString, tt.ToString)

        cuConn.Close()
    End Sub
    '备份数据库
    Sub FormBackSub()
        ' DbName must be set before ShowDialog because the default instance reads it while it is
        ' shown.
        FormBack.DbName = Me.ListDbase.Text
        FormBack.ShowDialog()
        ' sEnd holds the dialog's result message; clearing it keeps the same reused instance from
        ' repeating an old message the next time it closes.
        If FormBack.sEnd <> "" Then
            MessageBox.Show(FormBack.sEnd, "提示")
            FormBack.sEnd = ""
        End If
    End Sub
    '恢复数据库
    Sub FormRstoreSub()
        FormRstore.DbName = Me.ListDbase.Text
        FormRstore.ShowDialog()
        If FormRstore.sEnd <> "" Then
            MessageBox.Show(FormRstore.sEnd, "提示")
            FormRstore.sEnd = ""
        End If
    End Sub

    '附加数据库
    Sub FormFujiaSub()
        ' Unlike backup and restore, attach takes no database name from the list.
        FormFujia.ShowDialog()
        If FormFujia.sEnd <> "" Then
            MessageBox.Show(FormFujia.sEnd, "提示")
            FormFujia.sEnd = ""
        End If
    End Sub

    '分离数据库
    Sub FormFenLiSub()
        Try
            ' Declining the prompt leaves everything unchanged; detaching a database takes it off
            ' the server that PubMod.cunn points to.
            If MessageBox.Show("是否将数据库'" & Me.ListDbase.Text & "'分离出当前Sqlserver服务", "提示", MessageBoxButtons.YesNo) = DialogResult.No Then
                Exit Sub
            End If
            Dim cmd As SqlCommand = New SqlCommand("sp_detach_db", PubMod.cunn)
            cmd.CommandType = CommandType.StoredProcedure
            ' The name is sent as a parameter to sp_detach_db rather than joined into SQL text.
            cmd.Parameters.Add("@dbname", SqlDbType.VarChar).Value = Me.ListDbase.Text
            cmd.ExecuteNonQuery()
            ' The list is refreshed so the detached database no longer appears as a choice.
            showDBList()
            MessageBox.Show("分离完成", "提示")
        Catch eo As Exception

            ' Any failure, such as the database being in use, is shown in full through the
            ' exception's ToString.
            MessageBox.Show(eo.ToString)
        End Try
    End Sub
    '隐藏和显示sqlserver 版本号的label
    Private Sub LabShowInfo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabShowInfo.DoubleClick
        ' The box is moved to a fixed left edge each time so it shows in the same place whenever
        ' the label toggles it on.
        Me.GroupBox2.Left = 12
        Me.GroupBox2.Visible = Not Me.GroupBox2.Visible
    End Sub
    Private Sub txtSqlInfo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSqlInfo.DoubleClick
        Me.GroupBox2.Visible = False
    End Sub
    '检测加密锁
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Me.CheckKey()
    End Sub

    '关闭
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Me.Close()
    End Sub
    ' The dialogs shown from here are kept for the session (ShowDialog leaves them undisposed): they are disposed
    ' with this window, as Mono's finalizer can't dispose a form that owns another or has an owner.
    Private Sub FormStar_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Setting a My.Forms default instance to Nothing disposes it; any later access would
        ' create a new instance.
        My.Forms.FormBack = Nothing
        My.Forms.FormRstore = Nothing
        My.Forms.FormFujia = Nothing
        My.Forms.FormTHInst = Nothing
    End Sub
    '备份数据库
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ' Menu and toolbar items call the same helpers as the form buttons, so a change to a
        ' helper applies to every entry point.
        Me.FormBackSub()
    End Sub

    '恢复数据库
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Me.FormRstoreSub()
    End Sub

    '加载数据库
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Me.FormFujiaSub()
    End Sub

    '分离数据库
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Me.FormFenLiSub()
    End Sub

    '分离数据库
    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Me.FormFenLiSub()
    End Sub
    '安装数据库
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' FormTHInst is opened with no setup beforehand and its result is not read afterward,
        ' unlike the other dialogs.
        FormTHInst.ShowDialog()
    End Sub

    '安装数据库
    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        FormTHInst.ShowDialog()
    End Sub

    '备份数据库
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.FormBackSub()
    End Sub

    '恢复数据库
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Me.FormRstoreSub()
    End Sub

    '加载数据库
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Me.FormFujiaSub()
    End Sub

End Class
