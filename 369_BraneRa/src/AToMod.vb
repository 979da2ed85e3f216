Imports System.IO
Imports System.Resources
Imports System.Security.Cryptography
Imports System.Net
Imports Microsoft.Win32
Imports System.Web.HttpUtility
Imports System.Web
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Holds the client's shared helpers: Win32 declarations, INI and per-user registry settings, shell
''' icon lookup, name-mapping tables, and two families of base classes that call stored procedures.
''' The ClsTo_ chain keeps its arguments as strings in m_vObj and sends them with ProName through a
''' shared service object or AToSer.RequestCls, with slot 0 (operator id) and slot 1 (password)
''' falling back to UInf when unset. The ClsAc chain builds a SqlCommand in cmmStar, where each
''' subclass appends its own leading parameters, and then cmmEnd fills a DataTable or runs a
''' non-query, shifting the range of parameters it nulls past the ones the ancestors added.
''' RefreshTreeNode rebuilds one Cls_TaNode's children on demand, using a "dummynode" child as the
''' placeholder that makes a node expandable before it is loaded.
''' </summary>
Public Module AToMod
    ''' <summary>
    ''' Process-wide login state: RefreshTreeNode reads the name and password from here, and
    ''' ClsTo_Yot falls back to UsrID and UsrPsw when an instance has no value of its own.
    ''' </summary>
    Public Class UInf
        Public Shared ActiveIsOk As Boolean
        Public Shared Property UsrID As Integer
        Public Shared UsrPsw As String
        Public Shared gUserCName As String
        Public Shared gUserName As String
    End Class
    ''' <summary>
    ''' Held as Object and turned into bytes with the system default code page in rby, so the key
    ''' bytes follow the machine's ANSI code page.
    ''' </summary>
    Private mykey As Object = "YOUR_XOR_KEY"

#Region "API"
    ''' <summary>
    ''' Window handles are passed as Integer, and the A-suffixed aliases marshal strings as ANSI.
    ''' </summary>
    Declare Function FlashWindow Lib "user32" (ByVal hwnd As Integer, ByVal bInvert As Integer) As Integer
    Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Object) As Integer
    Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Long
    Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz1 As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Declare Sub ReleaseCapture Lib "User32" ()
    Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Declare Function MoveWindow Lib "user32" (ByVal hwnd As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
    'ini文件操作
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Bound to the ANSI entry point WritePrivateProfileStringA, whatever the trailing w in its
    ''' name suggests.
    ''' </summary>
    Declare Function WritePrivateProfileStringw Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer
    ''' <summary>
    ''' The fixed lengths of 260 and 80 make the strings inline character arrays, so the structure
    ''' matches the layout the shell call fills and Len(sfi) in GetIcon gives its size.
    ''' </summary>
    Public Structure SHFILEINFO
        Dim hIcon As Integer
        Dim iIcon As Integer
        Dim dwAttributes As Integer
        <VBFixedString(260), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Dim szDisplayName As String
        <VBFixedString(80), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Dim szTypeName As String
    End Structure

    ''' <summary>
    ''' Pre-fills a 255-space buffer; the API copies the value into it and returns the number of
    ''' characters written, not counting the terminator, and Substring keeps just those. A missing
    ''' key yields sDefault, and values longer than 254 characters come back cut short; for example,
    ''' a value "abc" gives nLength 3 and the result "abc".
    ''' </summary>
    Public Function sGetINI(ByVal sINIFile As String, ByVal sSection As String, ByVal skey As String, ByVal sDefault As String) As String
        Dim sTemp As String = New String(" ", 255)
        Dim nLength As Integer
        nLength = GetPrivateProfileString(sSection, skey, _
                                          sDefault, sTemp, 255, sINIFile)
        sGetINI = sTemp.Substring(0, nLength)
    End Function

    ''' <summary>
    ''' CR and LF become spaces because an INI value has to stay on one line, and a line break would
    ''' leave the rest of the value on a line of its own. For example, "a" &amp; vbCrLf &amp; "b" is
    ''' stored as "a  b".
    ''' </summary>
    Public Sub WriteIni(ByVal sINIFile As String, ByRef sSection As String, ByRef skey As String, ByRef sValue As String)
        WritePrivateProfileStringw(sSection, skey, sValue.Replace(vbCr, " ").Replace(vbLf, " "), sINIFile)
    End Sub

    ''' <summary>
    ''' XORs the first Math.Min(oby.Length, key.Length) bytes in place with the key bytes, and bytes
    ''' past the key's length stay unchanged. Running it a second time restores the input, which is
    ''' how GetRegUsrPsw decodes what ChangeUsrPsw-style encoding produced.
    ''' </summary>
    Private Sub rby(ByRef oby() As Byte)
        Dim key() As Byte
        key = Encoding.Default.GetBytes(mykey) '默认编码，不能保证在所有机器相同
        For i As Short = 0 To Math.Min(oby.Length, key.Length) - 1
            oby(i) = CType(oby(i) Xor key(i), Byte)
        Next
    End Sub

#End Region

#Region " 操作注册表 "
    ''' <summary>
    ''' Opens the settings key read-only. It returns 0 when the value is absent (GetValue default),
    ''' and also 0 when the key itself is missing, because the function result is then never
    ''' assigned.
    ''' </summary>
    Public Function GetRegVal(ByVal Key As String) As Integer
        Dim mKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb", False)
        If Not mKey Is Nothing Then
            GetRegVal = CType(mKey.GetValue(Key, 0), Integer)
            mKey.Close()
        End If
    End Function

    ''' <summary>
    ''' Registry.SetValue creates the key path if needed and stores the value as a DWORD, which
    ''' GetRegVal reads back.
    ''' </summary>
    Public Sub SetRegVal(ByVal Key As String, ByVal Val As Integer)
        Registry.SetValue("HKEY_CURRENT_USER\Software\Valmenix\mireMexWeb", Key, Val, RegistryValueKind.DWord)
    End Sub

    ''' <summary>
    ''' Returns "" when the value is absent but Nothing when the whole key is missing, since the
    ''' result is then left unassigned.
    ''' </summary>
    Public Function GetRegStr(ByVal Key As String) As String
        Dim mKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb", False)
        If Not mKey Is Nothing Then
            GetRegStr = CType(mKey.GetValue(Key, ""), String)
            mKey.Close()
        End If
    End Function

    Public Sub SetRegStr(ByVal Key As String, ByVal Val As String)
        Registry.SetValue("HKEY_CURRENT_USER\Software\Valmenix\mireMexWeb", Key, Val, RegistryValueKind.String)
    End Sub

    ''' <summary>
    ''' Same contract as GetRegStr for the fixed value name "linkUrl": "" when the value is absent,
    ''' Nothing when the key is missing.
    ''' </summary>
    Public Function GetRegUrl() As String
        Dim mKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb", False)
        If Not mKey Is Nothing Then
            GetRegUrl = CType(mKey.GetValue("linkUrl", ""), String)
            mKey.Close()
        End If
    End Function

    Public Sub SetRegUrl(ByVal Url As String)
        Registry.SetValue("HKEY_CURRENT_USER\Software\Valmenix\mireMexWeb", "linkUrl", Url, RegistryValueKind.String)
    End Sub

    ''' <summary>
    ''' Value names under the Extension subkey always start with a dot. Any input not starting with
    ''' one gets it prefixed, so "doc" and ".doc" both look up ".doc", while "a.b" becomes ".a.b".
    ''' Without the key the result is Nothing.
    ''' </summary>
    Public Function GetRegExtPath(ByVal Ext As String) As String
        Dim mKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb\Extension", False)
        If Not mKey Is Nothing Then
            If Ext.IndexOf("."c) <> 0 Then Ext = "." & Ext
            GetRegExtPath = CType(mKey.GetValue(Ext, ""), String)
            mKey.Close()
        End If
    End Function

    ''' <summary>
    ''' Normalises Ext exactly as GetRegExtPath does, so a value written with or without the dot is
    ''' found by either spelling.
    ''' </summary>
    Public Sub SetRegExtPath(ByVal Ext As String, ByVal tPath As String)
        If Ext.IndexOf("."c) <> 0 Then Ext = "." & Ext
        Registry.SetValue("HKEY_CURRENT_USER\Software\Valmenix\mireMexWeb\Extension", Ext, tPath, RegistryValueKind.String)
    End Sub

    ''' <summary>
    ''' Reads the binary value and first tries to unprotect it with DPAPI for the current Windows
    ''' user; a CryptographicException means the bytes are taken as the XOR form and decoded in
    ''' place by rby. The text is split on "|$", and Usr and Psw are assigned only when that
    ''' separator is present, so the caller's values survive an empty or unreadable entry. With the
    ''' stored text "bob|$p|$q", Psw becomes "p", because only the second piece is taken.
    ''' </summary>
    Public Sub GetRegUsrPsw(ByRef Usr As String, ByRef Psw As String)
        Dim t As String
        Dim mKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb", False)
        If Not mKey Is Nothing Then
            Dim oby() As Byte = CType(mKey.GetValue("ClentUspw", New Byte() {}), Byte())
            If oby.Length > 0 Then
                Try
                    oby = ProtectedData.Unprotect(oby, Nothing, DataProtectionScope.CurrentUser)
                Catch ex As CryptographicException
                    rby(oby)
                End Try
            End If
            t = Encoding.Default.GetString(oby)
            If t.IndexOf("|$") > -1 Then
                Usr = Split(t, "|$")(0)
                Psw = Split(t, "|$")(1)
            End If
            mKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' Always writes the DPAPI form scoped to the current user, which GetRegUsrPsw unprotects on
    ''' its first attempt; another Windows account cannot unprotect it.
    ''' </summary>
    Public Sub SetRegUsrPsw(ByVal Usr As String, ByVal Psw As String)
        Dim obty() As Byte = ProtectedData.Protect(Encoding.Default.GetBytes(Usr & "|$" & Psw), Nothing, DataProtectionScope.CurrentUser)
        Registry.SetValue("HKEY_CURRENT_USER\Software\Valmenix\mireMexWeb", "ClentUspw", obty, RegistryValueKind.Binary)
    End Sub
    ''' <summary>
    ''' Builds the same "user|$password" bytes but uses only the rby XOR, not DPAPI, so the result
    ''' does not depend on the Windows user. The raw bytes are then URL-encoded so they can travel
    ''' as text.
    ''' </summary>
    Public Function ChangeUsrPsw(ByVal Usr As String, ByVal Psw As String) As String
        Dim obty() As Byte = Encoding.Default.GetBytes(Usr & "|$" & Psw)
        rby(obty)
        ChangeUsrPsw = HttpUtility.UrlEncode(obty)
    End Function
#End Region

#Region "获取图标"
    ''' <summary>
    ''' Converts GetIcon's icon to a Bitmap; it takes the same Pattern and size flag.
    ''' </summary>
    Public Function GetImg(ByRef Pattern As String, Optional ByRef Icon_Size As Byte = 0) As Image
        GetImg = GetIcon(Pattern, Icon_Size).ToBitmap
    End Function
    ''' <summary>
    ''' The flags are SHGFI_ICON (256) plus SHGFI_USEFILEATTRIBUTES (16) plus Icon_Size, where 0
    ''' asks for the large icon and 1 (SHGFI_SMALLICON) for the small one. With USEFILEATTRIBUTES
    ''' and FILE_ATTRIBUTE_NORMAL (128) the path need not exist, so an extension pattern such as
    ''' "*.txt" returns that type's icon.
    ''' </summary>
    Public Function GetIcon(ByRef Pattern As String, Optional ByRef Icon_Size As Byte = 0) As Icon
        Dim sfi As SHFILEINFO
        Call SHGetFileInfo(Pattern, 128, sfi, Len(sfi), 256S + Icon_Size + 16S)
        Dim ptHicon As IntPtr = New IntPtr(sfi.hIcon)
        GetIcon = Icon.FromHandle(ptHicon)
    End Function
#End Region

#Region " 刷新类型结点 "
    ''' <summary>
    ''' Clears PaNode's children and reloads them by its Suffix. "#AllNet" lists servers as
    ''' "#Server" nodes; "#Server" lists databases as "#Db" nodes; "#RecycleBin" only switches its
    ''' icon; any other suffix loads categories. DaTable is ByRef, so the caller receives the table
    ''' that was loaded. The return value is the node to select: a parent with icon 4 found during
    ''' "#Db" nesting, or else the first child (Nothing when there are none). A Nothing PaNode
    ''' returns Nothing without touching the tree.
    ''' </summary>
    Function RefreshTreeNode(ByVal PaNode As Cls_TaNode, Optional ByRef DaTable As DataTable = Nothing) As Cls_TaNode
        If PaNode Is Nothing Then Exit Function
        Dim tNode As Cls_TaNode
        ' Suspends redraw while the children are rebuilt; EndUpdate near the end resumes it.
        PaNode.TreeView.BeginUpdate()
        PaNode.Nodes.Clear()
        Dim i As Short
        Dim Mode As Byte
        Dim TpName As String
        Select Case PaNode.Suffix
            Case "#AllNet"
                Dim AllNet As New Cls_GetServers
                AllNet.OperationUid = PaNode.UID
                AllNet.LocalServerName = ""
                DaTable = AllNet.GetServers(PaNode.SV, PaNode.DB)
                For i = 0 To DaTable.Rows.Count - 1
                    With DaTable.Rows.Item(i)
                        ' The display text prefers Description and falls back to Name when
                        ' Description is null or empty. It is trimmed, while Tag keeps the trimmed
                        ' Name for the next level's server lookup.
                        If IsDBNull(.Item("Description")) Then
                            TpName = .Item("Name")
                        Else
                            TpName = .Item("Description")
                            If TpName = "" Then TpName = .Item("Name")
                        End If
                        TpName = TpName.Trim
                        ' Each new child gets a "dummynode" placeholder so the tree shows an
                        ' expand button; the Nodes.Clear at the top of this method drops it when
                        ' that child is refreshed in turn.
                        tNode = New Cls_TaNode(TpName, 0, "#Server")
                        tNode.Tag = .Item("Name").ToString.Trim
                        tNode.SV = PaNode.SV
                        tNode.DB = PaNode.DB
                        tNode.UID = PaNode.UID
                        tNode.CID = -.Item("ID")
                        tNode.Nodes.Add(New TreeNode("dummynode"))
                        PaNode.Nodes.Add(tNode)
                    End With
                Next
            Case "#Server"
                ' Checks the login name and password from UInf against each database, and the
                ' result becomes that database node's UID, so each database node carries its own
                ' operator id.
                Dim UsrNo As New Cls_IsUserName
                UsrNo.UserName = UInf.gUserName
                UsrNo.Password = UInf.UsrPsw
                Dim alldb As New Cls_GetDbName
                alldb.OperationUid = PaNode.UID
                alldb.ServerName = CType(PaNode.Tag, String)
                alldb.DatabaseName = ""
                DaTable = alldb.GetDbName(PaNode.SV, PaNode.DB)
                For i = 0 To DaTable.Rows.Count - 1
                    With DaTable.Rows.Item(i)
                        If IsDBNull(.Item("Description")) Then
                            TpName = .Item("DatabaseName")
                        Else
                            TpName = .Item("Description")
                            If TpName = "" Then TpName = .Item("DatabaseName")
                        End If
                        TpName = TpName.Trim
                        tNode = New Cls_TaNode(TpName, 0, "#Db")
                        ' Database nodes take SV from the server node's Tag (the server name
                        ' chosen in the list), not from the parent's SV, so later calls for these
                        ' nodes go to that server.
                        tNode.SV = CType(PaNode.Tag, String)
                        tNode.DB = .Item("DatabaseName")
                        tNode.UID = UsrNo.IsUserName(tNode.SV, tNode.DB)
                        tNode.CID = -.Item("Sequence")
                        tNode.Nodes.Add(New TreeNode("dummynode"))
                        PaNode.Nodes.Add(tNode)
                    End With
                Next
            Case "#RecycleBin"
                Dim OpeCtg As New Cls_OpenCategory
                OpeCtg.OperationUid = PaNode.UID
                OpeCtg.CID = PaNode.CID
                DaTable = OpeCtg.OpenCategory(PaNode.SV, PaNode.DB)
                ' Icon 10 when the recycle-bin category has no rows and 11 otherwise; no child
                ' nodes are added here.
                PaNode.ImageIndex = IIf(DaTable.Rows.Count = 0, 10, 11)
                PaNode.SelectedImageIndex = PaNode.ImageIndex
            Case Else
                If PaNode.Suffix = "#Db" Then
                    Dim OrgCtg As New Cls_GetOrgCategory
                    OrgCtg.OperationUid = PaNode.UID
                    DaTable = OrgCtg.GetOrgCategory(PaNode.SV, PaNode.DB)
                Else
                    Dim OpeCtg As New Cls_OpenCategory
                    OpeCtg.OperationUid = PaNode.UID
                    OpeCtg.CID = PaNode.CID
                    DaTable = OpeCtg.OpenCategory(PaNode.SV, PaNode.DB)
                End If

                If Not DaTable Is Nothing Then
                    For i = 0 To DaTable.Rows.Count - 1
                        With DaTable.Rows.Item(i)
                            ' Only rows whose Suffix begins with "#" become nodes, and
                            ' "#OTHERFIELDTEMPLATE" rows are left out.
                            If .Item("Suffix").ToString.IndexOf("#"c) = 0 And .Item("Suffix") <> "#OTHERFIELDTEMPLATE" Then
                                ' A null mode defaults to 1. IIf evaluates both branches, so the
                                ' ArchiveNo column is read for every row and must exist in the
                                ' table. TpName goes to Cls_TaNode as GDBH, where it can choose
                                ' the icon or, for "#Archive", become the node text.
                                Mode = IIf(.Item("mode") Is DBNull.Value, 1, .Item("mode"))
                                TpName = IIf(.Item("Suffix") = "#Archive", .Item("ArchiveNo"), IIf(IsDBNull(.Item("GDBH")), "", .Item("GDBH")))
                                tNode = New Cls_TaNode(.Item("Subject"), Mode, .Item("Suffix"), TpName)
                                tNode.SV = PaNode.SV
                                tNode.DB = PaNode.DB
                                tNode.UID = PaNode.UID
                                tNode.PID = IIf(IsDBNull(.Item("PID")), 0, .Item("PID"))
                                tNode.CID = .Item("ID")
                                tNode.Kind = .Item("Kind")
                                ' Recycle-bin nodes get no placeholder, because their refresh
                                ' branch adds no children and only changes the icon.
                                If .Item("Suffix") <> "#RecycleBin" Then tNode.Nodes.Add(New TreeNode("dummynode"))
                                PaNode.Nodes.Add(tNode)
                            End If
                        End With
                    Next
                    DaTable.Dispose()
                End If

                ' For a database node the categories come back flat; this pass moves each node
                ' under the sibling whose CID equals its PID. Walking backwards keeps the indices
                ' still to visit stable while nodes are removed. Nesting across several levels
                ' works only when each child's row comes after its parent's row: with [A(CID 5),
                ' B(CID 7, PID 5), C(PID 7)], C moves under B and B then moves under A, but if C
                ' came before B, B would already be under A when C is checked and C would stay at
                ' the top.
                If PaNode.Suffix = "#Db" Then
                    For i = PaNode.Nodes.Count - 1 To 0 Step -1
                        tNode = DirectCast(PaNode.Nodes.Item(i), Cls_TaNode)
                        If tNode.PID > 0 Then
                            For Each PrtNode As Cls_TaNode In PaNode.Nodes
                                If tNode.PID = PrtNode.CID Then
                                    tNode.Remove()
                                    ' The parent's placeholder is cleared before its first real
                                    ' child goes in; later children find a real first node and
                                    ' keep the existing ones.
                                    If PrtNode.FirstNode.Text = "dummynode" Then PrtNode.Nodes.Clear()
                                    PrtNode.Nodes.Add(tNode)
                                    ' Only when PaNode.Mode is 1 are parents expanded and a parent
                                    ' showing icon 4 recorded as the result. Mode is set to 0
                                    ' afterwards, so this happens only on the first refresh of
                                    ' that database node.
                                    If PaNode.Mode <> 1 Then Exit For
                                    If PrtNode.ImageIndex = 4 Then RefreshTreeNode = PrtNode
                                    PrtNode.Expand()
                                    Exit For
                                End If
                            Next
                            ' The moved node's row is removed so the table returned through
                            ' DaTable keeps only the top-level rows, and AcceptChanges then marks
                            ' the remaining rows as unchanged.
                            Dim drwMoved() As DataRow = DaTable.Select("ID = " & tNode.CID.ToString)
                            If drwMoved.Length > 0 Then DaTable.Rows.Remove(drwMoved(0))
                        End If
                    Next
                    PaNode.Mode = 0
                    DaTable.AcceptChanges()
                End If
        End Select
        PaNode.TreeView.EndUpdate()
        ' When nothing was chosen during nesting, the first child is returned, or Nothing when the
        ' node has no children, as after a recycle-bin refresh.
        If RefreshTreeNode Is Nothing Then RefreshTreeNode = CType(PaNode.FirstNode, Cls_TaNode)
    End Function
#End Region

    ''' <summary>
    ''' Scales the image to T by T pixels (32 by default) and builds the icon from the bitmap's
    ''' HICON.
    ''' </summary>
    Function ImageToIcon(ByVal Img As Image, Optional ByVal T As Byte = 32) As Icon
        Dim nIco As Bitmap
        nIco = New Bitmap(Img, T, T)
        ImageToIcon = Icon.FromHandle(nIco.GetHicon)
    End Function

    ''' <summary>
    ''' Returns the first address DNS gives, which may be IPv4 or IPv6 depending on the resolver; an
    ''' empty list leaves the result Nothing.
    ''' </summary>
    Public Function GetIP_FromHost(ByVal HostName As String) As String
        Dim HostAddresses As System.Net.IPAddress() = Dns.GetHostAddresses(HostName)
        If HostAddresses.Length > 0 Then
            Return HostAddresses(0).ToString
        End If
    End Function

    ''' <summary>
    ''' Maps an object type number to the INI section name that GetChineseName reads. ObjectID is a
    ''' String compared with numeric Case values, so VB converts it to a number ("3" matches Case
    ''' 3), and any number not listed falls back to the first section.
    ''' </summary>
    Public Function meGetObjectN(ByVal ObjectID As String) As String
        Select Case ObjectID
            Case 0
                Return ("基本")
            Case 1
                Return ("人员")
            Case 2
                Return ("单位")
            Case 3
                Return "资产"
            Case 4
                Return "物品"
            Case 5
                Return "档案"
            Case Else
                Return ("基本")
        End Select
    End Function
#Region "中英文互转"

    ''' <summary>
    ''' Two-way lookup between English table keys and their Chinese display names. Unrecognised
    ''' input returns the CATALOG display name, and the "no table" display name maps to "NOTABLE"
    ''' with no reverse entry.
    ''' </summary>
    Public Function meGetCN(ByVal RPEN As String) As String
        Select Case RPEN
            Case "CATALOG"
                Return "主记录"
            Case "CATEGORY"
                Return "子条目"
            Case "MAILTO"
                Return "邮送清单"
            Case "DAYBOOK"
                Return "批注清单"
            Case "BORROW"
                Return "借阅清单"
            Case "PAPERS"
                Return "份数清单"
            Case "HISTORY"
                Return "日志清单"
            Case "GOODSIN"
                Return "进货记录"
            Case "GOODSOUT"
                Return "出货记录"
            Case "FILES_EXT"
                Return "附件清单"
            Case "主记录"
                Return "CATALOG"
            Case "子条目"
                Return "CATEGORY"
            Case "邮送清单"
                Return "MAILTO"
            Case "批注清单"
                Return "DAYBOOK"
            Case "借阅清单"
                Return "BORROW"
            Case "份数清单"
                Return "PAPERS"
            Case "日志清单"
                Return "HISTORY"
            Case "进货记录"
                Return "GOODSIN"
            Case "出货记录"
                Return "GOODSOUT"
            Case "附件清单"
                Return "FILES_EXT"
            Case "不连接数据表"
                Return "NOTABLE"
            Case Else
                Return "主记录"
        End Select
    End Function
#End Region

#Region "获取表名"

    ''' <summary>
    ''' Gives the comma-separated column list for each detail table; "CATALOG", "CATEGORY" and any
    ''' other key return Nothing because there is no Case Else.
    ''' </summary>
    Function meGetTB(ByVal RPEN As String) As String
        Select Case RPEN
            Case "MAILTO"
                Return "MailID,CID,Batch,Sequence,Mode,MailType,Process,ProcessDesc,Address,Receiver,Zip,Tel,MailtoTime,Officer,IsAnswer,Days,Warning,Taken,ProcessState,Re_Time"
            Case "DAYBOOK"
                Return "ID,CID,Uid,Time,Process,Author,Address,Description,SendTo"
            Case "BORROW"
                Return "ID,CID,Sequence,Mode,Borrower,Address,Bo_Time,Bo_Officer,Ratifier,Re_Time,Re_Officer,Description"
            Case "PAPERS"
                Return "CID,Sequence,State,Borrower,BorrowID,Frequency,Description"
            Case "HISTORY"
                Return "ID,CID,Operation,UpdateUser,UpdateTime,Description"
            Case "GOODSIN"
                Return "ID,CID,InDate,Quantity,Officer,Description"
            Case "GOODSOUT"
                Return "ID,CID,OutDate,Quantity,GoodsUser,Officer,Description"
            Case "FILES_EXT"
                Return "CID,Sequence,Subject,Size,FileDate,Suffix,Mode"
        End Select
    End Function
    ''' <summary>
    ''' Reads key FieldName from the section that meGetObjectN gives for ObjType in the INI file
    ''' tPath. The caller must pass sIn already sized to at least 255 characters because it is the
    ''' API's buffer, and i receives the length returned; a missing key gives "".
    ''' </summary>
    Function GetChineseName(ByRef ObjType As Short, ByRef FieldName As String, ByRef sIn As String, ByRef tPath As String, ByRef i As Short) As String
        i = GetPrivateProfileString(meGetObjectN(ObjType), FieldName, "", sIn, 255, tPath)
        GetChineseName = sIn.Substring(0, i)
    End Function
#End Region

    ''' <summary>
    ''' Searches the window tree under mhwnd depth-first, descending into each child's descendants
    ''' before moving to its next sibling, for the first window whose title contains Fname, ignoring
    ''' case. It returns that handle or 0, and on a match it overwrites Fname with the matched
    ''' title, lower-cased and trimmed. For example, Fname "note" matching the title "Untitled -
    ''' Notepad" returns that window and leaves Fname as "untitled - notepad"; only the first 127
    ''' characters of a title are compared.
    ''' </summary>
    Function WinFindx(ByVal mhwnd As Integer, ByRef Fname As String) As Integer
        Dim Fresult As Integer
        Dim Flen As Integer
        Dim Fhendle As Integer
        Dim Fx As Integer
        Dim Flname As String
cycle:  Fhendle = FindWindowEx(mhwnd, Fx, Nothing, Nothing)
        If Fhendle > 0 Then
            Flname = Space(128)
            Flen = GetWindowText(Fhendle, Flname, 128)
            If Flen > 0 Then
                Flname = Flname.Substring(0, Flen).ToLower
                If Flname.IndexOf(Fname.ToLower) > -1 Then
                    Fresult = Fhendle
                    Fname = Trim(Flname)
                End If
            End If
            ' Searches this child's own descendants before moving on; Fx then holds the child just
            ' checked so FindWindowEx returns the next sibling after it.
            If Fresult = 0 Then Fresult = WinFindx(Fhendle, Fname)
            Fx = Fhendle
        End If

        If (Fhendle > 0) And (Fresult <= 0) Then GoTo cycle
        WinFindx = Fresult
    End Function

    ''' <summary>
    ''' Works only inside an ASP.NET request; outside one HttpContext.Current is Nothing and the
    ''' GetService call throws.
    ''' </summary>
    Public Function GetWorkerRequest() As HttpWorkerRequest
        Dim provider As IServiceProvider = HttpContext.Current
        Return CType(provider.GetService(GetType(HttpWorkerRequest)), HttpWorkerRequest)
    End Function

    ''' <summary>
    ''' Subclasses put their string arguments into m_vObj and set ProName. cmmEnd then sends them
    ''' through the shared service object, or through AToSer.RequestCls when a connection is given.
    ''' </summary>
    Public Class ClsTo_Zot
        Protected m_vObj() As String
        ''' <summary>
        ''' Shared by all instances, so setting ErrPath on one instance changes the log folder for
        ''' every instance.
        ''' </summary>
        Private Shared m_sErrPath As String
        Public Property ErrPath() As String
            Get
                Return m_sErrPath
            End Get
            Set(ByVal Value As String)
                m_sErrPath = Value
            End Set
        End Property

        ''' <summary>
        ''' Created once per process by whichever path runs first: SerConnect gives it a Timeout of
        ''' 1800000, cmmEnd gives it 10000, and neither changes the timeout afterwards.
        ''' </summary>
        Private Shared SerDb As SerZaltatro.SerZaltatro
        Public ReadOnly Property SerConnect() As SerZaltatro.SerZaltatro
            Get
                If SerDb Is Nothing Then
                    SerDb = New SerZaltatro.SerZaltatro
                    SerDb.Timeout = 1800000
                End If
                Return SerDb
            End Get
        End Property
        Protected ProName As String
        ''' <summary>
        ''' Returns the last table of the returned DataSet, a new empty DataTable when the set has
        ''' no tables, and Nothing when the call returned Nothing or failed. A failure is written
        ''' INI-style to ErrLog\Err_&lt;date&gt;.err under a section named by the current time, with
        ''' the date's slashes turned into hyphens so it forms a valid file name. Errors while
        ''' logging are ignored.
        ''' </summary>
        Protected Overloads Function cmmEnd(Optional ByRef SV As String = Nothing, Optional ByRef DB As String = Nothing, Optional ByRef cnn As SqlClient.SqlConnection = Nothing, Optional ByVal sta As Short = 0) As DataTable
            Try
                Dim ada As DataSet
                If cnn Is Nothing Then
                    If SerDb Is Nothing Then
                        SerDb = New SerZaltatro.SerZaltatro
                        SerDb.Timeout = 10000
                    End If
                    ada = SerDb.RequestCls(SV, DB, ProName, m_vObj, sta)
                Else
                    ada = AToSer.RequestCls(cnn, ProName, m_vObj, sta, m_sErrPath)
                End If
                If Not ada Is Nothing Then
                    If ada.Tables.Count > 0 Then
                        Return ada.Tables(ada.Tables.Count - 1)
                    Else
                        Return New DataTable
                    End If
                End If
            Catch ex As Exception
                Try
                    If m_sErrPath = "" Then m_sErrPath = Application.StartupPath + "\ErrLog"
                    If Not Directory.Exists(m_sErrPath) Then Directory.CreateDirectory(m_sErrPath)
                    WritePrivateProfileStringw(Now, "连接断开或者存储过程" & ProName & "错误", Err.Description + vbCrLf, m_sErrPath + "\Err_" & Now.ToShortDateString.Replace("/", "-") & ".err")
                Catch ex1 As Exception
                End Try
            End Try
        End Function

    End Class
    ''' <summary>
    ''' Uses two argument slots, operator id and password; each falls back to UInf while unset.
    ''' ReDim without Preserve in these constructors only replaces an array that holds nothing yet,
    ''' since MyBase.New runs first and stores no values.
    ''' </summary>
    Public Class ClsTo_Yot
        Inherits ClsTo_Zot
        Sub New()
            MyBase.New()
            ReDim m_vObj(1)
        End Sub
        Public Property OperationUid() As Integer
            Get
                If m_vObj(0) Is Nothing Then Return UInf.UsrID Else Return CType(m_vObj(0), Integer)
            End Get
            Set(ByVal Value As Integer)
                m_vObj(0) = CType(Value, String)
            End Set
        End Property
        Public Property Password() As String
            Get
                If m_vObj(1) Is Nothing Then Return UInf.UsrPsw Else Return m_vObj(1)
            End Get
            Set(ByVal Value As String)
                m_vObj(1) = Value
            End Set
        End Property

        Protected Overloads Function cmmEnd(Optional ByRef SV As String = Nothing, Optional ByRef DB As String = Nothing, Optional ByRef cnn As SqlClient.SqlConnection = Nothing, Optional ByVal sta As Short = 0) As DataTable
            ' Copies the UInf values into the slots only when they are unset, so values set on the
            ' instance win. The copy sticks, so later changes to UInf no longer reach this
            ' instance.
            If m_vObj(0) Is Nothing Then m_vObj(0) = CType(UInf.UsrID, String)
            If m_vObj(1) Is Nothing Then m_vObj(1) = UInf.UsrPsw
            Return MyBase.cmmEnd(SV, DB, cnn, sta)
        End Function
    End Class
    Public Class ClsTo_Xot
        Inherits ClsTo_Yot
        Sub New()
            MyBase.New()
            ReDim m_vObj(2)
        End Sub
        ''' <summary>
        ''' Slot 2, stored as text like the other arguments; reading it before it is set converts
        ''' Nothing to 0.
        ''' </summary>
        Public Property CID() As Integer
            Get
                Return CType(m_vObj(2), Integer)
            End Get
            Set(ByVal Value As Integer)
                m_vObj(2) = CType(Value, String)
            End Set
        End Property
    End Class
    ''' <summary>
    ''' cmmStar creates the command and subclasses append their leading parameters, after which the
    ''' caller adds its own. S and E passed to cmmEnd count the caller's own parameters from 0, and
    ''' each subclass shifts them past what it added. For ClsAcNec, cmmEnd(dt, 0, 1) becomes 1..2 in
    ''' ClsAcNew and 3..4 here, which are the caller's first two parameters. The default S=1, E=0 is
    ''' an empty range, so no parameters are touched.
    ''' </summary>
    Public Class ClsAcNex
        Protected cmmdata As SqlClient.SqlCommand
        ''' <summary>
        ''' Shared by every ClsAc instance: True makes ClsAcNew's OperationUid and Password use the
        ''' shared fields, False makes them per-instance. It also gates the closed-connection
        ''' message in cmmEnd.
        ''' </summary>
        Protected Shared m_ShareUidnPsw As Boolean = True

        ''' <summary>
        ''' Shared by all instances, it serves both as CommandTimeout in seconds and as a state
        ''' flag. At 500, queries run normally; after a failure on a closed connection it becomes
        ''' 300, and from then on every DataTable cmmEnd skips Fill and returns an empty table with
        ''' a single "No" column.
        ''' </summary>
        Protected Shared tDelay As Short = 500
        Private Sub ToNothing(ByVal cmmdata As SqlClient.SqlCommand, ByVal objDA As SqlClient.SqlDataAdapter, ByVal daTable As DataTable)
            Try
                Dim i As Byte
                Dim sSection As String = Now
                Dim sINIFile As String
                sINIFile = Application.StartupPath + "\ErrLog"
                If Not Directory.Exists(sINIFile) Then Directory.CreateDirectory(sINIFile)
                sINIFile = sINIFile & "\Err_" & Now.ToShortDateString.Replace("/", "-") & ".ini"
                If Not cmmdata.Connection Is Nothing Then
                    WritePrivateProfileStringw(sSection, "服务器", cmmdata.Connection.DataSource, sINIFile)
                    WritePrivateProfileStringw(sSection, "数据库", cmmdata.Connection.Database, sINIFile)
                End If
                For i = 0 To cmmdata.Parameters.Count - 1
                    If IsDBNull(cmmdata.Parameters(i).Value) = True Then
                        WritePrivateProfileStringw(sSection, cmmdata.Parameters(i).ParameterName, "<Null>", sINIFile)
                    ElseIf cmmdata.Parameters(i).ParameterName = "@Pslwd" Then
                        WritePrivateProfileStringw(sSection, cmmdata.Parameters(i).ParameterName, "******", sINIFile)
                    ElseIf cmmdata.Parameters(i).SqlDbType <> SqlDbType.Image Then
                        WritePrivateProfileStringw(sSection, cmmdata.Parameters(i).ParameterName, cmmdata.Parameters(i).Value, sINIFile)
                    End If
                Next
                WritePrivateProfileStringw(sSection, "存储过程" & cmmdata.CommandText & "错误", Err.Description + vbCrLf, sINIFile)
            Catch ex As Exception
            End Try
            If Not objDA Is Nothing Then objDA.Dispose()
            If Not cmmdata Is Nothing Then cmmdata.Dispose()
            If Not daTable Is Nothing Then daTable.Dispose()
        End Sub
        ''' <summary>
        ''' The connection is not opened here. Fill in the DataTable cmmEnd opens and closes a
        ''' closed connection by itself, but ExecuteNonQuery in the Integer cmmEnd needs it already
        ''' open.
        ''' </summary>
        Protected Sub cmmStar(ByRef cnndata As SqlClient.SqlConnection, ByRef SName As String)
            cmmdata = New SqlClient.SqlCommand(SName, cnndata)
            cmmdata.CommandTimeout = tDelay
            cmmdata.CommandType = CommandType.StoredProcedure
        End Sub
        ''' <summary>
        ''' Replaces Nothing with DBNull for parameters S through E inclusive, because ADO.NET does
        ''' not send a parameter whose Value is Nothing and the procedure would then report it as
        ''' missing. The loop does nothing when S is greater than E.
        ''' </summary>
        Private Sub cmmMod(ByVal S As Byte, ByVal E As Byte)
            Dim i As Byte
            For i = S To E
                If cmmdata.Parameters(i).Value Is Nothing Then cmmdata.Parameters(i).Value = DBNull.Value
            Next
        End Sub
        ''' <summary>
        ''' Fills only while tDelay is 500 and returns the last result set. If the call fails on a
        ''' closed connection while sharing is on, it shows a message once and switches tDelay to
        ''' 300. On any failure the error is logged and the objects are disposed, and dbVal keeps
        ''' the reference the caller passed in unless tDelay is 300, in which case it receives the
        ''' empty "No" table.
        ''' </summary>
        Protected Overloads Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Dim Ds As New DataSet
            Dim objDA As SqlClient.SqlDataAdapter
            cmmMod(S, E)
            objDA = New SqlClient.SqlDataAdapter(cmmdata)
            Try
                If tDelay = 500 Then
                    objDA.Fill(Ds)
                    dbVal = Ds.Tables(Ds.Tables.Count - 1)
                End If
            Catch
                If cmmdata.Connection.State = ConnectionState.Closed And m_ShareUidnPsw = True Then
                    MessageBox.Show("SQL数据库连接已关闭,请打开连接再重新登陆系统！")
                    tDelay = 300
                End If
                ToNothing(cmmdata, objDA, dbVal)
            End Try
            If tDelay = 300 Then
                dbVal = New DataTable
                dbVal.Columns.Add("No")
            End If
        End Sub
        ''' <summary>
        ''' Returns ExecuteNonQuery's affected-row count, which is -1 when the procedure suppresses
        ''' row counts. On failure dbVal keeps its prior value and the error is logged.
        ''' </summary>
        Protected Overloads Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            Try
                cmmMod(S, E)
                dbVal = cmmdata.ExecuteNonQuery
            Catch
                ToNothing(cmmdata, Nothing, Nothing)
            End Try
        End Sub
    End Class
    Public Class ClsAcNew
        Inherits ClsAcNex
        ''' <summary>
        ''' Used while sharing is on: setting OperationUid to 7 on any instance makes every instance
        ''' report 7. The n_ fields are used only after sharing is switched off, and they start at 0
        ''' and Nothing.
        ''' </summary>
        Protected Shared m_iOperationUId As Integer
        Protected Shared m_sPassword As String
        Public Property OperationUid() As Integer
            Get
                Return IIf(m_ShareUidnPsw, m_iOperationUId, n_iOperationUID)
            End Get
            Set(ByVal Value As Integer)
                If m_ShareUidnPsw Then
                    m_iOperationUId = Value
                Else
                    n_iOperationUID = Value
                End If
            End Set
        End Property
        Public Property Password() As String
            Get
                Return IIf(m_ShareUidnPsw, m_sPassword, n_sPassword)
            End Get
            Set(ByVal Value As String)
                If m_ShareUidnPsw Then
                    m_sPassword = Value
                Else
                    n_sPassword = Value
                End If
            End Set
        End Property
        Protected Overloads Sub cmmStar(ByRef cnndata As SqlClient.SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            ' The order and count of these two parameters must match the shift of 2 in this
            ' class's cmmEnd, or the wrong parameters would be nulled.
            cmmdata.Parameters.Add("@OperationUid", SqlDbType.Int).Value = OperationUid
            cmmdata.Parameters.Add("@Pslwd", SqlDbType.VarChar).Value = Password
        End Sub
        Private n_iOperationUID As Integer
        Private n_sPassword As String
        Protected Overloads Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
        Protected Overloads Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 2, E + 2)
        End Sub
    End Class
    Public Class ClsAcNec
        Inherits ClsAcNew
        Protected m_iCID As Integer
        Public Property CID() As Integer
            Get
                Return m_iCID
            End Get
            Set(ByVal Value As Integer)
                m_iCID = Value
            End Set
        End Property

        Protected Overloads Sub cmmStar(ByRef cnndata As SqlClient.SqlConnection, ByRef SName As String)
            MyBase.cmmStar(cnndata, SName)
            cmmdata.Parameters.Add("@CID", SqlDbType.Int).Value = m_iCID
        End Sub
        Protected Overloads Sub cmmEnd(ByRef dbVal As DataTable, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
        Protected Overloads Sub cmmEnd(ByRef dbVal As Integer, Optional ByVal S As Byte = 1, Optional ByVal E As Byte = 0)
            MyBase.cmmEnd(dbVal, S + 1, E + 1)
        End Sub
    End Class
    ''' <summary>
    ''' Exposes the shared switch. Changing it affects every ClsAc instance at once and also changes
    ''' which fields ClsAcNew reads.
    ''' </summary>
    Public Class ClsAcSetShareUidnPsw
        Inherits ClsAcNex
        '独立修改登入密码
        Public Property ShareUidnPsw() As Boolean
            Get
                Return m_ShareUidnPsw
            End Get
            Set(ByVal Value As Boolean)
                m_ShareUidnPsw = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The constructor checks GDBH first: two special values choose icons 3 and 4, and the suffix
    ''' is then ignored (Kind stays 0). Otherwise the Suffix chooses the icon. Icons above 11 use
    ''' the next index when selected, so "#Category" shows 16 and 17, and "#OrgCategory" with Mode
    ''' 50 shows 14 and 15. An unknown suffix leaves ImageIndex at its default of -1.
    ''' </summary>
    Public Class Cls_TaNode
        Inherits System.Windows.Forms.TreeNode
        Private i_Mode As Byte
        Private i_Kind As Byte
        Private i_PID As Integer
        Private i_CID As Integer
        Private s_Suffix As String
        Private s_Subject As String
        Public Sub New(ByRef Subject As String, Optional ByVal Mode As Byte = 1, Optional ByVal Suffix As String = "", Optional ByVal GDBH As String = "")
            MyBase.New(Subject)
            Select Case GDBH
                Case "mireMexOrg"
                    Me.ImageIndex = 3
                Case "mireMexUser"
                    Me.ImageIndex = 4
                Case Else
                    Select Case Suffix
                        Case "#AllNet"
                            Me.ImageIndex = 0
                            i_Kind = 10
                            ' Only "#AllNet" nodes get their placeholder at construction;
                            ' RefreshTreeNode adds one to the other kinds it creates.
                            Me.Nodes.Add(New TreeNode("dummynode"))
                        Case "#Server"
                            Me.ImageIndex = 1
                            i_Kind = 11
                        Case "#Db"
                            Me.ImageIndex = 2
                        Case "#Tpls"
                            Me.ImageIndex = 5
                        Case "#OtherFieldTpls"
                            Me.ImageIndex = 6
                        Case "#FileTpls"
                            Me.ImageIndex = 7
                        Case "#CategoryTpls"
                            Me.ImageIndex = 8
                        Case "#RptTpls"
                            Me.ImageIndex = 9
                        Case "#RecycleBin"
                            Me.ImageIndex = 10
                            ' The recycle-bin node gets a fixed text, and an archive node shows
                            ' its archive number; Subject still keeps the text that was passed in.
                            Me.Text = "回收站"
                        Case "#OrgCategory"
                            Me.ImageIndex = 12
                            If Mode = 50 Then Me.ImageIndex = 14
                        Case "#Category"
                            Me.ImageIndex = 16
                            Me.ToolTipText = "普通类"
                        Case "#Folder"
                            Me.ImageIndex = 18
                            Me.ToolTipText = "文件夹"
                        Case "#Archive"
                            Me.ImageIndex = 20
                            Me.ToolTipText = "案卷目录"
                            Me.Text = GDBH
                    End Select
            End Select
            If Me.ImageIndex > 11 Then
                Me.SelectedImageIndex = Me.ImageIndex + 1
            Else
                Me.SelectedImageIndex = Me.ImageIndex
            End If
            Me.s_Subject = Subject
            Me.i_Mode = Mode
            Me.s_Suffix = Suffix
        End Sub

        ''' <summary>
        ''' SV, DB and UID are the server, database and operator id that RefreshTreeNode uses for
        ''' its data calls when this node's children are loaded.
        ''' </summary>
        Private s_sSV As String
        Public Property SV() As String
            Get
                Return s_sSV
            End Get
            Set(ByVal Value As String)
                s_sSV = Value
            End Set
        End Property

        Private s_sDB As String
        Public Property DB() As String
            Get
                Return s_sDB
            End Get
            Set(ByVal Value As String)
                s_sDB = Value
            End Set
        End Property

        Private m_iUID As Integer
        Public Property UID() As Integer
            Get
                Return m_iUID
            End Get
            Set(ByVal Value As Integer)
                m_iUID = Value
            End Set
        End Property

        Public Property Mode() As Byte
            Get
                Return Me.i_Mode
            End Get
            Set(ByVal Value As Byte)
                i_Mode = Value
            End Set
        End Property
        Public Property PID() As Integer
            Get
                Return Me.i_PID
            End Get
            Set(ByVal Value As Integer)
                i_PID = Value
            End Set
        End Property
        Public Property CID() As Integer
            Get
                Return Me.i_CID
            End Get
            Set(ByVal Value As Integer)
                i_CID = Value
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return Me.s_Suffix
            End Get
            Set(ByVal Value As String)
                s_Suffix = Value
            End Set
        End Property
        Public Property Subject() As String
            Get
                Return Me.s_Subject
            End Get
            Set(ByVal Value As String)
                s_Subject = Value
            End Set
        End Property
        Public Property Kind() As Byte
            Get
                Return Me.i_Kind
            End Get
            Set(ByVal Value As Byte)
                i_Kind = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' A COM interface identified by this GUID and based on IUnknown; its methods fill the vtable
    ''' in declaration order, so they must not be reordered.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("CB5BDC81-93C1-11CF-8F20-00805F2CD064"), _
     System.Runtime.InteropServices.InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IObjectSafety

        Sub GetInterfaceSafetyOptions(ByVal riid As Int32, ByRef pdwSupportedOptions As Int32, ByRef pdwEnabledOptions As Int32)
        'ActiveX安全性
        Sub SetInterfaceSafetyOptions(ByVal riid As Int32, ByVal dwOptionsSetMask As Int32, ByVal dwEnabledOptions As Int32)

    End Interface
    ''' <summary>
    ''' The bits of a right code (Cls_GetRight): the owner's right, then the same right for anyone.
    ''' </summary>
    Public Enum bit
        ''' <summary>
        ''' Each value is a distinct power of two, so rights combine with Or and are tested with
        ''' And; for example, 2 Or 8 gives 10.
        ''' </summary>
        c = 1
        r = 2
        ac = 4
        ar = 8
        [new] = 16
        anew = 32
        w = 64
        aw = 256
        brow = 1024
        ORead = 8192
        OWrite = 16384
    End Enum
End Module
