Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports ClsMod
Public Class FrmDbTo
    ''' <summary>
    ''' Shared connection: IsCheckOld leaves it pointing at the receiving database, and butOk_Click
    ''' closes and reopens it there before handing it to the worker.
    ''' </summary>
    Private cnn As SqlClient.SqlConnection
    ''' <summary>
    ''' A single connection helper is reused, so ServerName, DatabaseName and User_uid are set again
    ''' before every Connect call.
    ''' </summary>
    Dim gcn As New Cls_ConnectDb

#Region "基本操作"
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmDbTo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LabSV.Text = SystemInformation.ComputerName
        ' Both lists come from GetServerS for the local machine name, and the first entry is
        ' preselected only when the list is not empty.
        comInputDB.Items.AddRange(GetServerS(LabSV.Text, True))
        If comInputDB.Items.Count > 0 Then comInputDB.SelectedIndex = 0
        comOutputDB.Items.AddRange(GetServerS(LabSV.Text, True))
        If comOutputDB.Items.Count > 0 Then comOutputDB.SelectedIndex = 0
    End Sub
#End Region

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        Dim MyPsw As String
        If MessageBox.Show("是否确定开始升级数据库?", "提示", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        '如果选择的接受数据库与导出数据库相同,返回
        If comInputDB.Text = comOutputDB.Text Then
            MessageBox.Show("数据库名不能相同!", "提示")
            Exit Sub
        End If
        If IsCheckOld() Then
            MessageBox.Show("所选择的接收数据库比导出数据库版本旧,本工具只支持将旧版数据库信息转入新版数据库中,请重新选择!", "提示")
            Exit Sub
        End If
        ' The password is hashed to MD5 here, and only the hash reaches the background worker.
        MyPsw = FormsAuthentication.HashPasswordForStoringInConfigFile(txtUserPsw.Text, "MD5")
        If cnn IsNot Nothing Then cnn.Close()
        With gcn
            .ServerName = LabSV.Text
            .DatabaseName = comInputDB.Text
            .User_uid = "sa"
        End With
        ' A Nothing return means the connection failed, and the upgrade stops before any controls
        ' are locked.
        cnn = gcn.Connect(Nothing)
        If cnn Is Nothing Then
            MessageBox.Show("连接未成功,请检查输入信息是否正确!", "提示")
            Exit Sub
        End If

        ' Inputs stay disabled while the worker runs, so the choices cannot change mid-transfer.
        ' RunWorkerCompleted re-enables them.
        txtUserPsw.Enabled = False
        comInputDB.Enabled = False
        comOutputDB.Enabled = False
        butCancel.Enabled = False
        PictureBox1.Visible = True
        Label4.Visible = True
        butOk.Enabled = False
        ' DoWork reads this array by index: 0 is the exporting database name, 1 is the hashed
        ' password and 2 is the open connection.
        BackgroundWorker1.RunWorkerAsync(New Object() {comOutputDB.Text, MyPsw, cnn})
        BackgroundWorker1.WorkerReportsProgress = True
    End Sub
#Region "判断数据库版本是否旧"
    ''' <summary>
    ''' Both queries append to one table, so row 0 holds the exporting database's newest procedure
    ''' date and row 1 holds the receiving one's. The function returns True only when the exporting
    ''' date is later; in every other path it returns the Boolean default False.
    ''' </summary>
    Function IsCheckOld() As Boolean
        With gcn
            .ServerName = LabSV.Text
            .User_uid = "sa"
            .DatabaseName = comOutputDB.Text
        End With
        cnn = gcn.Connect(Nothing)

        Dim da As SqlDataAdapter
        Dim strSql As String
        Dim Dt As New DataTable
        ' Sysobjects type 'P' rows are stored procedures, and TOP 1 with descending crdate keeps
        ' only the newest.
        strSql = "select top 1 crdate from sysobjects where  type='P' order by crdate desc"
        da = New SqlDataAdapter(strSql, cnn)
        da.Fill(Dt)

        If cnn IsNot Nothing Then cnn.Close()
        gcn.DatabaseName = comInputDB.Text
        cnn = gcn.Connect(Nothing)
        da = New SqlDataAdapter(strSql, cnn)
        da.Fill(Dt)

        ' If either database has no procedures, fewer than two rows exist and the check passes.
        If Dt.Rows.Count = 2 Then
            If Date.Compare(Dt.Rows(0)(0), Dt.Rows(1)(0)) = 1 Then
                Return True
            End If
        End If
    End Function
#End Region

#Region "后台操作"
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim addSys As New Cls_AddQuatatix_Sys
        With addSys
            .InfoName = e.Argument(0)
            .OperationUid = 10001
            .Password = e.Argument(1)
            .InfoValue = "mireMex3From3Hmis22"
            e.Result = .AddQuatatix_Sys(e.Argument(2))
        End With
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        PictureBox1.Visible = False
        Label4.Visible = False
        txtUserPsw.Enabled = True
        comInputDB.Enabled = True
        comOutputDB.Enabled = True
        butCancel.Enabled = True

        ' A result of 0 counts as failure and re-enables butOk for a retry. Any other value leaves
        ' it disabled.
        If e.Result = 0 Then
            MessageBox.Show("系统提示出错信息,请检查数据是否导入完整,可查看错误日志!", "提示")
            butOk.Enabled = True
        Else
            MessageBox.Show("数据转换完毕,请检查数据是否导入完整!", "提示")
        End If

    End Sub

#End Region

End Class
