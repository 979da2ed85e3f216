Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports AlreTro
Imports AlreTro.ClsMod

''' <summary>
''' The database maintenance tool driven through its start window (the program's default form
''' instances, as its Sub main shows them) against the SQL Server stand-in that test.sh starts (with
''' Xvfb and the Windows login of its integrated-security connections). Three databases are made for
''' the run, each with a row of its own; their names have no "_", at which the attach form cuts a
''' data file's path to find its log file.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AlreTroTests
    Private Shared ReadOnly Run As String = Now.ToString("HHmmssfff")
    Private Shared ReadOnly DbA As String = "alrea" & Run
    Private Shared ReadOnly DbB As String = "alreb" & Run
    Private Shared ReadOnly DbC As String = "alrec" & Run
    Private Shared ReadOnly BakFile As String = Path.Combine(Path.GetTempPath(), "alretro" & Run & ".bak")
    Private Star As FormStar
    Private savedPath As String

    ''' <summary>The program's default instance of a form (My.Forms).</summary>
    Private Shared Function DefaultForm(ByVal name As String) As Form
        Dim myProject As Type = GetType(FormStar).Assembly.GetType("AlreTro.My.MyProject")
        Dim forms As Object = myProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return DirectCast(forms.GetType().GetProperty(name).GetValue(forms), Form)
    End Function

    <OneTimeSetUp>
    Public Sub MakeDatabases()
        For Each db As String In {DbA, DbB, DbC}
            Sql("master", "create database " & db)
            Sql(db, "insert into SysPara (SysPara, SysValue) values (@p0, @p1)", "AlreTro", db)
        Next
        savedPath = PubMod.GetPath()
        Star = DirectCast(DefaultForm("FormStar"), FormStar)
        Star.Show()
    End Sub

    <OneTimeTearDown>
    Public Sub DropDatabases()
        Star.Close()
        PubMod.SetPath(savedPath)
        SqlConnection.ClearAllPools()
        For Each db As String In {DbA, DbB, DbC}
            Try
                Sql("master", "drop database " & db)
            Catch ex As SqlException
            End Try
        Next
        File.Delete(BakFile)
    End Sub

    ''' <summary>Runs SQL text on a database of the local server, as the tool connects; gives the first value.</summary>
    Private Shared Function Sql(ByVal db As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using cn As New SqlConnection("server=localhost;database=" & db & ";Integrated Security=true")
            cn.Open()
            Dim cmd As New SqlCommand(text, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Row(ByVal db As String) As Object
        Return Sql(db, "select SysValue from SysPara where SysPara = 'AlreTro'")
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    Private ReadOnly Property List As ListBox
        Get
            Return DirectCast(Ctl(Star, "ListDbase"), ListBox)
        End Get
    End Property

    Private Function Listed() As List(Of String)
        Return List.Items.Cast(Of DataRowView)().Select(Function(r) CStr(r("name"))).ToList()
    End Function

    ''' <summary>
    ''' Runs a job of the start window; a dialog it opens gets onDialog (later, on the message loop),
    ''' the file dialog fileDialog is given its FileName, and each message box Yes (its OK, Yes or go-ahead), its text
    ''' kept. Gives the texts shown.
    ''' </summary>
    Private Function Drive(ByVal job As Action, Optional ByVal onDialog As Action(Of Form) = Nothing, Optional ByVal fileDialog As FileDialog = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Dim boxField As FieldInfo = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                    If TypeOf f Is FormStar OrElse Not f.Visible OrElse Not seen.Add(f) Then Continue For
                    If f.GetType() Is boxField.DeclaringType Then
                        texts.Add(CStr(boxField.GetValue(f)))
                        f.DialogResult = DialogResult.Yes
                    ElseIf f.GetType().FullName.StartsWith("System.Windows.Forms.") Then
                        ' Mono's file dialog: the name typed into its box, then its Open button.
                        Dim names As FieldInfo = GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance)
                        DirectCast(names.GetValue(fileDialog), ComboBox).Text = fileDialog.FileName
                        GetType(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fileDialog, {Nothing, EventArgs.Empty})
                    ElseIf onDialog IsNot Nothing Then
                        f.BeginInvoke(Sub() onDialog(f))
                    End If
                Next
            End Sub
        timer.Start()
        Try
            job()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>Presses the dialog's OK button (butBak), then closes it when it stays open.</summary>
    Private Shared Sub PressAndClose(ByVal f As Form)
        DirectCast(Ctl(f, "butBak"), Button).PerformClick()
        f.Close()
    End Sub

    <Test>
    Public Sub Start_ListsTheServersDatabases()
        Assert.That(Listed(), Does.Contain(DbA).And.Contain(DbB))
        Assert.That(Listed(), Has.None.EqualTo("master"))
        StringAssert.StartsWith("Microsoft SQL Server", Ctl(Star, "txtSqlInfo").Text)
    End Sub

    <Test>
    Public Sub BackupThenRestoreUnderAnotherName_CarriesTheRows()
        PubMod.SetPath(BakFile)
        List.SelectedValue = DbA
        Dim shown As List(Of String) = Drive(AddressOf Star.FormBackSub, AddressOf PressAndClose)
        StringAssert.Contains("备份数据完成", shown.Last(), String.Join(" | ", shown))
        Assert.IsTrue(File.Exists(BakFile))

        List.SelectedValue = DbB
        shown = Drive(AddressOf Star.FormRstoreSub, AddressOf PressAndClose)
        StringAssert.Contains("数据恢复完成", shown.Last(), String.Join(" | ", shown))
        Assert.AreEqual(DbA, Row(DbB))
        Assert.AreEqual(DbA, Row(DbA))

        PubMod.SetPath(BakFile & ".missing")
        shown = Drive(AddressOf Star.FormRstoreSub, AddressOf PressAndClose)
        StringAssert.Contains("不存在文件", shown.Last())
    End Sub

    <Test>
    Public Sub DetachThenAttach_TheDatabaseComesBackWithItsRows()
        List.SelectedValue = DbC
        Dim shown As List(Of String) = Drive(AddressOf Star.FormFenLiSub)
        StringAssert.Contains("分离完成", shown.Last(), String.Join(" | ", shown))
        Assert.That(Listed(), Has.None.EqualTo(DbC))
        Dim mdf As String = Path.GetFullPath(Path.Combine(GetType(AlreTroTests).Assembly.Location, "../../../../../../data/test/sqlserver/" & DbC & "_data.mdf"))
        Assert.IsTrue(File.Exists(mdf), mdf)

        Dim fujia As Form = DefaultForm("FormFujia")
        Dim pick As FileDialog = DirectCast(fujia.GetType().GetProperty("oFdlog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fujia), FileDialog)
        pick.FileName = mdf
        shown = Drive(AddressOf Star.FormFujiaSub,
            Sub(f)
                f.GetType().GetMethod("butMdf_Click_1", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty})
                DirectCast(Ctl(f, "butfjok"), Button).PerformClick()
                f.Close()
            End Sub, pick)
        StringAssert.Contains("成功", shown.Last(), String.Join(" | ", shown))
        Assert.That(Listed(), Does.Contain(DbC))
        Assert.AreEqual(DbC, Row(DbC))
    End Sub

    <Test>
    Public Sub DongleCheck_Refuses()
        List.SelectedValue = DbA
        Dim shown As List(Of String) = Drive(AddressOf Star.CheckKey)
        ' Beside the test runner there is no xp_rockey4ND.dll (the dongle's interface of the setup package).
        StringAssert.Contains("xp_rockey4ND.dll", shown.Single())
        ' Past that file, the dongle's procedures find none: what CheckKey then shows as 未检测到密码锁.
        Using cn As New SqlConnection("server=localhost;database=" & DbA & ";Integrated Security=true")
            cn.Open()
            Dim ss As New Cls_GetSS With {.OperationUid = 10001, .Password = ""}
            Assert.IsNull(ss.GetSS(cn))
            Assert.AreEqual(0, New Cls_QuatatixRockey With {.Path = "."}.QuatatixRockey(cn))
            Assert.IsNull(ss.GetSS(cn))
        End Using
    End Sub

    <Test>
    Public Sub ClosingTheProgram_DisposesTheStartWindowAndTheDialogsItShowed()
        ' The program as its Sub main runs it, on a thread of its own (so with default forms of its own): 备份 opened and
        ' closed, then 文件 → 关闭. A form left undisposed with an owner ends the program in Mono's finalizer.
        Dim forms As New List(Of Form)
        Dim program As New Threading.Thread(
            Sub()
                Dim start As FormStar = DirectCast(DefaultForm("FormStar"), FormStar)
                AddHandler start.Shown, Sub() start.BeginInvoke(
                    Sub()
                        Drive(AddressOf start.FormBackSub, Sub(f)
                                                              forms.Add(f)
                                                              f.Close()
                                                          End Sub)
                        forms.Add(start)
                        DirectCast(start.GetType().GetProperty("ToolStripMenuItem4", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(start), ToolStripMenuItem).PerformClick()
                    End Sub)
                PubMod.main()
            End Sub)
        program.SetApartmentState(Threading.ApartmentState.STA)
        program.Start()
        program.Join()
        Assert.AreEqual({"FormBack", "FormStar"}, forms.Select(Function(f) f.Name).ToArray())
        Assert.That(forms, Has.All.Property("IsDisposed").True)
    End Sub

    <Test>
    Public Sub Install_RefusesTheSaLogin_AndAPackageWithoutItsTemplate()
        Dim inst As Form = DefaultForm("FormTHInst")
        Dim shown As List(Of String) = Drive(Sub() inst.ShowDialog(),
            Sub(f)
                Ctl(f, "txtDbName").Text = "alred" & Run
                Ctl(f, "txtDbPath").Text = Path.GetTempPath()
                Ctl(f, "txtROleName").Text = "Sa"
                DirectCast(Ctl(f, "Button3"), Button).PerformClick()
                Ctl(f, "txtROleName").Text = "alreuser"
                DirectCast(Ctl(f, "Button3"), Button).PerformClick()
                f.Close()
            End Sub)
        Assert.AreEqual(2, shown.Count, String.Join(" | ", shown))
        StringAssert.Contains("不能为'sa'", shown(0))
        StringAssert.Contains("源数据库文件模板不存在", shown(1))
        Assert.That(Listed(), Has.None.EqualTo("alred" & Run))
    End Sub
End Class
