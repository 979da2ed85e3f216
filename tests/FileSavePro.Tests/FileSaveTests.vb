Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports FileSavePro

''' <summary>
''' The document storage converter driven through its own forms, as a user would, against the running SQL
''' Server stand-in (test.sh starts it, with Xvfb and the Windows login that the tool's connections by the
''' computer's name need). The run makes its own database with a category, a file, its body and one
''' attachment, and a folder for the file server.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FileSaveTests
    Private Shared ReadOnly Run As String = Now.ToString("HHmmssfff")
    Private Shared ReadOnly Db As String = "filesave_" & Run
    Private Shared ReadOnly Store As String = Path.Combine(Path.GetTempPath(), "filesave_" & Run)
    Private Shared ReadOnly Body As Byte() = {0, 1, 2, 255, 13, 10, 66}
    Private Shared ReadOnly Attachment As Byte() = Text.Encoding.UTF8.GetBytes("附件 attachment")
    Private Shared FileID As Long
    Private ReadOnly Shown As New List(Of String)
    Private LoginPassword As String = "admin"

    <OneTimeSetUp>
    Public Sub MakeDatabase()
        Sql("master", "create database " & Db)
        Sql(Db, "insert into Catalog (PID, Subject, Suffix) values (NULL, 'Docs', '#Category')")
        Dim category As Object = Sql(Db, "select max(ID) from Catalog")
        Sql(Db, "insert into Catalog (PID, Subject, Suffix) values (@p0, 'Letter', '.txt')", category)
        FileID = CLng(Sql(Db, "select max(ID) from Catalog"))
        Sql(Db, "insert into Files (ID, ConTent) values (@p0, @p1)", FileID, Body)
        Sql(Db, "insert into Files_Ext (ID, Sequence, ConTent) values (@p0, 1, @p1)", FileID, Attachment)
        Directory.CreateDirectory(Store)
    End Sub

    <OneTimeTearDown>
    Public Sub DropDatabase()
        SqlConnection.ClearAllPools()
        Sql("master", "drop database " & Db)
        Directory.Delete(Store, True)
    End Sub

    ''' <summary>Runs SQL text on a database of the stand-in; gives the first value.</summary>
    Private Shared Function Sql(ByVal database As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using cn As New SqlConnection("Data Source=127.0.0.1,1433;User ID=sa;Password=sa;Initial Catalog=" & database)
            cn.Open()
            Dim cmd As New SqlCommand(text, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim v As Object = cmd.ExecuteScalar()
            Return If(v Is DBNull.Value, Nothing, v)
        End Using
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' While the tool runs: its login dialog gets this run's database, admin and LoginPassword; the storage
    ''' settings dialog gets file-server mode and the folder Store; a question is answered Yes (OK), a message
    ''' OK, and its text kept in Shown (the dialogs' buttons are pressed after the timer's tick, which a box shown
    ''' inside it would hold up).
    ''' </summary>
    Private Function Answering() As Timer
        Dim boxField As FieldInfo = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                    If Not f.Visible OrElse f.Tag IsNot Nothing Then Continue For
                    If f.GetType() Is boxField.DeclaringType Then
                        f.Tag = "answered"
                        Dim text As String = CStr(boxField.GetValue(f))
                        Shown.Add(text)
                        f.DialogResult = If(text.EndsWith("?"), DialogResult.Yes, DialogResult.OK)
                    ElseIf TypeOf f Is LoginForm Then
                        f.Tag = "answered"
                        DirectCast(Ctl(f, "comDataBase"), ComboBox).SelectedItem = Db
                        Ctl(f, "txtUserName").Text = "admin"
                        Ctl(f, "txtUserPsw").Text = LoginPassword
                        f.BeginInvoke(New Action(AddressOf DirectCast(Ctl(f, "butOK"), Button).PerformClick))
                    ElseIf TypeOf f Is SysSetForm Then
                        f.Tag = "answered"
                        Ctl(f, "FileType").Text = "文件服务器"
                        Ctl(f, "Filepath").Text = Store
                        f.BeginInvoke(New Action(AddressOf DirectCast(Ctl(f, "OK_Button"), Button).PerformClick))
                    End If
                Next
            End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Opens the main window (its login first) and runs the job on it.</summary>
    Private Sub WithMainWindow(ByVal job As Action(Of UpdateForm))
        Using timer As Timer = Answering()
            Dim main As New UpdateForm
            Try
                main.Show()
                job(main)
            Finally
                main.Close()
            End Try
        End Using
    End Sub

    Private Shared Function Log(ByVal main As UpdateForm) As String
        Return String.Join(vbLf, DirectCast(Ctl(main, "LstView"), ListBox).Items.Cast(Of Object)())
    End Function

    Private Shared Function Content(ByVal table As String, ByVal sequence As Integer) As Byte()
        Dim where As String = If(table = "Files", "", " and Sequence = " & sequence)
        Return DirectCast(Sql(Db, "select ConTent from " & table & " where ID = @p0" & where, FileID), Byte())
    End Function

    <Test>
    Public Sub Login_WithAWrongPassword_IsRefused()
        Dim login As New LoginForm
        Using timer As Timer = Answering()
            login.Tag = "by hand"
            login.Show()
            Try
                Assert.That(DirectCast(Ctl(login, "comDataBase"), ComboBox).Items, Does.Contain(Db).And.Not.Contain("master"))
                DirectCast(Ctl(login, "comDataBase"), ComboBox).SelectedItem = Db
                Ctl(login, "txtUserName").Text = "admin"
                Ctl(login, "txtUserPsw").Text = "wrong"
                DirectCast(Ctl(login, "butOK"), Button).PerformClick()
                Assert.That(Shown, Has.Some.Contains("用户名或密码不正确"))
                Assert.IsTrue(login.Visible, "the login stays open")
            Finally
                login.Close()
            End Try
        End Using
    End Sub

    <Test>
    Public Sub Settings_SetFileServerMode()
        Sql(Db, "delete from SysPara where SysPara in ('FileSysSW', 'FileSysDir')")
        WithMainWindow(
            Sub(main)
                Assert.IsFalse(Ctl(main, "butOk1").Enabled, "no folder set yet")
                DirectCast(Ctl(main, "MenuStrip1"), MenuStrip).Items.Cast(Of ToolStripItem)().SelectMany(Function(m) DirectCast(m, ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)()).First(Function(m) m.Name = "ToolStripMenuItem2").PerformClick()
                StringAssert.StartsWith("＊", Ctl(main, "Label5").Text)
                Assert.IsTrue(Ctl(main, "butOk1").Enabled)
            End Sub)
        Assert.AreEqual("ON", Sql(Db, "select SysValue from SysPara where SysPara = 'FileSysSW'"))
        Assert.AreEqual(Store, Sql(Db, "select SysValue from SysPara where SysPara = 'FileSysDir'"))
    End Sub

    <Test>
    Public Sub Documents_GoToTheFolder_AreCleared_AndComeBackUnchanged()
        Sql(Db, "delete from SysPara where SysPara in ('FileSysSW', 'FileSysDir')")
        Sql(Db, "insert into SysPara (SysPara, SysValue) values ('FileSysSW', 'ON'), ('FileSysDir', @p0)", Store)
        WithMainWindow(
            Sub(main)
                StringAssert.Contains("初始化3Hmis树视图成功", Log(main))
                DirectCast(Ctl(main, "butOk1"), Button).PerformClick()
                StringAssert.Contains("转换的正文和附件有 2条", Shown.Last())
                Dim files As String() = Directory.GetFiles(Store, "*", SearchOption.AllDirectories)
                Assert.AreEqual(2, files.Length, String.Join(" ", files))
                Assert.That(files.Select(Function(f) File.ReadAllBytes(f)), [Is].EquivalentTo({Body, Attachment}))

                DirectCast(Ctl(main, "butOk3"), Button).PerformClick()
                Assert.AreEqual("清除操作完成！", Shown.Last())
                Assert.IsNull(Content("Files", 0))
                Assert.IsNull(Content("Files_Ext", 1))

                DirectCast(Ctl(main, "butOk2"), Button).PerformClick()
                StringAssert.Contains("转换的正文和附件有 2条", Shown.Last())
                Assert.AreEqual(Body, Content("Files", 0))
                Assert.AreEqual(Attachment, Content("Files_Ext", 1))
                StringAssert.Contains("转数据执行中", Log(main))
            End Sub)
    End Sub
End Class
