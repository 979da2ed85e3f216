Imports System.Web.Security
Imports SQLDMO
Imports ClsMode
''' <summary>
''' Keeps a SQL-DMO connection to the local server to list its user databases, then checks the
''' chosen database's user name, hashed password and admin rights before closing.
''' </summary>
Public Class LoginForm

    ''' <summary>
    ''' Set to True only after both the user check and the admin check pass, just before the form
    ''' closes. The caller can read it afterwards to tell a successful login from a cancel or
    ''' failure.
    ''' </summary>
    Friend isOk As Boolean

    ''' <summary>
    ''' Created lazily by StartConnect, used by FillDataList to enumerate databases, and
    ''' disconnected and released in FormClosed.
    ''' </summary>
    Private gsqlserver As SQLServer

    Private Sub FillDataList()
        ' Only non-system databases are listed. Selecting the first one gives comDataBase.Text a
        ' default for butOK_Click; with no user databases nothing is selected.
        Me.comDataBase.Items.Clear()
        Dim db As Database
        For Each db In Me.gsqlserver.Databases
            If db.SystemObject = False Then
                Me.comDataBase.Items.Add(db.Name)
            End If
        Next
        If Me.comDataBase.Items.Count > 0 Then
            Me.comDataBase.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Reuses an existing server object, connects with Windows integrated security and a 15-second
    ''' login timeout, and on any failure shows the error and returns False.
    ''' </summary>
    Private Function StartConnect() As Boolean
        Try
            If Me.gsqlserver Is Nothing Then
                Me.gsqlserver = New SQLServer
            End If

            Me.gsqlserver.LoginTimeout = 15
            Me.gsqlserver.LoginSecure = True

            Me.gsqlserver.Connect(Me.LabServerName.Text)
            Me.FillDataList()
            Return True
        Catch ex As Exception
            MessageBox.Show("连接失败：" & Err.Description, "错误")
        End Try
        Return False
    End Function

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Dim Login As New Cls_IsUserName, IsSysAdmin As New Cls_IsSysAdmin, Connect3Hmis As New Cls_ConnectDb
        Connect3Hmis.ServerName = Me.LabServerName.Text
        Connect3Hmis.DatabaseName = Me.comDataBase.Text
        Try
            cnQuatatix = Connect3Hmis.Connect()
            If cnQuatatix Is Nothing Then
                MsgBox("3hmis数据库连接有错")
                Exit Sub
            End If
            ' The same MD5 hash of the typed password is used for both the user check and the
            ' admin check.
            Dim strPassword As String = FormsAuthentication.HashPasswordForStoringInConfigFile(Me.txtUserPsw.Text, "MD5")

            Login.UserName = Me.txtUserName.Text
            Login.Password = strPassword
            IsSysAdmin.OperationUid = Login.IsUserName(cnQuatatix)
            ' A returned user id of zero or less means the login is rejected, so the shared
            ' connection is closed and cleared.
            If IsSysAdmin.OperationUid <= 0 Then
                MsgBox("3hmis登陆的用户名或密码不正确!")
                cnQuatatix.Close()
                cnQuatatix.Dispose()
                cnQuatatix = Nothing
                Exit Sub
            End If
            IsSysAdmin.Password = strPassword
            ' A result of 0 means the user is not a system administrator.
            If IsSysAdmin.IsSysAdmin(cnQuatatix) = 0 Then
                MsgBox("不是系统管理员或系统管理员密码有错,没权限转数据!")
                cnQuatatix.Close()
                cnQuatatix.Dispose()
                cnQuatatix = Nothing
                Exit Sub
            End If

            isOk = True
            Me.Close()
        Catch ex As Exception
            If cnQuatatix IsNot Nothing Then
                cnQuatatix.Close()
                cnQuatatix.Dispose()
            End If
            MsgBox(Err.Description & "; 3hmis据库库登陆有错,请检查输入或连接设定！", vbCritical, "Error!")
        End Try
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        If cnQuatatix IsNot Nothing Then
            cnQuatatix.Close()
            cnQuatatix.Dispose()
        End If
        Me.Close()
    End Sub

    Private Sub LoginForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.PictureBox1.SendToBack()
        Me.LabServerName.Text = System.Windows.Forms.SystemInformation.ComputerName
        ' butOK stays disabled unless the server connection and the database list both succeeded.
        If Me.StartConnect() Then Me.butOK.Enabled = True
    End Sub

    Private Sub LoginForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.gsqlserver IsNot Nothing Then
            Try
                ' Disconnect errors are ignored so that closing always finishes and the reference
                ' is released.
                Me.gsqlserver.DisConnect()
            Catch ex As Exception
            End Try
            Me.gsqlserver = Nothing
        End If
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
