Imports System.Data.SqlClient
Imports System.Reflection
Imports QuatatixDbTo
Imports QuatatixDbTo.ClsMod

''' <summary>
''' The upgrade-import tool driven through its own form, as a user would, against the running SQL
''' Server stand-in on this machine (test.sh starts it, with Xvfb and the Windows login the tool's
''' integrated-security connections need). Two databases are made for the run, the older first; the
''' older one holds a row that only it has.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class DbToTests
    Private Shared ReadOnly Run As String = Now.ToString("HHmmssfff")
    Private Shared ReadOnly OldDb As String = "dbto_old_" & Run
    Private Shared ReadOnly NewDb As String = "dbto_new_" & Run

    <OneTimeSetUp>
    Public Sub MakeDatabases()
        Sql("master", "create database " & OldDb)
        Threading.Thread.Sleep(50)
        Sql("master", "create database " & NewDb)
        Sql(OldDb, "insert into SysPara (SysPara, SysValue) values (@p0, @p1)", "DbToOld", "from the older database")
        Sql(NewDb, "insert into SysPara (SysPara, SysValue) values (@p0, @p1)", "DbToNew", "only in the newer database")
    End Sub

    <OneTimeTearDown>
    Public Sub DropDatabases()
        SqlConnection.ClearAllPools()
        Sql("master", "drop database " & OldDb)
        Sql("master", "drop database " & NewDb)
    End Sub

    ''' <summary>Runs SQL text on a database of this machine's server, through the tool's own connection; gives the first value.</summary>
    Private Shared Function Sql(ByVal db As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        Dim gcn As New Cls_ConnectDb With {.ServerName = SystemInformation.ComputerName, .DatabaseName = db}
        Dim cn As SqlConnection = gcn.Connect()
        Assert.IsNotNull(cn, "no connection to " & db)
        Using cn
            Dim cmd As New SqlCommand(text, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Setting(ByVal db As String, ByVal name As String) As Object
        Return Sql(db, "select SysValue from SysPara where SysPara = @p0", name)
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Opens the form, picks the receiving and exporting databases, types the administrator's
    ''' password and presses OK; answers Yes to its question and OK to its other messages, waits
    ''' for the background transfer when one starts, and gives the messages shown.
    ''' </summary>
    Private Shared Function Press(ByVal receiving As String, ByVal exporting As String, ByVal password As String) As List(Of String)
        Dim texts As New List(Of String)
        Dim boxField As FieldInfo = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                    If box.GetType() Is boxField.DeclaringType AndAlso box.Visible AndAlso box.Tag Is Nothing Then
                        box.Tag = "answered"
                        Dim text As String = CStr(boxField.GetValue(box))
                        texts.Add(text)
                        box.DialogResult = If(text.EndsWith("?"), DialogResult.Yes, DialogResult.OK)
                    End If
                Next
            End Sub
        Dim f As New FrmDbTo
        timer.Start()
        Try
            f.Show()
            Ctl(f, "comInputDB").Text = receiving
            Ctl(f, "comOutputDB").Text = exporting
            Ctl(f, "txtUserPsw").Text = password
            DirectCast(Ctl(f, "butOk"), Button).PerformClick()
            Dim until As Date = Now.AddSeconds(60)
            Do While Ctl(f, "Label4").Visible AndAlso Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Return texts
        Finally
            timer.Dispose()
            f.Close()
        End Try
    End Function

    <Test>
    Public Sub Form_ListsTheServersDatabases()
        Dim f As New FrmDbTo
        f.Show()
        Try
            Dim items As ComboBox.ObjectCollection = DirectCast(Ctl(f, "comInputDB"), ComboBox).Items
            Assert.That(items, Does.Contain(OldDb).And.Contain(NewDb))
            Assert.That(items, Has.None.EqualTo("master"))
            Assert.IsTrue(isHasDb(SystemInformation.ComputerName, NewDb.ToUpper()))
        Finally
            f.Close()
        End Try
    End Sub

    <Test>
    Public Sub OlderReceivingDatabase_IsRefused_AndKeepsItsData()
        Dim shown As List(Of String) = Press(OldDb, NewDb, "admin")
        Assert.AreEqual(2, shown.Count, String.Join(" | ", shown))
        StringAssert.Contains("版本旧", shown(1))
        Assert.AreEqual("from the older database", Setting(OldDb, "DbToOld"))
        Assert.IsNull(Setting(OldDb, "DbToNew"))

        shown = Press(OldDb, OldDb, "admin")
        StringAssert.Contains("不能相同", shown(1))
    End Sub

    <Test>
    Public Sub Transfer_CarriesTheOlderDatabasesRowsIntoTheNewer()
        Dim shown As List(Of String) = Press(NewDb, OldDb, "admin")
        Assert.AreEqual(2, shown.Count, String.Join(" | ", shown))
        StringAssert.Contains("数据转换完毕", shown(1))
        Assert.AreEqual("from the older database", Setting(NewDb, "DbToOld"))
        Assert.IsNull(Setting(NewDb, "DbToNew"), "the receiving database's own data is cleared")
        Assert.AreEqual("from the older database", Setting(OldDb, "DbToOld"), "the exporting database is left as it was")
    End Sub

    <Test>
    Public Sub Transfer_WithAWrongPassword_ReportsAnErrorAndChangesNothing()
        Sql(NewDb, "insert into SysPara (SysPara, SysValue) values (@p0, @p1)", "DbToKept", "kept")
        Dim shown As List(Of String) = Press(NewDb, OldDb, "wrong")
        Assert.AreEqual(2, shown.Count, String.Join(" | ", shown))
        StringAssert.Contains("出错", shown(1))
        Assert.AreEqual("kept", Setting(NewDb, "DbToKept"))
    End Sub
End Class
