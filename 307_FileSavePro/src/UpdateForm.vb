' Windows form that copies document bodies and attachments between database tables and a
' file-server directory, chosen through a category tree. After a login dialog, the load handler
' reads the storage mode and root directory from system parameters and builds the tree lazily,
' each category node carrying a placeholder child until RefreshTreeNode loads its real children.
' SendData picks a direction, locks the UI and calls DfsMisTNode, which walks categories depth
' first, runs FileDirToDo on each row and shows one progress bar per depth. Status and error text
' go through lstAdd into a capped list. The shared module Pub3HmisToZenteNia carries the
' connection, these controls and the fsDir and gSysP helpers between methods, so their properties
' must be set just before each call that reads them.
Imports System.Windows.Forms
Imports ClsMode
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO

Public Class UpdateForm

    Dim i As Integer

    '获取分类对象
    Dim cOrgCate As New Cls_GetOrgCategory

    '打开分类
    Dim cOpenCate As New Cls_OpenCategory

    '获取路径
    Dim GetPath As New Cls_GetPath

    '获取文件列表
    Dim GetFL As New Cls_GetFileList
    ''' <summary>
    ''' Fetches one stored body or attachment; CID, ID and TableName are set before each
    ''' GetFileContent call, with ID being the position in the file list (0 reads from Files, any
    ''' other position from Files_Ext).
    ''' </summary>
    Dim GetFC As New Cls_GetFileContent

    ''' <summary>
    ''' One progress panel per tree depth, indexed by depth; DfsMisTNode grows the array and reuses
    ''' panels across runs.
    ''' </summary>
    Dim pPros() As PanPross


    ''' <summary>
    ''' Running sequence appended, padded to six digits, to the timestamp in generated recid and
    ''' file_id values, so that two rows made in the same second still differ; DfsMisTNode resets it
    ''' to 0 once it passes 900000.
    ''' </summary>
    Dim Smx As Integer

    ''' <summary>
    ''' Target row that the Update_ methods fill field by field; it must refer to a row of the right
    ''' table before any of them runs.
    ''' </summary>
    Dim daRow As DataRow

    ''' <summary>
    ''' Count of bodies and attachments handled in the current run, shown in the summary message at
    ''' the end of SendData.
    ''' </summary>
    Dim nMoved As Integer

    ''' <summary>
    ''' Settings dialog, created on first use and kept for later openings.
    ''' </summary>
    Private MySysSetForm As SysSetForm

    ''' <summary>
    ''' Publishes the tree, list and path label on the shared module, so lstAdd and the traversal
    ''' methods reach these controls through Pub3HmisToZenteNia rather than directly.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Pub3HmisToZenteNia.TreeM = TmisView
        Pub3HmisToZenteNia.ListV = LstView
        Pub3HmisToZenteNia.LabPH = LabPath
    End Sub

    Public Sub lstAdd(Optional ByVal sT As String = "")
        ' Holds at most 101 lines: at 101 items the oldest is dropped before the add, so the count
        ' returns to 101.
        If Pub3HmisToZenteNia.ListV.Items.Count > 100 Then
            Pub3HmisToZenteNia.ListV.Items.RemoveAt(0)
        End If
        Pub3HmisToZenteNia.ListV.Items.Add(sT)
        Pub3HmisToZenteNia.ListV.SelectedIndex = Pub3HmisToZenteNia.ListV.Items.Count - 1
        ' Only text whose first character is "!" also pops up a message box; a "!" elsewhere, as
        ' in the missing-path warning, only goes to the list.
        If sT.IndexOf("!"c) = 0 Then
            MessageBox.Show(sT, "警告提示")
        End If
    End Sub
    '正文存放方式
    Private Function ReshGroup1() As Boolean
        '读取系统参数，避免使用内存中的SysCfg
        '存储方式1、文件系统，0、数据库

        Dim s As String
        ' GetSysPara reads whichever parameter name is currently in SysPara, so the name must be
        ' set before each read.
        Pub3HmisToZenteNia.gSysP.SysPara = "FileSysSW"
        s = Pub3HmisToZenteNia.gSysP.GetSysPara(Pub3HmisToZenteNia.cnQuatatix)

        ReshGroup1 = False

        ' Any casing of "ON" selects file-server storage; every other value, including empty,
        ' means database storage. The asterisk marks the active mode, and only the "ON" case
        ' returns True.
        If s.ToUpper = "ON" Then
            Label5.Text = "＊文件服务器"
            Label6.Text = "数据库"
            ReshGroup1 = True
        Else
            Label5.Text = "文件服务器"
            Label6.Text = "＊数据库"
            ReshGroup1 = False
        End If

        Pub3HmisToZenteNia.gSysP.SysPara = "FileSysDir"
        ' The directory read here goes into the shared zdPath, which FileDirToDo prefixes to every
        ' stored relative FileDir.
        Pub3HmisToZenteNia.zdPath = Pub3HmisToZenteNia.gSysP.GetSysPara(Pub3HmisToZenteNia.cnQuatatix)

        Label7.Text = "文件服务器总路径：" & Pub3HmisToZenteNia.zdPath

        ' An empty root directory leaves the controls as they are and logs nothing.
        If Pub3HmisToZenteNia.zdPath = "" Then

        Else
            Dim dif As DirectoryInfo = New DirectoryInfo(Pub3HmisToZenteNia.zdPath)
            If dif.Exists() = True Then
                ' Controls are enabled only when the configured directory exists on disk; the
                ' folder button additionally requires the file-server option.
                AllEnable(True)
                butGetPath.Enabled = RadioButton1.Checked
                txtDirPath.Text = Pub3HmisToZenteNia.zdPath
            Else
                lstAdd("正文存放路径" & Pub3HmisToZenteNia.zdPath & "不存在,请重新选择!")
            End If
        End If
    End Function

    Private Sub UpdateForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fLogin As New LoginForm

        ' isOk is read after Dispose, which works because it is an ordinary member of the form
        ' object rather than a control.
        fLogin.ShowDialog()
        fLogin.Dispose()

        If fLogin.isOk = False Then
            WindowState = FormWindowState.Minimized
            Application.Exit()
            Exit Sub
        End If

        ' Both helpers are created only after a successful login, and before ReshGroup1, which
        ' needs gSysP.
        Pub3HmisToZenteNia.fsDir = New Cls_FilesDirInfo
        Pub3HmisToZenteNia.gSysP = New Cls_GetSysPara

        Label2.Text = "服务器：" & Pub3HmisToZenteNia.cnQuatatix.DataSource
        Label3.Text = "数据库：" & Pub3HmisToZenteNia.cnQuatatix.Database

        RadioButton1.Checked = ReshGroup1()
        ' No name is set here, so this rereads the "FileSysDir" parameter that ReshGroup1 left in
        ' SysPara; moving the call before ReshGroup1 would read a different parameter.
        txtDirPath.Text = Pub3HmisToZenteNia.gSysP.GetSysPara(Pub3HmisToZenteNia.cnQuatatix)

        ' The "#Db" suffix marks the root, for which RefreshTreeNode loads top-level categories
        ' instead of opening a category by CID.
        Dim oNode As New Cls_TaNode(Pub3HmisToZenteNia.cnQuatatix.Database, 1, "#Db")
        Pub3HmisToZenteNia.TreeM.Nodes.Add(oNode)
        oNode = RefreshTreeNode(oNode)
        ' RefreshTreeNode returns the root itself when no child was added, and the root has no
        ' parent, so a Nothing parent means no categories were read.
        If oNode.Parent Is Nothing Then
            lstAdd("读取3Hmis数据库初始化失败，请检查连接！")
            Exit Sub
        End If
        oNode.Parent.Expand()
        lstAdd("初始化3Hmis树视图成功！")

        Pub3HmisToZenteNia.TreeM.SelectedNode = Pub3HmisToZenteNia.TreeM.Nodes.Item(0)
        lstAdd("...")
    End Sub

    '刷新树
    Private Function RefreshTreeNode(ByVal PaNode As Cls_TaNode) As Cls_TaNode
        ' Rebuilds PaNode's children from the database and returns its first child, or PaNode
        ' itself when no child qualifies.
        Dim ChildOrgCate As DataTable

        ' Existing children, including the placeholder, are cleared inside BeginUpdate/EndUpdate
        ' so the tree redraws once after all nodes are added.
        PaNode.TreeView.BeginUpdate()
        PaNode.Nodes.Clear()
        If PaNode.Suffix = "#Db" Then
            ChildOrgCate = cOrgCate.GetOrgCategory(Pub3HmisToZenteNia.cnQuatatix)
        Else
            cOpenCate.CID = PaNode.CID
            ChildOrgCate = cOpenCate.OpenCategory(Pub3HmisToZenteNia.cnQuatatix)
        End If

        If ChildOrgCate Is Nothing = False Then
            Dim i As Int16

            For i = 0 To ChildOrgCate.Rows.Count - 1
                Dim da As DataRow = ChildOrgCate.Rows(i)
                ' Only rows whose Suffix starts with "#" become nodes, and template and
                ' recycle-bin categories are left out; rows without "#" are plain entries, never
                ' shown in the tree.
                If da("Suffix").ToString.IndexOf("#"c) = 0 And da("Suffix") <> "#Tpls" _
                    And da("Suffix") <> "#RecycleBin" Then
                    ' A null mode defaults to 1. IIf evaluates both branches, but da("mode") can
                    ' be read even when it is DBNull.
                    Dim sMode As Byte = IIf(da("mode") Is DBNull.Value, 1, da("mode"))
                    Dim sNode As New Cls_TaNode(da("Subject"), sMode, da("Suffix"))
                    sNode.PID = PaNode.CID
                    sNode.CID = CInt(da("ID"))
                    sNode.Kind = CByte(da("Kind"))
                    ' The "superwuyongxian" placeholder makes the node expandable; BeforeExpand
                    ' treats it as "children not loaded yet".
                    sNode.Nodes.Add(New Cls_TaNode("superwuyongxian", 1, ""))
                    ' Archive categories with an ArchiveNo are labelled by that number instead of
                    ' their subject.
                    If da("Suffix") = "#Archive" AndAlso Not IsDBNull(da("ArchiveNo")) Then
                        sNode.Text = CStr(da("ArchiveNo"))
                    End If
                    PaNode.Nodes.Add(sNode)
                End If
                da = Nothing
            Next
            ChildOrgCate.Dispose()
        End If
        PaNode.TreeView.EndUpdate()
        If PaNode.FirstNode Is Nothing Then
            RefreshTreeNode = PaNode
        Else
            RefreshTreeNode = PaNode.FirstNode
        End If
    End Function

    Private Sub TmisView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TmisView.AfterSelect
        Dim tNode As Cls_TaNode = e.Node
        ' Every selection reloads the node's children, so the tree reflects the database at the
        ' moment of clicking.
        LabCID.Text = "ID=" & tNode.CID
        LabPathAll.Text = LabPathleft.Text & tNode.FullPath
        RefreshTreeNode(tNode)
    End Sub

    Private Sub TmisView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TmisView.BeforeExpand
        Dim tNode As Cls_TaNode = e.Node
        ' Children are loaded on expansion only when the node has none or still holds the
        ' placeholder; already-loaded children are kept.
        If tNode.FirstNode Is Nothing Then
            RefreshTreeNode(tNode)
        ElseIf tNode.FirstNode.Text = "superwuyongxian" Then
            RefreshTreeNode(tNode)
        End If
    End Sub
    Private Sub butGetPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butGetPath.Click
        ' The picker starts in the application folder; cancelling keeps the current path.
        Foldlog.SelectedPath = Application.StartupPath
        If Foldlog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        txtDirPath.Text = Foldlog.SelectedPath
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' The shared connection is closed before the form, if one was ever created.
        If (Pub3HmisToZenteNia.cnQuatatix Is Nothing) = False Then
            Pub3HmisToZenteNia.cnQuatatix.Close()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads each body and attachment of category CID and writes it as a file under
    ''' txtDirPath\tablename\fTime\, recording its metadata in daRow.
    ''' </summary>
    Private Function Update_isfiles(ByVal tablename As String, ByVal CID As Integer, ByVal RECID As String, ByVal fTime As String) As Integer
        GetFL.CID = CID
        Dim dt As DataTable = GetFL.GetFileList(Pub3HmisToZenteNia.cnQuatatix)
        If dt Is Nothing = False Then
            Dim i As Int16
            GetFC.CID = CID
            For i = 0 To dt.Rows.Count - 1
                ' Each file has its own Try, so one failed file is logged and the loop goes on
                ' with the next.
                Try
                    GetFC.ID = i
                    GetFC.TableName = IIf(i = 0, "Files", "Files_Ext")
                    Dim ObjDt = GetFC.GetFileContent(Pub3HmisToZenteNia.cnQuatatix)
                    If ObjDt Is Nothing = False AndAlso ObjDt.Rows.Count > 0 AndAlso ObjDt.Rows(0)("Content") Is DBNull.Value = False Then
                        Dim buf As Byte() = ObjDt.Rows(0)("Content")
                        If buf.Length > 0 Then
                            ' Example: with Smx at 42 the id is the current yyyyMMddHHmmss stamp
                            ' followed by "000042"; Smx then moves on so the next file gets
                            ' 000043.
                            daRow("file_id") = Now.ToString("yyyyMMddHHmmss") & Smx.ToString("000000")
                            Smx += 1
                            daRow("tble_name") = tablename
                            daRow("field_name") = "recid"
                            daRow("rec_id") = RECID
                            ' A null subject becomes "附件"; the suffix, such as ".doc", is appended
                            ' to form the file name.
                            daRow("file_name") = IIf(dt.Rows(i)("Subject") Is DBNull.Value, "附件", dt.Rows(i)("Subject")) & dt.Rows(i)("Suffix")
                            daRow("page_no") = i + 1
                            ' Drops the suffix's first character, so ".doc" gives "doc"; an empty
                            ' suffix makes Substring throw, which the Catch logs.
                            daRow("file_type") = dt.Rows(i)("Suffix").ToString.Substring(1)
                            ' Size is in whole kilobytes, rounded down, with a minimum of 1: 500
                            ' bytes gives 1 and 5000 bytes gives 4.
                            daRow("file_len") = IIf(buf.Length \ 1024 = 0, 1, buf.Length \ 1024)
                            daRow("file_loc") = "\" & tablename & "\" & fTime & "\"
                            daRow("user_id") = "ISA"
                            daRow("user_name") = "超级用户"
                            daRow("zip_type") = 1
                            daRow("encrypt_type") = 1
                            daRow("os_position") = txtDirPath.Text
                            daRow("os_type") = 1

                            ' Full path is root + "\table\date\" + file_id + suffix; the directory
                            ' is created on demand.
                            Dim f As New FileInfo(txtDirPath.Text & daRow("file_loc") & daRow("file_id") & dt.Rows(i)("Suffix"))
                            If f.Directory.Exists = False Then
                                f.Directory.Create()
                            End If
                            ' FileMode.Create truncates an existing file, so the new content
                            ' replaces it rather than being appended.
                            Dim fstr As FileStream = f.Open(FileMode.Create, FileAccess.Write)
                            Try
                                fstr.Position = 0
                                fstr.Write(buf, 0, buf.Length)
                                fstr.Flush()
                            Finally
                                fstr.Close()
                            End Try
                        End If
                        ObjDt.Dispose()
                        buf = Nothing
                    End If
                Catch ex As Exception
                    lstAdd("转正文错误:" & Err.Description)
                End Try
            Next
        End If
    End Function
    ''' <summary>
    ''' Copies one source entry row into daRow for file_table, then copies its bodies and
    ''' attachments with the new recid.
    ''' </summary>
    Private Function Update_file_table(ByRef MsRow As DataRow) As Boolean
        Try
            ' recid is assigned first because Update_isfiles later stamps the same value into each
            ' attachment's rec_id.
            daRow("recid") = "recid" & Now.ToString("yyyyMMddHHmmss") & Smx.ToString("000000")
            Smx += 1
            daRow("file_time") = CDate(MsRow("filedate")).ToShortDateString
            If Not IsDBNull(MsRow("bgqx")) Then
                ' Retention codes 0 and 1 both map to 永久; any code outside 0 to 8 leaves retention
                ' unassigned.
                Select Case MsRow("bgqx").ToString
                    Case 0
                        daRow("retention") = "永久"
                    Case 1
                        daRow("retention") = "永久"
                    Case 2
                        daRow("retention") = "长期"
                    Case 3
                        daRow("retention") = "短期"
                    Case 4
                        daRow("retention") = "25年"
                    Case 5
                        daRow("retention") = "15年"
                    Case 6
                        daRow("retention") = "10年"
                    Case 7
                        daRow("retention") = "5年"
                    Case 8
                        daRow("retention") = "3年"
                End Select
            End If
            daRow("security_class") = IIf(IsDBNull(MsRow("mj")), "", MsRow("mj"))
            daRow("note") = IIf(IsDBNull(MsRow("description")), "", MsRow("description"))
            daRow("doc_no") = IIf(IsDBNull(MsRow("tag")), "", MsRow("tag"))
            daRow("responsibleby") = IIf(IsDBNull(MsRow("author")), "", MsRow("author"))
            daRow("maintitle") = MsRow("subject")
            daRow("archive_ctg_no") = IIf(IsDBNull(MsRow("flh")), "", MsRow("flh"))
            ' Missing page counts default to 1; other missing text fields become empty strings.
            daRow("quantity") = IIf(IsDBNull(MsRow("pages")), 1, MsRow("pages"))
            daRow("file_level") = IIf(IsDBNull(MsRow("emergency")), "", MsRow("emergency"))
            daRow("created_date") = CDate(MsRow("filedate")).ToString("yyyyMMdd")
            daRow("file_kinds") = IIf(IsDBNull(MsRow("geogid")), "", MsRow("geogid"))
            '处理正文和附件
            Update_isfiles("file_table", MsRow("ID"), daRow("recid"), CDate(MsRow("filedate")).ToString("yyyyMMdd"))
        Catch ex As Exception
            lstAdd("转文件条目错误:" & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Copies one archive row into daRow as a document-archive folder, with ArchiveNo as the folder
    ''' number.
    ''' </summary>
    Private Function Update_folder_description_ws(ByRef MsRow As DataRow) As Boolean
        Try
            daRow("recid") = "recid" & Now.ToString("yyyyMMddHHmmss") & Smx.ToString("000000")
            daRow("folder_no") = IIf(IsDBNull(MsRow("ArchiveNo")), "", MsRow("ArchiveNo"))
            ' Without a subject the title falls back to the folder number just assigned.
            daRow("maintitle") = IIf(IsDBNull(MsRow("subject")), daRow("folder_no"), MsRow("subject"))
            daRow("object_quantity") = IIf(IsDBNull(MsRow("quantity")), 1, MsRow("quantity"))
            daRow("quantity") = IIf(IsDBNull(MsRow("pages")), 1, MsRow("pages"))
            If Not IsDBNull(MsRow("bgqx")) Then
                Select Case MsRow("bgqx").ToString
                    Case 0
                        daRow("retention") = "永久"
                    Case 1
                        daRow("retention") = "永久"
                    Case 2
                        daRow("retention") = "长期"
                    Case 3
                        daRow("retention") = "短期"
                    Case 4
                        daRow("retention") = "25年"
                    Case 5
                        daRow("retention") = "15年"
                    Case 6
                        daRow("retention") = "10年"
                    Case 7
                        daRow("retention") = "5年"
                    Case 8
                        daRow("retention") = "3年"
                End Select
            End If
            daRow("security_class") = IIf(IsDBNull(MsRow("mj")), "", MsRow("mj"))
            daRow("archive_ctg_no") = IIf(IsDBNull(MsRow("flh")), "", MsRow("flh"))
            ' Filing year and the compiled date both come from filedate, so a row without filedate
            ' raises here and is logged by the Catch.
            daRow("filing_year") = CDate(MsRow("filedate")).Year
            daRow("bzrq") = CDate(MsRow("filedate")).ToShortDateString()
            daRow("doc_start_time") = IIf(IsDBNull(MsRow("filedate")), Now.ToShortDateString, CDate(MsRow("filedate")).ToString("yyyyMMdd"))
            daRow("responsibleby") = IIf(IsDBNull(MsRow("author")), "", MsRow("author"))
            daRow("lbh") = "文书档案"
            daRow("sbt_word") = IIf(IsDBNull(MsRow("ztc")), "", MsRow("ztc"))
            ' Smx advances only once every assignment above has succeeded.
            Smx += 1
        Catch ex As Exception
            lstAdd("转文书档案目录错误:" & Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Builds a relative path \year\month\day\hhmm\stamp_CID_Seq; "hh" is the 12-hour hour, so
    ''' 15:05 gives "0305", and month and day are not zero-padded.
    ''' </summary>
    Public Function GetNewFileDir(ByVal CID As Long, ByVal Seq As Int16) As String
        Return "\" & Now.Year & "\" & Now.Month & "\" & _
                    Now.Day & "\" & Now.ToString("hhmm") & _
                    "\" & Now.ToString("yyyyMMddhhmmss") & "_" & CID & "_" & Seq
    End Function

    ''' <summary>
    ''' Writes Buf to fullName, creating the directory when needed, and returns True on success or
    ''' False after logging the error.
    ''' </summary>
    Public Function writeFileSer(ByVal fullName As String, ByVal Buf As Byte()) As Boolean
        Try
            ' Backslashes become the platform separator, so paths built with "\" also work where
            ' the separator differs.
            Dim dif As New FileInfo(fullName.Replace("\"c, Path.DirectorySeparatorChar))
            If dif.Directory.Exists = False Then
                dif.Directory.Create()
            End If
            ' FileMode.Create overwrites any earlier copy at the same path.
            Dim fstr As FileStream = dif.Open(FileMode.Create, FileAccess.ReadWrite)
            Try
                fstr.Position = 0
                fstr.Write(Buf, 0, Buf.Length)
                fstr.Flush()
            Finally
                fstr.Close()
            End Try
            writeFileSer = True
        Catch e As Exception
            ' The error is written through WritePrivateProfileStringw into an ErrLog file named by
            ' the current day; nothing is shown to the user.
            WritePrivateProfileStringw(Now.ToString, "函数writeFileSer错误", Err.Description & Chr(13) & Chr(10) & fullName & Chr(13) & Chr(10), Application.StartupPath & "\ErrLog\Err_" & Now.ToString("yyyyMMdd") & ".err")
            writeFileSer = False
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Moves every body and attachment of category CID in the direction w (0: database to file
    ''' server, 1: file server to database) and returns how many were handled.
    ''' </summary>
    Private Function FileDirToDo(ByVal w As Byte, ByVal CID As Integer) As Int16
        GetFL.CID = CID
        Dim dt As DataTable = GetFL.GetFileList(Pub3HmisToZenteNia.cnQuatatix)
        If dt Is Nothing = False Then
            Dim i As Int16
            For i = 0 To dt.Rows.Count - 1
                Try
                    If w = 0 Then
                        GetFC.CID = CID
                        GetFC.ID = i
                        GetFC.TableName = IIf(i = 0, "Files", "Files_Ext")
                        ' Position i picks the table: 0 is the main body in Files, higher
                        ' positions are attachments in Files_Ext.
                        Dim ObjDt = GetFC.GetFileContent(Pub3HmisToZenteNia.cnQuatatix)
                        If ObjDt Is Nothing Then
                        ElseIf ObjDt.Rows.Count > 0 AndAlso ObjDt.Rows(0)("Content") Is DBNull.Value = False Then
                            Dim buf As Byte() = ObjDt.Rows(0)("Content")
                            If buf.Length > 0 Then
                                ' Looks up an existing file-directory record by CID and sequence;
                                ' the later branches depend on the FileDir and Suffix left on the
                                ' shared fsDir by this call.
                                Pub3HmisToZenteNia.fsDir.Operation = "GetCIDSeq"
                                Pub3HmisToZenteNia.fsDir.DID = 0
                                Pub3HmisToZenteNia.fsDir.CID = CID
                                Pub3HmisToZenteNia.fsDir.Sequence = i
                                Dim ObjDS As DataTable = Pub3HmisToZenteNia.fsDir.FilesDirInfo(Pub3HmisToZenteNia.cnQuatatix)
                                If ObjDS Is Nothing Then
                                Else
                                    If ObjDS.Rows.Count > 0 Then '有文件
                                        ' A record already exists, so the file is rewritten at its
                                        ' recorded path, keeping the database reference valid.
                                        writeFileSer(Pub3HmisToZenteNia.zdPath & Pub3HmisToZenteNia.fsDir.FileDir, buf)
                                        If Pub3HmisToZenteNia.fsDir.Suffix <> dt.Rows(i)("Suffix") Then
                                            Pub3HmisToZenteNia.fsDir.Suffix = dt.Rows(i)("Suffix")
                                            ' Update reuses the other properties left on fsDir by
                                            ' the lookup above, with only Operation and Suffix
                                            ' changed.
                                            Pub3HmisToZenteNia.fsDir.Operation = "Update"
                                            Pub3HmisToZenteNia.fsDir.FilesDirInfo(Pub3HmisToZenteNia.cnQuatatix)
                                        End If
                                    Else
                                        ' No record yet: a new relative path from GetNewFileDir is
                                        ' registered first, and the file is written only when the
                                        ' Add call returns a table.
                                        Pub3HmisToZenteNia.fsDir.Operation = "Add"
                                        Pub3HmisToZenteNia.fsDir.DID = 0
                                        Pub3HmisToZenteNia.fsDir.FileDir = GetNewFileDir(CID, i)
                                        Pub3HmisToZenteNia.fsDir.Suffix = dt.Rows(i)("Suffix")
                                        Dim ObjDS1 As DataTable = Pub3HmisToZenteNia.fsDir.FilesDirInfo(Pub3HmisToZenteNia.cnQuatatix)
                                        If ObjDS1 Is Nothing Then
                                        Else
                                            writeFileSer(Pub3HmisToZenteNia.zdPath & Pub3HmisToZenteNia.fsDir.FileDir, buf)
                                        End If
                                    End If
                                End If
                                ' Counted whenever non-empty content was found, whatever
                                ' writeFileSer returned.
                                FileDirToDo += 1
                            End If
                            ObjDt.Dispose()
                            buf = Nothing
                        End If
                    Else

                        ' Reverse direction: the same lookup gives the stored path, and the file
                        ' content is handed to rsToBin for storage under the table chosen by
                        ' position.
                        Pub3HmisToZenteNia.fsDir.Operation = "GetCIDSeq"
                        Pub3HmisToZenteNia.fsDir.DID = 0
                        Pub3HmisToZenteNia.fsDir.CID = CID
                        Pub3HmisToZenteNia.fsDir.Sequence = i
                        Dim ObjDS As DataTable = Pub3HmisToZenteNia.fsDir.FilesDirInfo(Pub3HmisToZenteNia.cnQuatatix)
                        If ObjDS Is Nothing = False AndAlso ObjDS.Rows.Count > 0 Then
                            Dim f As New FileInfo((Pub3HmisToZenteNia.zdPath & Pub3HmisToZenteNia.fsDir.FileDir).Replace("\"c, Path.DirectorySeparatorChar))
                            ' Only the directory is checked; a missing file inside an existing
                            ' directory makes OpenRead throw, and the Catch logs it.
                            If f.Directory.Exists Then
                                Dim fstr As FileStream = f.OpenRead
                                Try
                                    rsToBin(fstr, CID, 10001, Pub3HmisToZenteNia.fsDir.Suffix, IIf(i = 0, "Files", "Files_Ext"), Pub3HmisToZenteNia.cnQuatatix, "", i)
                                Finally
                                    fstr.Close()
                                End Try
                                FileDirToDo += 1
                            End If
                        End If

                    End If
                Catch ex As Exception
                    lstAdd("转正文错误:" & Err.Description)
                End Try
                ' Lets the form repaint and update progress between files during long copies.
                Application.DoEvents()
            Next
        End If
    End Function
    '辖下遍历
    Function DfsMisTNode(ByRef pRow As DataRow, ByVal chen As Byte, ByVal w As Byte) As Integer
        ' Depth-first walk. Nothing as pRow means the whole database minus templates and the
        ' recycle bin. Otherwise the row's own files are moved first, then its child categories.
        ' Returns the number of entries visited; moved items are added to nMoved.
        Dim dat As DataTable
        Dim str As String
        Dim mI As Integer
        Dim i As Integer

        ' For the root, top-level categories become the children; no files are moved for the
        ' database node itself.
        If pRow Is Nothing Then
            dat = cOrgCate.GetOrgCategory(Pub3HmisToZenteNia.cnQuatatix)
            If dat Is Nothing = False Then
                ' Walks backwards so removing a row does not shift the rows still to be checked.
                For i = dat.Rows.Count - 1 To 0 Step -1
                    Dim da As DataRow = dat.Rows(i)
                    If (da("Suffix") = "#Tpls" Or da("Suffix") = "#RecycleBin") Then
                        dat.Rows.Remove(dat.Rows(i))
                    End If
                    da = Nothing
                Next
                dat.AcceptChanges()
                str = Pub3HmisToZenteNia.TreeM.SelectedNode.Text
            End If
        Else
            Try
                mI = mI + 1         '累加计数器
                ' nMoved is the form-wide total; SendData resets it before each run.
                nMoved += FileDirToDo(w, pRow("ID"))
                ' Only category rows ("#" suffix) load children; an entry row keeps dat as Nothing
                ' and returns after its files are moved.
                If pRow("Suffix").ToString.IndexOf("#") = 0 Then
                    GetPath.CID = pRow("ID")
                    cOpenCate.CID = pRow("ID")
                    LabPath.Text = GetPath.GetPath(Pub3HmisToZenteNia.cnQuatatix)
                    dat = cOpenCate.OpenCategory(Pub3HmisToZenteNia.cnQuatatix)
                    Application.DoEvents()
                    If pRow("Suffix") = "#Archive" Then
                        str = pRow("ArchiveNo")
                    Else
                        str = pRow("Subject")
                    End If
                Else
                    str = ""
                End If


            Catch e As Exception
                lstAdd("执行遍历错误:" & Err.Description)
            End Try
        End If
        ' Counting example: a category holding two entries returns 1 for itself plus 1 from each
        ' entry, giving 3.
        If dat Is Nothing = True Then Return mI
        ' A progress panel is added the first time a depth is reached: with an empty panel, depth
        ' 0 sees Count - 1 = -1 < 0 and creates pPros(0).
        If PanelPpross.Controls.Count - 1 < chen Then
            ReDim Preserve pPros(chen)
            pPros(chen) = New PanPross
            PanelPpross.Controls.Add(pPros(chen))
            pPros(chen).BringToFront()

        End If

        With pPros(chen)
            If .Visible = False Then .Visible = True
            ' The caption shows the depth and the name of the category being walked; the bar
            ' counts its child rows.
            .Text = "第" & chen & "层：" & str
            .MaxVal = dat.Rows.Count
            .Value = 0
            Application.DoEvents()
        End With
        For i = 0 To dat.Rows.Count - 1
            Try
                Dim da As DataRow = dat.Rows(i)
                ' Depth-first recursion one level deeper; each child's failure is caught here so
                ' its siblings are still processed.
                mI = mI + DfsMisTNode(dat.Rows(i), chen + 1, w)
                da = Nothing

                pPros(chen).Value = i + 1
                Application.DoEvents()

            Catch e As Exception
                lstAdd("执行遍历错误:" & Err.Description)
            End Try
        Next

        ' Checked after each finished category; the wrap keeps the six-digit Smx suffix in range.
        If Smx > 900000 Then Smx = 0

        dat.Dispose()
        '在已经遍历完了的情况下隐藏
        pPros(chen).Visible = False
        ' The path label is cleared after each category; the parent's GetPath call does not refill
        ' it after its children finish.
        LabPath.Text = ""
        Return mI
    End Function
    ''' <summary>
    ''' Stores one system setting through Cls_UpdateQuatatix_Sys; ReshGroup1 reads these settings
    ''' back by the same names.
    ''' </summary>
    Public Sub sDbInfoS(ByVal InfoName As String, ByVal Value As String)
        Dim SysS As New Cls_UpdateQuatatix_Sys
        SysS.InfoName = InfoName
        SysS.InfoValue = Value
        SysS.RightCode = 4096
        SysS.UpdateQuatatix_Sys(Pub3HmisToZenteNia.cnQuatatix)
    End Sub
    '确定
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButReshOk.Click
        ' Saves the chosen mode as ON/OFF and the directory, then rereads both so labels and
        ' zdPath show what was actually stored.
        MessageBox.Show("文件正文附件存放方式一旦确定请尽量不要更改！", "提示")

        If RadioButton1.Checked = True Then
            sDbInfoS("FileSysSW", "ON")
        Else
            sDbInfoS("FileSysSW", "OFF")
        End If
        sDbInfoS("FileSysDir", txtDirPath.Text)

        ReshGroup1()
    End Sub

    ''' <summary>
    ''' Turns every action control on or off together; SendData disables them because DfsMisTNode
    ''' and FileDirToDo call DoEvents, which would otherwise let clicks start a second run or change
    ''' the selection mid-walk.
    ''' </summary>
    Private Sub AllEnable(ByVal En As Boolean)
        butOk1.Enabled = En
        butOk2.Enabled = En
        butOk3.Enabled = En
        butCancel.Enabled = En
        ButReshOk.Enabled = En
        butGetPath.Enabled = En
        RadioButton1.Enabled = En
        RadioButton2.Enabled = En
        Pub3HmisToZenteNia.TreeM.Enabled = En

        ToolStripButton1.Enabled = En
        ToolStripButton2.Enabled = En
        ToolStripButton3.Enabled = En
        ToolStripMenuItem2.Enabled = En
        ToolStripMenuItem3.Enabled = En
        ToolStripMenuItem5.Enabled = En
        ToolStripMenuItem6.Enabled = En
        ToolStripMenuItem7.Enabled = En
    End Sub
    ''' <summary>
    ''' Runs one copy job for the selected tree node after confirmation, in the direction named by
    ''' senderName.
    ''' </summary>
    Public Sub SendData(ByVal senderName As String)
        Dim i As Integer
        Dim w As Byte
        ' Only "butOk1" selects database-to-file-server; any other name selects the reverse
        ' direction.
        If senderName = "butOk1" Then
            w = 0 '将数据表中的文档(正文与附件)转存到文件服务器
            If MessageBox.Show("将所选 """ & Pub3HmisToZenteNia.TreeM.SelectedNode.Text & """ 目录下的数据表中的文档(正文与附件)转存到文件服务器,是否执行?", "提示", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        Else
            w = 1 '将文件服务器上的文档(正文与附件)转存到数据库
            If MessageBox.Show("将所选 """ & Pub3HmisToZenteNia.TreeM.SelectedNode.Text & """ 目录下的文件服务器上的文档(正文与附件)转存到数据库,是否执行?", "提示", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If

        ' Tree redraws are suspended for the whole run and resumed before the summary.
        Pub3HmisToZenteNia.TreeM.BeginUpdate()

        AllEnable(False)
        lstAdd("")
        lstAdd("转数据执行中......")

        Dim pNode As Cls_TaNode = Pub3HmisToZenteNia.TreeM.SelectedNode
        ' A CID of 0 is treated as the whole database; otherwise the node's own catalog row, the
        ' first row returned, is the starting point.
        If pNode.CID = 0 Then
            nMoved = 0
            i = DfsMisTNode(Nothing, 0, w)
        Else
            Dim sCate As New Cls_GetCatalog
            sCate.CID = pNode.CID
            nMoved = 0
            i = DfsMisTNode(sCate.GetCatalog(Pub3HmisToZenteNia.cnQuatatix).Rows(0), 0, w)
        End If

        pNode = Nothing
        Pub3HmisToZenteNia.isErr = False
        AllEnable(True)
        ' After re-enabling everything, the folder button again follows the file-server option.
        butGetPath.Enabled = RadioButton1.Checked
        Pub3HmisToZenteNia.TreeM.EndUpdate()
        ' The leading "!" makes lstAdd also show this summary in a message box.
        lstAdd("!共扫描目录和条目约 " & i & "条，其中转换的正文和附件有 " & nMoved & "条，小心重复操作！")
    End Sub

    ''' <summary>
    ''' Shared by both transfer buttons; the clicked button's name picks the direction in SendData.
    ''' </summary>
    Private Sub butOk1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk1.Click, butOk2.Click
        SendData(sender.Name)
    End Sub

    Public Sub clearDb()
        ' Runs the clearing only after OK, and reports success only when the State of
        ' Cls_ClearFiles reads "OK".
        If MessageBox.Show("本操作是一项非常危险的操作，必须在确认已将数据保存到文件服务器上才可进行，是否继续执行此操作？", "严重警告", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
            Dim sc As New Cls_ClearFiles
            sc.ClearFiles(Pub3HmisToZenteNia.cnQuatatix)
            If sc.State = "OK" Then
                MessageBox.Show("清除操作完成！")
            Else
                MessageBox.Show("清除操作失败！")
            End If
        End If
    End Sub

    Private Sub butOk3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk3.Click
        clearDb()
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' The folder button is usable only while the database option is not chosen.
        butGetPath.Enabled = Not RadioButton2.Checked
    End Sub


    ''' <summary>
    ''' Toolbar and menu items pass the button names, so they act exactly like butOk1 and butOk2.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        SendData("butOk1")
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        SendData("butOk1")
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        SendData("butOk2")
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        SendData("butOk2")
    End Sub

    ''' <summary>
    ''' Same confirmation-guarded clearing as butOk3.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        clearDb()
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        clearDb()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        If MySysSetForm Is Nothing Then
            MySysSetForm = New SysSetForm
            ' Adding the dialog to components ties its disposal to this form's.
            components.Add(MySysSetForm)
        End If
        ' Settings are reread only when the dialog closes with OK.
        If MySysSetForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ReshGroup1()
        End If
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ' Leaves the connection as it is, unlike butCancel, which closes it first.
        Me.Close()
    End Sub
End Class
