Imports System.Data.SqlClient
Imports System.Reflection
Imports _garteRix

''' <summary>
''' The hand-over tool driven through its own form against the running SQL Server stand-in (test.sh
''' starts it, with Xvfb and the Windows login of the trees' connections). Two databases are made for
''' the run: the source holds an organisation with a category, and in it an entry with an extra field
''' and a document; the receiving one an organisation to copy into.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class UpdataFormTests
    Private Shared ReadOnly Run As String = Now.ToString("HHmmssfff")
    Private Shared ReadOnly SrcDb As String = "gr_src_" & Run
    Private Shared ReadOnly DstDb As String = "gr_dst_" & Run
    Private Shared ReadOnly Document As Byte() = System.Text.Encoding.UTF8.GetBytes("合同正文")

    <OneTimeSetUp>
    Public Sub MakeDatabases()
        Sql("master", "create database " & SrcDb)
        Sql("master", "create database " & DstDb)
        Dim org As Object = Add(SrcDb, DBNull.Value, "源单位", "#OrgCategory")
        Dim cat As Object = Add(SrcDb, org, "移交目录", "#Category")
        Dim entry As Object = Add(SrcDb, cat, "合同", ".txt")
        Sql(SrcDb, "insert into OtherField (CID, Sequence, Name, OfType, SubItems, Value) values (@p0, 0, '合同号', 1, '', 'HT-7')", entry)
        Sql(SrcDb, "insert into Files (ID, ConTent) values (@p0, @p1)", entry, Document)
        Add(DstDb, DBNull.Value, "接收单位", "#OrgCategory")
    End Sub

    <OneTimeTearDown>
    Public Sub DropDatabases()
        SqlConnection.ClearAllPools()
        Sql("master", "drop database " & SrcDb)
        Sql("master", "drop database " & DstDb)
    End Sub

    ''' <summary>Runs SQL text on a database of this machine's server; gives the first value.</summary>
    Private Shared Function Sql(ByVal db As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        Dim gcn As New ZaltaTro.ClTo_C.Cls_ConnectDb With {.ServerName = SystemInformation.ComputerName, .DatabaseName = db}
        Using cn As SqlConnection = gcn.Connect()
            Dim cmd As New SqlCommand(text, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Add(ByVal db As String, ByVal pid As Object, ByVal subject As String, ByVal suffix As String) As Object
        Sql(db, "insert into Catalog (PID, Subject, Suffix, Mode, Kind, MjID, BGQX, FileDate, Operation) values (@p0, @p1, @p2, 1, 0, 0, 0, getdate(), @p3)", pid, subject, suffix, If(suffix.StartsWith("#"), "新建类型", "新建"))
        Return Sql(db, "select max(ID) from Catalog")
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>The node of the tree's path below the server: database, then the subjects, each opened as a user does.</summary>
    Private Shared Function Node(ByVal t As TreeView, ByVal ParamArray path() As String) As TreeNode
        Dim n As TreeNode = t.Nodes(0).Nodes(0)
        For Each text As String In path
            n.Expand()
            n = n.Nodes.Cast(Of TreeNode)().First(Function(c) c.Text = text)
        Next
        Return n
    End Function

    ''' <summary>Opens the form on the two databases, selects the nodes, presses 导入; gives the messages shown (answered OK).</summary>
    Private Shared Function Copy(ByVal f As UpdataForm, ByVal source As TreeNode, ByVal target As TreeNode) As List(Of String)
        Dim texts As New List(Of String)
        Dim boxField As FieldInfo = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                    If box.GetType() Is boxField.DeclaringType AndAlso box.Visible AndAlso box.Tag Is Nothing Then
                        box.Tag = "answered"
                        texts.Add(CStr(boxField.GetValue(box)))
                        box.DialogResult = DialogResult.OK
                    End If
                Next
            End Sub
        timer.Start()
        Try
            source.TreeView.SelectedNode = source
            target.TreeView.SelectedNode = target
            DirectCast(Ctl(f, "ButSubmit"), Button).PerformClick()
            Return texts
        Finally
            timer.Dispose()
        End Try
    End Function

    Private Shared Function Open() As UpdataForm
        Dim f As New UpdataForm
        OpenTree(DirectCast(Ctl(f, "TreeFor3Hmis1"), TreeFor3Hmis), SrcDb, "admin", "admin")
        OpenTree(DirectCast(Ctl(f, "TreeFor3Hmis2"), TreeFor3Hmis), DstDb, "admin", "admin")
        f.Show()
        Return f
    End Function

    <Test>
    Public Sub Copy_CarriesTheCategoryItsEntryExtraFieldAndDocument_AndTheTargetTreeShowsIt()
        Dim f As UpdataForm = Open()
        Try
            Dim t1 As TreeView = DirectCast(Ctl(f, "TreeFor3Hmis1"), TreeView), t2 As TreeView = DirectCast(Ctl(f, "TreeFor3Hmis2"), TreeView)
            Assert.IsTrue(Ctl(f, "ButSubmit").Enabled, "both trees built")
            Dim target As TreeNode = Node(t2, DstDb, "接收单位")
            Dim shown As List(Of String) = Copy(f, Node(t1, SrcDb, "源单位", "移交目录"), target)
            Assert.IsEmpty(shown)
            Assert.That(target.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), Has.Member("移交目录"))

            Dim cat As Object = Sql(DstDb, "select c.ID from Catalog c join Catalog p on p.ID = c.PID where c.Subject = '移交目录' and c.Suffix = '#Category' and p.Subject = '接收单位'")
            Assert.IsNotNull(cat, "the category under the target")
            Dim entry As Object = Sql(DstDb, "select ID from Catalog where PID = @p0 and Subject = '合同' and Suffix = '.txt'", cat)
            Assert.IsNotNull(entry, "the entry in it")
            Assert.AreEqual("HT-7", Sql(DstDb, "select Value from OtherField where CID = @p0 and Name = '合同号'", entry))
            Assert.AreEqual(Document, Sql(DstDb, "select ConTent from Files where ID = @p0", entry))
        Finally
            f.Close()
        End Try
    End Sub

    <Test>
    Public Sub Copy_OfADatabaseNode_IsRefused()
        Dim f As UpdataForm = Open()
        Try
            Dim t1 As TreeView = DirectCast(Ctl(f, "TreeFor3Hmis1"), TreeView), t2 As TreeView = DirectCast(Ctl(f, "TreeFor3Hmis2"), TreeView)
            Dim before As Object = Sql(DstDb, "select count(*) from Catalog")
            Dim shown As List(Of String) = Copy(f, Node(t1, SrcDb), Node(t2, DstDb, "接收单位"))
            Assert.That(shown, Has.Some.Contains("此树结点不能转"))
            Assert.AreEqual(before, Sql(DstDb, "select count(*) from Catalog"))
        Finally
            f.Close()
        End Try
    End Sub
End Class
