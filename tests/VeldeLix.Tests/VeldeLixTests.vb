Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports VeldeLix

''' <summary>
''' 372's controls as a page's script drives them, on the running site's SerZaltatro.asmx (test.sh starts the site and
''' Xvfb): GetData's pages of a folder's entries, SetCol's column choice, a print template designed on the Excel
''' stand-in, saved and read back, a field bound; FormWait2's and PanelWorker's downloads and uploads of an entry's content,
''' the queue's open, print and template-edit jobs; FormDrawPen's signature, FormDrawPanel's closing.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class VeldeLixTests
    Const SV As String = "127.0.0.1,1433", DB As String = "quatatix", Admin As Integer = 10001
    Private Shared ReadOnly Psw As String = Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("admin", "MD5")
    Private Folder As Long
    Private Entries As New List(Of Long) ' 甲, 乙, 丙

    Private Shared Function Sql(Of T)(ByVal job As Func(Of SqlConnection, T)) As T
        Using cn As New SqlConnection("Data Source=" & SV & ";uid=sa;pwd=sa;Initial Catalog=" & DB)
            cn.Open()
            Return job(cn)
        End Using
    End Function

    ''' <summary>A designer's control (its Friend field).</summary>
    Private Shared Function Field(ByVal form As Object, ByVal name As String) As Object
        Return form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>A folder with three entries, and GetData on it as a page sets it up.</summary>
    Private Function NewGetData() As GetData
        Dim g As New GetData
        g.SetSerSV(SV)
        g.SetSerDB(DB)
        g.SetUsrId(Admin)
        g.SetUserPsw(Psw)
        g.SetSerConnect("http://127.0.0.1:8080/3Hmisweb/SerZaltatro.asmx")
        g.SetCatId(CInt(Folder))
        Return g
    End Function

    ''' <summary>A new folder, and in it an entry for each subject given.</summary>
    Private Shared Function NewFolder(ByVal entries As List(Of Long), ByVal ParamArray subjects() As String) As Long
        Dim cat As New Global.ZaltaTro.ClTo_A.Cls_AddCategory With {.OperationUid = Admin, .Password = Psw, .Operation = "新建类型", .CategoryName = "控件" & Guid.NewGuid().ToString("N"), .CategoryTag = "", .ToID = 0, .CategorySuffix = "#Category", .Mode = 1, .Tier = 1, .Author = "test", .Kind = 0}
        Dim id As Long = CLng(Sql(Function(cn) cat.AddCategory(cn)).Rows(0)("ID"))
        For Each subject As String In subjects
            Dim f As New Global.ZaltaTro.ClTo_A.Cls_AddFile With {.OperationUid = Admin, .Password = Psw, .Operation = "新建", .ToFolderID = id, .Subject = subject, .Suffix = ".html", .Author = "test", .FileDate = Now.ToString()}
            entries.Add(CLng(Sql(Function(cn) f.AddFile(cn)).Rows(0)("ID")))
        Next
        Return id
    End Function

    <OneTimeSetUp>
    Public Sub MakeFolder()
        Folder = NewFolder(Entries, "甲", "乙", "丙")
        NewFolder(Entries, "打印模板") ' Entries(3), out of GetData's folder
        Call New ThridHandler().SetSerConnect("http://127.0.0.1:8080/3Hmisweb/MisFrame/top.aspx", 1)
        Call New ThridHandler().SetLogin(CStr(Admin), Psw, "admin")
    End Sub

    ''' <summary>Entry <paramref name="cid"/>'s stored content.</summary>
    Private Shared Function Content(ByVal cid As Long) As String
        Return Sql(Function(cn) Text.Encoding.UTF8.GetString(CType(New SqlCommand("select ConTent from Files where ID = " & cid, cn).ExecuteScalar(), Byte())))
    End Function

    ''' <summary>Entry <paramref name="cid"/> given a content of its own.</summary>
    Private Shared Sub SetContent(ByVal cid As Long, ByVal value As String)
        Sql(Function(cn)
                Call New SqlCommand("delete from Files where ID = " & cid, cn).ExecuteNonQuery()
                Dim cm As New SqlCommand("insert into Files (ID, ConTent) values (" & cid & ", @C)", cn)
                cm.Parameters.AddWithValue("@C", Text.Encoding.UTF8.GetBytes(value))
                Return cm.ExecuteNonQuery()
            End Function)
    End Sub

    <Test>
    Public Sub FormWait2DownloadsAnEntrysContentAndUploadsItsChange()
        SetContent(Entries(2), "<p>旧</p>")
        Dim w As New FormWait2 With {.SV = SV, .DB = DB, .UID = Admin, .Psw = Psw, .CID = Entries(2), .Seq = 0, .HowDo = "1"}
        w.ShowDialog()
        Assert.AreEqual({"", "True"}, {w.ErrDesc, CStr(w.Dook)})
        Assert.AreEqual("<p>旧</p>", File.ReadAllText(w.FullName))
        File.WriteAllText(w.FullName, "<p>新</p>")
        w.HowDo = "2"
        w.ShowDialog()
        Assert.AreEqual({"", "True", "<p>新</p>"}, {w.ErrDesc, CStr(w.Dook), Content(Entries(2))})
        Directory.Delete(Path.GetDirectoryName(w.FullName), True)
    End Sub

    ''' <summary>The jobs queued on a PanelWorker in a window, until each is done (leaves the panel); <paramref name="meanwhile"/> each turn.</summary>
    Private Shared Sub RunQueue(ByVal jobs() As WorkerItem, Optional ByVal meanwhile As Action = Nothing)
        Dim host As New Form, panel As New PanelWorker With {.Dock = DockStyle.Fill}
        host.Controls.Add(panel)
        host.Show()
        For Each job As WorkerItem In jobs
            panel.AddWork(job)
        Next
        Dim until As Date = Now.AddSeconds(30)
        Do While Now < until AndAlso Not jobs.All(Function(j) j.IsDisposed)
            Application.DoEvents()
            Threading.Thread.Sleep(50)
            If meanwhile IsNot Nothing Then meanwhile()
        Loop
        host.Close()
    End Sub

    <Test>
    Public Sub PanelWorkersQueueDownloadsAndUploadsEntries()
        SetContent(Entries(1), "<p>乙</p>")
        Dim down As New FileInfo(Path.Combine(Path.GetTempPath(), "down" & Guid.NewGuid().ToString("N") & ".html"))
        Dim up As New FileInfo(Path.Combine(Path.GetTempPath(), "up" & Guid.NewGuid().ToString("N") & ".html"))
        File.WriteAllText(up.FullName, "<p>甲新</p>")
        RunQueue({
            New WorkerItem With {.wkdo = UserClass.workDo.Down, .SV = SV, .DB = DB, .UID = Admin, .PSW = Psw, .CID = CInt(Entries(1)), .Subject = "乙", .Finfo = down},
            New WorkerItem With {.wkdo = UserClass.workDo.upData, .SV = SV, .DB = DB, .UID = Admin, .PSW = Psw, .CID = CInt(Entries(0)), .Subject = "甲", .Finfo = up, .muchWrite = True}})
        Assert.AreEqual({"<p>乙</p>", "<p>甲新</p>"}, {File.ReadAllText(down.FullName), Content(Entries(0))})
        down.Delete()
        up.Delete()
    End Sub

    <Test>
    Public Sub PanelWorkersOpenEditsAnEntryInItsProgramAndUploadsItClosed()
        SetContent(Entries(2), "old")
        Dim editor As String = Path.Combine(Path.GetTempPath(), "editor" & Guid.NewGuid().ToString("N"))
        File.WriteAllText(editor, "#!/usr/bin/env wish" & vbLf & "wm title . [file tail [lindex $argv 0]]" & vbLf & "after 2000 {set f [open [lindex $argv 0] a]; puts -nonewline $f +new; close $f; exit}")
        Process.Start("chmod", "+x " & editor).WaitForExit()
        BraneRa.AToMod.SetRegExtPath(".txt", editor) ' the user's program for the extension: edits the file as it closes its window
        Dim opened As New FileInfo(Path.Combine(Path.GetTempPath(), "open" & Guid.NewGuid().ToString("N") & ".txt"))
        RunQueue({New WorkerItem With {.wkdo = UserClass.workDo.Open, .SV = SV, .DB = DB, .UID = Admin, .PSW = Psw, .CID = CInt(Entries(2)), .Subject = "丙", .Finfo = opened, .muchWrite = True}}) ' written back as it closes (Mono: an edit is not seen by its times)
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb\Extension", True).DeleteValue(".txt")
        Assert.AreEqual("old+new", Content(Entries(2)))
        File.Delete(editor)
        opened.Delete()
    End Sub

    <Test>
    Public Sub PanelWorkersPrintFillsTheTemplateForEachRecordAndPrintsIt()
        Dim tpl As String = Path.Combine(Path.GetTempPath(), "tpl" & Guid.NewGuid().ToString("N") & ".xls")
        Dim wb As Excel.Workbook = New Excel.ApplicationClass().Workbooks.Add
        wb.SaveAs(tpl) ' a card template: 范围, its description note, B2 bound to the subject
        Dim ws As Excel.Worksheet = wb.Worksheets.Item(1)
        ws.Range("A1:D4").Name = "范围"
        ws.Range("A1").AddComment("0,0,CATALOG,CATALOG,,,,0,,0,0")
        ws.Range("B2").AddComment("CDSubject")
        wb.Save()
        SetContent(Entries(3), File.ReadAllText(tpl))
        Dim records As New DataTable
        records.Columns.Add("ID", GetType(Integer))
        records.Rows.Add(Entries(0))
        records.Rows.Add(Entries(1))
        Dim printed As New FileInfo(Path.Combine(Path.GetTempPath(), "print" & Guid.NewGuid().ToString("N") & ".xls"))
        RunQueue({New WorkerItem With {.wkdo = UserClass.workDo.PrintIng, .SV = SV, .DB = DB, .UID = Admin, .PSW = Psw, .CID = CInt(Entries(3)), .Subject = "打印模板", .Finfo = printed, .Hasopen = "主从表", .Tag = records}},
                 Sub() ' 是: print the blocks one after another
                     For Each f As Form In Application.OpenForms.OfType(Of Form).Where(Function(x) x.Text = "打印提示").ToArray()
                         f.Invoke(Sub() f.DialogResult = DialogResult.Yes)
                     Next
                 End Sub)
        Assert.AreEqual(vbTab & "甲" & vbLf & vbFormFeed & vbTab & "乙" & vbLf & vbFormFeed, File.ReadAllText(printed.FullName & ".prn"))
        File.Delete(tpl)
        File.Delete(printed.FullName & ".prn")
        printed.Delete()
    End Sub

    <Test>
    Public Sub PanelWorkersTemplateEditUploadsOnceReleased()
        SetContent(Entries(3), "旧")
        Dim edited As New FileInfo(Path.Combine(Path.GetTempPath(), "edit" & Guid.NewGuid().ToString("N") & ".xls"))
        File.WriteAllText(edited.FullName, "新")
        Dim job As New WorkerItem With {.wkdo = UserClass.workDo.writePrint, .SV = SV, .DB = DB, .UID = Admin, .PSW = Psw, .CID = CInt(Entries(3)), .Subject = "打印模板", .Finfo = edited, .muchWrite = True}
        Dim released As Date = Now.AddSeconds(3), before As String = Nothing
        RunQueue({job}, Sub()
                            If before Is Nothing AndAlso Now > released Then ' the editing over
                                before = Content(Entries(3))
                                job.NextPaused()
                            End If
                        End Sub)
        Assert.AreEqual({"旧", "新"}, {before, Content(Entries(3))})
        edited.Delete()
    End Sub

    <Test>
    Public Sub FormDrawPenKeepsASignatureDrawn()
        Dim pen As New FormDrawPen
        pen.Show()
        Dim box As PictureBox = CType(Field(pen, "PicBox"), PictureBox)
        Dim mouse As Func(Of String, Integer, Integer, Object) = Function(name, x, y) GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
        mouse("OnMouseDown", 10, 10) ' one stroke, then a move with the button up
        mouse("OnMouseMove", 20, 15)
        mouse("OnMouseMove", 30, 12)
        mouse("OnMouseUp", 30, 12)
        mouse("OnMouseMove", 40, 40)
        CType(Field(pen, "Button2"), Button).PerformClick() ' 确定
        Assert.AreEqual({"True", "1", "10,10 20,15 30,12", "Color [Red]"}, {CStr(pen.isOK), CStr(pen.Sdb.Tables.Count), String.Join(" ", pen.Sdb.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("X") & "," & r("Y"))), pen.ArrayColor(0).ToString()})
    End Sub

    <Test>
    Public Sub FormDrawPenKeepsOnlyTheStrokesDrawnAfterClearing()
        Dim pen As New FormDrawPen
        pen.Show()
        Dim box As PictureBox = CType(Field(pen, "PicBox"), PictureBox)
        Dim mouse As Func(Of String, Integer, Integer, Object) = Function(name, x, y) GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
        mouse("OnMouseDown", 10, 10)
        mouse("OnMouseMove", 20, 15)
        mouse("OnMouseUp", 20, 15)
        CType(Field(pen, "butClsColor"), Button).PerformClick() ' 清除
        mouse("OnMouseDown", 30, 30)
        mouse("OnMouseUp", 30, 30)
        CType(Field(pen, "Button2"), Button).PerformClick() ' 确定
        Assert.AreEqual({"1", "30,30", "1"}, {CStr(pen.Sdb.Tables.Count), String.Join(" ", pen.Sdb.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("X") & "," & r("Y"))), CStr(pen.ArrayColor.Count)})
    End Sub

    <Test>
    Public Sub FormDrawPanelsButtonClosesIt()
        Dim panel As New FormDrawPanel
        panel.Show()
        CType(Field(panel, "Button1"), Button).PerformClick()
        Assert.IsTrue(panel.IsDisposed)
    End Sub

    <Test>
    Public Sub GetDataPagesAFoldersEntries()
        Dim g As GetData = NewGetData()
        g.SetRowsNum(2)
        g.GetColumns()
        Dim first() As String = g.GetIds(0).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        Assert.AreEqual("3", g.GetDataCount())
        Assert.AreEqual("2", g.GetPageCount())
        Assert.AreEqual(2, first.Length)
        Assert.AreEqual(1, g.GetIds(1).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Length)
        g.GetAllCatData()
        Dim row As String = ""
        For i As Integer = 1 To 100
            row = g.reDate(CInt(first(0)))
            If row <> "" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        StringAssert.Contains("甲", Net.WebUtility.HtmlDecode(row))
    End Sub

    <Test>
    Public Sub SetColsChoiceIsKeptForTheFolder_OnANewAccount()
        ' A new account: its Templates folder, where the choices are kept, not there until the desktop (the host) makes it.
        Dim templates As String = Path.Combine(Path.GetTempPath(), "templates" & Guid.NewGuid().ToString("N"))
        Dim before As String = Environment.GetEnvironmentVariable("XDG_TEMPLATES_DIR")
        Environment.SetEnvironmentVariable("XDG_TEMPLATES_DIR", templates)
        Try
            VeldeLixHost.Host.MakeUserFolders()
            Dim col As New SetCol With {.CatID = CInt(Folder)}
            col.Show()
            CType(Field(col, "ComboBox1"), ComboBox).SelectedIndex = 5
            Dim offered As ListBox = CType(Field(col, "ListBox2"), ListBox)
            offered.SelectedIndex = offered.Items.IndexOf("Quantity[中文名称]")
            col.GetType().GetMethod("ListBox2_DoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(col, {offered, EventArgs.Empty})
            CType(Field(col, "OK_Button"), Button).PerformClick()
            StringAssert.EndsWith(",Quantity[中文名称]", CStr(NewGetData().GetColumns()))
        Finally
            Environment.SetEnvironmentVariable("XDG_TEMPLATES_DIR", before)
            If Directory.Exists(templates) Then Directory.Delete(templates, True)
        End Try
    End Sub

    <Test>
    Public Sub FormPToolBindsAFieldOfTheRecordToTheActiveCell()
        Dim ws As Excel.Worksheet = New Excel.ApplicationClass().Workbooks.Add.Worksheets.Item(1)
        ws.Range("A1:H40").Name = "范围"
        ws.Range("A1").AddComment("0,0,CATALOG,CATALOG,,,,0,,0,0") ' a card on the main record
        Dim record As New DataTable
        record.Columns.Add("Subject")
        record.Rows.Add("甲")
        Dim tool As New FormPTool
        tool.GetType().GetField("ExcelWS", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(tool, ws)
        tool.GetType().GetField("mRs", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(tool, record)
        PublicVar.AppPath = AppDomain.CurrentDomain.BaseDirectory ' the tool's folder, as PubFun.ReshToPo reads it
        tool.Show()
        ws.Range("B2").Select()
        Dim t As New Timer With {.Interval = 200} ' the field list: a double click on Subject
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim f As Form = Application.OpenForms.OfType(Of FormRPSF)().First()
                               Dim list As ListView = CType(Field(f, "ListField"), ListView)
                               list.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Subject").Selected = True
                               f.GetType().GetMethod("ListField_DoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {list, EventArgs.Empty})
                               f.Close()
                           End Sub
        t.Start()
        CType(Field(tool, "butGeDbd"), Button).PerformClick()
        tool.Close()
        Assert.AreEqual({"CDSubject", "甲"}, {ws.Range("B2").Comment.Text(), CStr(ws.Range("B2").Value)})
    End Sub

    <Test>
    Public Sub FormPToolOffersNoBindingOnASheetWithoutItsRange()
        Dim tool As New FormPTool ' a table defined on the main record, on a sheet with no 范围
        tool.GetType().GetField("ExcelWS", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(tool, New Excel.ApplicationClass().Workbooks.Add.Worksheets.Item(1))
        For Each f As String In {"RPRSMainstr", "RPRSSubstr"}
            tool.GetType().GetField(f, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(tool, "CATALOG")
        Next
        tool.GetType().GetField("RPTypeInt", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(tool, 1)
        tool.Show()
        Dim enabled() As Boolean = {"butGeDbd", "butLeDbd"}.Select(Function(n) CType(Field(tool, n), Button).Enabled).ToArray()
        tool.Close()
        Assert.AreEqual({False, False}, enabled)
    End Sub

    <Test>
    Public Sub APrintTemplateDesignedIsSavedAndReadBack()
        Dim file As String = Path.Combine(Path.GetTempPath(), "tempprint" & Guid.NewGuid().ToString("N") & ".xls")
        Dim app As New Excel.ApplicationClass
        Dim wb As Excel.Workbook = app.Workbooks.Add
        wb.SaveAs(file)
        Dim ws As Excel.Worksheet = wb.Worksheets.Item(1)
        ws.Range("A1:H40").Name = "范围"
        Dim tool As New FormPTool
        tool.GetType().GetField("ExcelWS", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(tool, ws)
        tool.Show()
        ' 定义: the layout dialog, filled in and confirmed as a user does
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim f As Form = Application.OpenForms.OfType(Of FormRPmst)().First()
                               CType(Field(f, "radio2"), RadioButton).Checked = True
                               CType(Field(f, "cmdTabN"), ComboBox).SelectedIndex = 1
                               CType(Field(f, "txtRowCount"), TextBox).Text = "15"
                               CType(Field(f, "cmdDuiXian"), ComboBox).SelectedIndex = 1
                               CType(Field(f, "butSubmit"), Button).PerformClick()
                           End Sub
        t.Start()
        CType(Field(tool, "butDinYi"), Button).PerformClick()
        wb.Save()
        tool.Close()

        Dim again As New FormPTool
        again.GetType().GetField("ExcelWS", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(again, New Excel.ApplicationClass().Workbooks.Open(file).Worksheets.Item(1))
        again.Show()
        Assert.AreEqual({"表格", "邮送清单", "15", "人员"}, {"Lab_0", "Lab_3", "Lab_10", "Lab_9"}.Select(Function(n) CType(Field(again, n), Label).Text).ToArray())
        again.Close()
        IO.File.Delete(file)
    End Sub

    <Test>
    Public Sub FormRPmstTakesAnErasedLineCountAsTheDefault()
        Dim tool As New FormPTool
        Dim f As New FormRPmst
        f.GetType().GetField("frmPtool", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, tool)
        f.Show()
        CType(Field(f, "radio2"), RadioButton).Checked = True
        CType(Field(f, "txtRowCount"), TextBox).Text = "" ' the count erased by backspace
        CType(Field(f, "butSubmit"), Button).PerformClick()
        Assert.AreEqual({"True", "0"}, {CStr(f.IsDisposed), CStr(tool.GetType().GetField("gPrintPageLineCount", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tool))})
    End Sub
End Class
