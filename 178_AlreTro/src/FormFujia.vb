' Lets the user pick a database's .mdf and .ldf files, attach that database through the shared
' connection cunn, and then run full-text setup on it. Choosing a data file fills in the paths and
' asks the server for the database name stored in the file; choosing a log file asks again. The
' confirm button checks the name, attaches the files, refreshes the database list on FormStar, and
' opens a separate connection to the new database for the full-text step. The public sEnd collects
' the outcome text before the form closes.
Imports System.Data
Imports System.IO
Imports System.Data.SqlClient
Imports ClsMod
Public Class FormFujia

    '执行完成后的文字提示
    Public sEnd As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds a dynamic DBCC CHECKPRIMARYFILE call with option 2 on the chosen .mdf and takes the
    ''' first value returned as the database name. REPLACE doubles any single quotes in the path,
    ''' because the path ends up inside a quoted string. Any error leaves the name box empty, and
    ''' the confirm button then refuses to attach.
    ''' </summary>
    Private Sub GetfjDbname()
        Try
            Dim SelText As String = "declare @Path nvarchar(255) declare @Name nvarchar(255) " & _
            "declare @fileName nvarchar(255) select @fileName = @mdfFile " & _
            "declare @command nvarchar(300) select @command = 'dbcc checkprimaryfile (N'''+ REPLACE(@fileName, '''', '''''') + ''' , 2)' " & _
            "create table #smoPrimaryFileProp(property sql_variant NULL, value sql_variant NULL) " & _
            "insert #smoPrimaryFileProp exec (@command) " & _
            "SELECT p.value AS [Value] FROM #smoPrimaryFileProp p drop table #smoPrimaryFileProp"
            Dim SqlAdp As New SqlDataAdapter(SelText, cunn) '建立数据适配器
            SqlAdp.SelectCommand.Parameters.AddWithValue("@mdfFile", txtMdf.Text)
            Dim SelDt As New DataTable()
            SqlAdp.Fill(SelDt)
            txtfjDbname.Text = SelDt.Rows(0).Item(0).ToString

        Catch ex As Exception
            txtfjDbname.Text = ""
        End Try
    End Sub

    Private Sub butfjok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butfjok.Click
        If txtfjDbname.Text.Trim = "" Then
            MessageBox.Show("附加数据库名称不完整！")
            Exit Sub
        End If
        ' A name already shown in FormStar's list stops the attach before the server is called.
        If FormStar.ListDbase.Items.IndexOf(txtfjDbname.Text) > -1 Then
            MessageBox.Show("系统中已存在此数据库！")
            Exit Sub
        End If
        Dim LD As Cls_LinkDB
        LD = New Cls_LinkDB
        LD.DatabaseName = txtfjDbname.Text
        LD.DB_DataFile = txtMdf.Text
        LD.DB_LogFile = txtLdf.Text
        ' LinkDB returning 0 is treated as a failed attach.
        If LD.LinkDB(cunn) = 0 Then
            MessageBox.Show("master中存储过程sp_attach_db执行错误..." & vbCrLf & Err.Description & vbCrLf & "请检查或是否是将05版数据库附加到2000版sql中的错误。")
            Exit Sub
        End If
        FormStar.showDBList()

        sEnd = "加载数据库'" & txtfjDbname.Text & "'成功！"

        '全文检索
        Dim csb As New SqlConnectionStringBuilder("workstation id=localhost;packet size=4096;integrated security=SSPI;data source=localhost;persist security info=False")
        csb.InitialCatalog = txtfjDbname.Text
        Dim cunn_down As New SqlConnection(csb.ConnectionString)
        Try
            cunn_down.Open()
            Dim FullTextSearch As Cls_FullTextSearch
            FullTextSearch = New Cls_FullTextSearch
            FullTextSearch.OperationUid = 10001 '作为服务器端
            FullTextSearch.Password = "<PASSWORD_HASH>"
            ' A return of 0 appends a failure note, but the attach still counts as done.
            If FullTextSearch.FullTextSearch(cunn_down) = 0 Then
                sEnd = sEnd & "但执行全文检索失败!"
            End If
        Catch ex As Exception
            sEnd = sEnd & "但执行全文检索数据库'" & txtfjDbname.Text & "'错误!" & vbCrLf & "Err:" & Err.Description
        Finally
            cunn_down.Dispose()
        End Try

        Me.Close()
    End Sub

    Private Sub butMdf_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMdf.Click
        oFdlog.Filter = "数据文件(mdf)|*.mdf"
        If oFdlog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtMdf.Text = oFdlog.FileName
            ' Guesses the log path from the text before the first underscore. For example,
            ' C:\d\Shop_Data.mdf gives C:\d\Shop_log.ldf. The name lookup and the confirm button
            ' are enabled only when that file exists.
            Dim str As String = oFdlog.FileName.Split("_"c)(0) & "_log.ldf"
            Dim fi As New FileInfo(str)
            If fi.Exists Then
                txtLdf.Text = str
                txtfjDbname.Enabled = True
                butfjok.Enabled = True
                Call GetfjDbname()
            End If
            butLdf.Enabled = True
        End If

    End Sub

    Private Sub butLdf_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLdf.Click
        oFdlog.Filter = "日志文件(ldf)|*.ldf"
        If oFdlog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtLdf.Text = oFdlog.FileName
            txtfjDbname.Enabled = True
            butfjok.Enabled = True
            Call GetfjDbname()
        End If
    End Sub

End Class
