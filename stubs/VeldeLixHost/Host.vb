' Stand-in for the browser, the host of 372_VeldeLix's ActiveX controls (no browser runs them here). It does what
' the host and the pages' script do: logs in to the running site as a desktop tool (183's login.aspx?lgt=MM, with
' ActiveX on), reads the top bar's page (072 MisFrame/Top.aspx) and runs its script (the object of the ProgId it
' names, SetSerConnect, SetLogin); then creates GetData as a page does (SetSerSV, SetSerDB, SetUsrId, SetUserPsw,
' SetSerConnect, SetCatId), lists its first page (GetColumns, GetIds, GetAllCatData, reDate) in a window, with
' buttons for the next page, AllSearch (ShowSearch) and SetCol (ShowSetCol).
'   VeldeLixHost [site root] [CID] [/auto word]    (default http://127.0.0.1:8080/3Hmisweb, CID 0: the organisations)
' /auto prints what the window and the two dialogs show (opened without waiting for a click), searches the word, and closes
' (where nothing matches the word, AllSearch's box 检索不到任何条目 waits for its OK first).
' As the user's Windows desktop does, it first makes the folders that every Windows account has and the controls write to.
Imports System.Net
Imports System.Text.RegularExpressions

Public Module Host
    Const SV As String = "127.0.0.1,1433", DB As String = "quatatix"
    ReadOnly Cookies As New CookieContainer

    Function GetPage(ByVal url As String) As String
        Dim rq As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        rq.CookieContainer = Cookies
        Using rs As WebResponse = rq.GetResponse(), rd As New IO.StreamReader(rs.GetResponseStream())
            Return rd.ReadToEnd()
        End Using
    End Function
    ''' <summary>The top bar's script run: the object its ProgId names, with the calls and arguments the script makes.</summary>
    Function RunTopBarScript(ByVal root As String) As Object
        GetPage(root & "/MisFrame/login.aspx?lgt=MM&svn=" & SV & "&dbn=" & DB & "&rolusr=sa&rolpsw=sa&x1=admin&x2=admin&act=true")
        Dim topUrl As String = root & "/MisFrame/Top.aspx"
        Dim m As Match = Regex.Match(GetPage(topUrl), "new ActiveXObject\('([^']*)'\);fso\.SetSerConnect\(document\.location\.href,(\d+)\);fso\.SetLogin\('([^']*)','([^']*)','([^']*)'\)")
        If Not m.Success Then Throw New InvalidOperationException("the top bar creates no control")
        Dim progId As String = m.Groups(1).Value
        Dim type As Type = GetType(VeldeLix.GetData).Assembly.GetTypes().First(Function(t) t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False).Cast(Of Runtime.InteropServices.ProgIdAttribute)().Any(Function(a) a.Value = progId))
        Dim fso As Object = Activator.CreateInstance(type)
        fso.SetSerConnect(topUrl, CInt(m.Groups(2).Value))
        fso.SetLogin(m.Groups(3).Value, m.Groups(4).Value, m.Groups(5).Value)
        Console.WriteLine("top bar: {0} SetSerConnect({1}, {2}) SetLogin({3}, {4}, {5})", progId, topUrl, m.Groups(2).Value, m.Groups(3).Value, m.Groups(4).Value, m.Groups(5).Value)
        Return fso
    End Function

    ''' <summary>GetData made as a page makes it, on the service of the site and the login the top bar set.</summary>
    Function NewGetData(ByVal root As String, ByVal cid As Integer) As VeldeLix.GetData
        Dim g As New VeldeLix.GetData With {.Dock = DockStyle.Top}
        g.SetSerSV(SV)
        g.SetSerDB(DB)
        g.SetUsrId(BraneRa.AToMod.UInf.UsrID)
        g.SetUserPsw(BraneRa.AToMod.UInf.UsrPsw)
        g.SetSerConnect(root & "/SerZaltatro.asmx")
        g.SetCatId(cid)
        Return g
    End Function

    ''' <summary>A page of the list: the columns and, for each ID of the page, its fields (reDate, asked again until
    ''' the control's threads have them). The host first waits for the download that GetAllCatData starts to end, and asks
    ''' again where the control's thread changed its table while reDate read it.</summary>
    Sub ListPage(ByVal g As VeldeLix.GetData, ByVal list As ListView, ByVal page As Integer)
        list.Clear()
        For Each c As String In CStr(g.GetColumns()).Split(","c)
            list.Columns.Add(c, 160)
        Next
        Dim ids As String = g.GetIds(page)
        g.GetAllCatData()
        WaitForDownload(g)
        For Each id As String In ids.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim row As String = ""
            For i As Integer = 1 To 100
                Try
                    row = g.reDate(CInt(id))
                Catch ex As InvalidOperationException ' Collection was modified: the table grew meanwhile
                    row = ""
                End Try
                If row <> "" Then Exit For
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            Next
            list.Items.Add(New ListViewItem(Regex.Replace(WebUtility.HtmlDecode(row), "<[^>]*>", "").Replace("&nbsp;", "").Split(New String() {"#$%"}, StringSplitOptions.None)))
        Next
    End Sub

    ''' <summary>Waits (up to five minutes) until the control's download jobs (its _ArryThread, which each job leaves as it
    ''' ends) have all ended; meanwhile the window takes the progress that the jobs hand to it (SetText).</summary>
    Sub WaitForDownload(ByVal g As VeldeLix.GetData)
        Dim jobs As ArrayList = CType(GetType(VeldeLix.GetData).GetField("_ArryThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(g), ArrayList)
        For i As Integer = 1 To 3000
            If jobs.Count = 0 Then Exit Sub
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>A control of a dialog (its designer's Friend field), to print what it shows.</summary>
    Function Field(ByVal form As Form, ByVal name As String) As Control
        Return CType(form.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), Control)
    End Function

    ''' <summary>The account's folders that Windows always has and a new account here lacks: Templates, where SetCol keeps
    ''' the column choices (Catalog_*.xml).</summary>
    Sub MakeUserFolders()
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Templates))
    End Sub

    Function Main(ByVal args() As String) As Integer
        Dim root As String = If(args.Length > 0 AndAlso args(0).StartsWith("http"), args(0), "http://127.0.0.1:8080/3Hmisweb")
        Dim cid As Integer = args.Where(Function(a) IsNumeric(a)).Select(Function(a) CInt(a)).FirstOrDefault()
        Dim auto As Boolean = args.Contains("/auto")
        Dim word As String = args.SkipWhile(Function(a) a <> "/auto").Skip(1).FirstOrDefault()
        MakeUserFolders()
        RunTopBarScript(root)

        Dim form As New Form With {.Text = "VeldeLix", .ClientSize = New Size(700, 420)}
        Dim g As VeldeLix.GetData = NewGetData(root, cid)
        Dim list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
        Dim page As Integer = 0
        Dim butNext As New Button With {.Text = "下页"}, butSearch As New Button With {.Text = "查询"}, butCol As New Button With {.Text = "列"}
        AddHandler butNext.Click, Sub()
                                      page += 1
                                      ListPage(g, list, page)
                                  End Sub
        AddHandler butSearch.Click, Sub()
                                        If g.ShowSearch() Then ListPage(g, list, 0)
                                    End Sub
        AddHandler butCol.Click, Sub()
                                     If Not g.ShowSetCol() Then Exit Sub
                                     form.Controls.Remove(g)
                                     g = NewGetData(root, cid)
                                     form.Controls.Add(g)
                                     ListPage(g, list, 0)
                                 End Sub
        bar.Controls.AddRange(New Control() {butNext, butSearch, butCol})
        form.Controls.Add(list)
        form.Controls.Add(bar)
        form.Controls.Add(g)
        AddHandler form.Shown, Sub()
                                   ListPage(g, list, 0)
                                   If Not auto Then Exit Sub
                                   Console.WriteLine("GetData: {0} rows, {1} pages; columns {2}", g.GetDataCount(), g.GetPageCount(), g.GetColumns())
                                   For Each it As ListViewItem In list.Items
                                       Console.WriteLine("  " & String.Join(" | ", it.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text)))
                                   Next
                                   Dim search As New VeldeLix.AllSearch With {.CatID = cid}
                                   search.Show(form)
                                   Console.WriteLine("AllSearch: path {0}", Field(search, "Path").Text)
                                   Field(search, "AllFindText").Text = word
                                   CType(Field(search, "AllFindTo"), DateTimePicker).Value = Now.AddDays(1) ' up to tomorrow: the search asks up to the date's midnight
                                   CType(Field(search, "OK_Button"), Button).PerformClick()
                                   Console.WriteLine("AllSearch {0}: {1} found", word, search.DataTag.Rows.Count)
                                   Dim col As New VeldeLix.SetCol With {.CatID = cid}
                                   col.Show(form)
                                   CType(Field(col, "ComboBox1"), ComboBox).SelectedIndex = 5
                                   Console.WriteLine("SetCol: shown {0}; offered {1}", String.Join(",", CType(Field(col, "ListBox1"), ListBox).Items.Cast(Of Object)()), String.Join(",", CType(Field(col, "ListBox2"), ListBox).Items.Cast(Of Object)()))
                                   Dim t As New Timer With {.Interval = 2000}
                                   AddHandler t.Tick, Sub() form.Close()
                                   t.Start()
                               End Sub
        Application.Run(form)
        Return 0
    End Function
End Module
