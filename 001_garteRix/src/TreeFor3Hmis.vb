' Builds the tree of network, servers, databases and category folders and loads each node's
' children only when they are needed. Every Cls_TaNode carries its own connection, user ID and
' category ID, and each child inherits them from its parent. Callers set cnQuatatix and the
' credentials, then call GetUid (or set UID) so m_iUID is known, and then call TreeStar, which
' creates the root and drills down through the first server and the first database.
' RefreshTreeNode is the single loader: it clears a node's children and rebuilds them according to
' the node's Suffix, and BeforeExpand and AfterSelect run it again. A node whose children are not
' loaded yet holds one placeholder node with the text "superwuyongxian", so its expand box still
' shows.
Imports System.Data.SqlClient

Public Class TreeFor3Hmis

    Private m_cisUser As New Cls_IsUserName
    Private m_cisAdmin As New Cls_IsSysAdmin
    Private m_ncnQuatatix As SqlConnection
    Private m_iUID As Integer

    Public Property cnQuatatix() As SqlConnection
        Get
            cnQuatatix = m_ncnQuatatix
        End Get
        Set(ByVal value As SqlConnection)
            m_ncnQuatatix = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            UserName = m_cisUser.UserName
        End Get
        Set(ByVal value As String)
            m_cisUser.UserName = value
        End Set
    End Property

    Public Property UID() As Integer
        Get
            Return m_iUID
        End Get
        Set(ByVal value As Integer)
            m_iUID = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_cisUser.Password
        End Get
        Set(ByVal value As String)
            m_cisUser.Password = value
        End Set
    End Property

    ''' <summary>
    ''' 取得用户在数据库中的UID值
    ''' </summary>
    Public Function GetUid() As Integer

        ' Looks the user up through m_cisUser on the shared connection and keeps the result in
        ' m_iUID, which TreeStar passes to the root node.
        m_iUID = m_cisUser.IsUserName1(m_ncnQuatatix)
        Return m_iUID

    End Function

    ''' <summary>
    ''' 建立树状节点
    ''' </summary>
    Public Function TreeStar() As Boolean

        ' Clearing first makes a second TreeStar call a full rebuild.
        Me.Nodes.Clear()

        '   树状节点空间不再有任何区域
        With Me
            .HideSelection = False
            .ShowRootLines = False
        End With

        '   放入树状节点Nodes集合
        Dim cisGetQuatatix As New Cls_GetQuatatix_Sys
        Dim dtbBuf As DataTable = cisGetQuatatix.GetQuatatix_Sys(m_ncnQuatatix)
        Dim drwBuf() As DataRow

        Dim strNetText As String

        ' strNetText stays Nothing when there is no table or no gAllNet row. VB compares Nothing
        ' as equal to "", so the root then gets the default caption.
        If Not dtbBuf Is Nothing Then
            drwBuf = dtbBuf.Select("InfoName='gAllNet'")
            If drwBuf.Length > 0 Then
                strNetText = CType(drwBuf(0).Item("InfoValue"), String)
            End If
        End If

        Dim ntnNetwork As New Cls_TaNode(CType(IIf(strNetText = "", "整个网络", strNetText), String), 0, "#AllNet", "")
        ntnNetwork.cnQuatatix = cnQuatatix
        ntnNetwork.UID = m_iUID
        ' Each of the three RefreshTreeNode calls below loads one level and returns the node to
        ' load next: the root yields the first server, and the server yields the first database.
        ' That database is then set to Mode 1, so loading it expands folders and returns the
        ' image-4 folder if one exists. A Nothing at any step passes straight through.
        Me.Nodes.Add(ntnNetwork)

        '刷新分类文件夹和文件节点
        ntnNetwork = RefreshTreeNode(ntnNetwork)
        '刷新分类文件夹和文件节点
        ntnNetwork = RefreshTreeNode(ntnNetwork)
        '将跟设置为展开状态
        If Not ntnNetwork Is Nothing Then ntnNetwork.Mode = 1
        '刷新分类文件夹和文件节点
        ntnNetwork = RefreshTreeNode(ntnNetwork)
        ' If this changes the selection, AfterSelect fires and reloads this node's children once
        ' more.
        Me.SelectedNode = ntnNetwork

        '使树状节点滚动条出现
        reshTreScrll()

    End Function

    ''' <summary>
    ''' 使树状节点滚动条出现
    ''' </summary>
    Public Sub reshTreScrll()

        '刷新滚动条，使其显示出来
        If Not Me.SelectedNode Is Nothing Then
            '停止对树状节点控件的更新操作
            Me.BeginUpdate()
            '刷新滚动条，使其显示出来
            SendMessage(Me.Handle.ToInt32, WM_HSCROLL, SB_LEFT, CType(1, String))
            ' After scrolling fully left, the loop sends Level*2+1 one-step scroll messages. A
            ' node at Level 2 gets 5 steps, so deeper nodes are scrolled further right.
            For Ix As Short = 0 To CType(Me.SelectedNode.Level * 2, Short)
                SendMessage(Me.Handle.ToInt32, WM_HSCROLL, 1, CType(1, String))
            Next
            '恢复对树状节点控件的更新操作
            Me.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' A node with no children, or with only the placeholder, is loaded on demand. A node that
    ''' already holds real children is left as it is.
    ''' </summary>
    Private Sub TreeFor3Hmis_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeExpand

        If e.Node.FirstNode Is Nothing Then
            Me.RefreshTreeNode(CType(e.Node, Cls_TaNode))
        ElseIf e.Node.FirstNode.Text = "superwuyongxian" Then
            '刷新此节点
            Me.RefreshTreeNode(CType(e.Node, Cls_TaNode))
        End If

    End Sub

    ''' <summary>
    ''' Each selection rebuilds the selected node's subtree from the database, which drops any
    ''' expansion state below it.
    ''' </summary>
    Private Sub TreeFor3Hmis_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles MyBase.AfterSelect

        Me.RefreshTreeNode(CType(e.Node, Cls_TaNode))

    End Sub

    ''' <summary>
    ''' 刷新当前节点的树状节点文件夹
    ''' </summary>
    ''' <param name="PaNode">父节点</param>
    Public Function RefreshTreeNode(ByVal PaNode As Cls_TaNode, Optional ByRef DaTable As DataTable = Nothing) As Cls_TaNode

        '保存选择状态节点
        Dim lZdxzjd As Cls_TaNode

        ' Exit Function returns Nothing here, and TreeStar relies on that. DaTable is ByRef, so
        ' the table queried for this node is written back to the caller's variable.
        If PaNode Is Nothing Then Exit Function

        '停止对树状节点控件的更新操作
        Me.BeginUpdate()

        '删除所有的子节点
        PaNode.Nodes.Clear()

        '重新构建子节点
        m_cisAdmin.OperationUid = m_iUID

        m_cisAdmin.Password = m_cisUser.Password

        ' The Suffix picks the level to load: #AllNet lists servers, #Server lists databases,
        ' #RecycleBin only updates its icon, and anything else (#Db or a folder) lists categories.
        Select Case PaNode.Suffix
            Case "#AllNet"

                Dim cServers As New Cls_GetServers
                cServers.OperationUid = PaNode.UID
                cServers.LocalServerName = ""

                DaTable = cServers.GetServers(PaNode.cnQuatatix)

                '放入树状节点Nodes集合
                Dim lLoop As Short
                Dim strServerText As String
                Dim drwNode As DataRow
                Dim ntnNode As Cls_TaNode

                ' The display text is Description, falling back to Name when Description is NULL
                ' or empty. The trimmed Name goes into Tag because the #Server branch reads it
                ' back as the server name.
                For lLoop = 0 To DaTable.Rows.Count - 1

                    drwNode = DaTable.Rows(lLoop)

                    If IsDBNull(drwNode.Item("Description")) = True Then
                        strServerText = CType(drwNode.Item("Name"), String)
                    Else
                        strServerText = CType(drwNode.Item("Description"), String)
                        If strServerText = "" Then
                            strServerText = CType(drwNode.Item("Name"), String)
                        End If
                    End If

                    ntnNode = New Cls_TaNode(strServerText.Trim, 0, "#Server", "")
                    ntnNode.Tag = drwNode.Item("Name").ToString.Trim
                    ntnNode.cnQuatatix = PaNode.cnQuatatix
                    ntnNode.UID = PaNode.UID
                    ' Server and database nodes store the negated ID or Sequence, so ID 7 becomes
                    ' CID -7. Category nodes keep their positive IDs.
                    ntnNode.CID = CType(-drwNode.Item("ID"), Integer)
                    ' A placeholder child that BeforeExpand replaces with the real children.
                    ntnNode.Nodes.Add(New TreeNode("superwuyongxian"))

                    PaNode.Nodes.Add(ntnNode)

                    drwNode = Nothing

                Next lLoop

            Case "#Server"

                Dim cDbName As New Cls_GetDbName
                cDbName.OperationUid = PaNode.UID
                cDbName.ServerName = CType(PaNode.Tag, String)
                cDbName.DatabaseName = ""

                '返回一个包含服务器上所有数据库名称的DataTable类型的对象
                DaTable = cDbName.GetDbName(PaNode.cnQuatatix)

                '放入树状节点Nodes集合
                Dim lLoop As Short
                Dim strServerText As String
                Dim drwNode As DataRow
                Dim ntnNode As Cls_TaNode

                For lLoop = 0 To DaTable.Rows.Count - 1

                    drwNode = DaTable.Rows(lLoop)

                    If IsDBNull(drwNode.Item("Description")) = True Then
                        strServerText = CType(drwNode.Item("DatabaseName"), String)
                    Else
                        strServerText = CType(drwNode.Item("Description"), String)
                        If strServerText = "" Then
                            strServerText = CType(drwNode.Item("DatabaseName"), String)
                        End If
                    End If

                    ntnNode = New Cls_TaNode(strServerText.Trim, 0, "#Db", "")

                    Dim cConDb As New Cls_ConnectDb
                    cConDb.ServerName = CType(PaNode.Tag, String)
                    cConDb.DatabaseName = CType(drwNode.Item("DatabaseName"), String)
                    ' Each database node opens its own connection with the server name taken from
                    ' Tag. The UID is then looked up again on that connection, so it can differ
                    ' per database, and every descendant inherits this connection and UID.
                    ntnNode.cnQuatatix = cConDb.Connect(Nothing)

                    ntnNode.UID = m_cisUser.IsUserName1(ntnNode.cnQuatatix)
                    ntnNode.CID = CType(-drwNode.Item("Sequence"), Integer)
                    ntnNode.Nodes.Add(New TreeNode("superwuyongxian"))

                    PaNode.Nodes.Add(ntnNode)

                    drwNode = Nothing

                Next lLoop

            Case "#RecycleBin"

                Dim cOpenCategory As New Cls_OpenCategory
                cOpenCategory.OperationUid = PaNode.UID
                cOpenCategory.CID = PaNode.CID

                DaTable = cOpenCategory.OpenCategory(PaNode.cnQuatatix)

                ' An empty bin shows image 10 and a non-empty one shows image 11. No children are
                ' added here.
                PaNode.ImageIndex = CType(IIf(DaTable.Rows.Count = 0, 10, 11), Integer)
                PaNode.SelectedImageIndex = PaNode.ImageIndex

            Case Else

                Dim Mode As Byte
                Dim Suffix As String
                Dim ntnNode As Cls_TaNode

                ' A database node loads its categories through GetOrgCategory. A folder node opens
                ' its own category by CID.
                If PaNode.Suffix = "#Db" Then
                    Dim GetOrgCategory As Cls_GetOrgCategory
                    GetOrgCategory = New Cls_GetOrgCategory

                    GetOrgCategory.OperationUid = PaNode.UID

                    DaTable = GetOrgCategory.GetOrgCategory(PaNode.cnQuatatix)

                Else
                    Dim OpenCategory As Cls_OpenCategory
                    OpenCategory = New Cls_OpenCategory

                    OpenCategory.OperationUid = PaNode.UID
                    OpenCategory.CID = PaNode.CID

                    DaTable = OpenCategory.OpenCategory(PaNode.cnQuatatix)
                End If

                If Not DaTable Is Nothing Then
                    Dim Ix As Short

                    For Ix = 0 To DaTable.Rows.Count - 1
                        Dim DRwser As DataRow

                        DRwser = DaTable.Rows(Ix)

                        ' Only rows whose Suffix starts with "#" become nodes, and
                        ' #OTHERFIELDTEMPLATE rows are skipped. IIf evaluates every argument, so
                        ' ArchiveNo and GDBH are read on each row and the table must contain both
                        ' columns. An #Archive row passes its ArchiveNo as the node's suffix
                        ' value; other rows pass GDBH, or "" when it is NULL. A NULL mode becomes
                        ' 1.
                        If DRwser.Item("Suffix").ToString.IndexOf("#"c) = 0 And DRwser.Item("Suffix") <> "#OTHERFIELDTEMPLATE" Then
                            Mode = CType(IIf(DRwser.Item("mode") Is DBNull.Value, 1, DRwser.Item("mode")), Byte)
                            Suffix = CType(IIf(DRwser.Item("Suffix") = "#Archive", _
                                                DRwser.Item("ArchiveNo"), _
                                                IIf(IsDBNull(DRwser.Item("GDBH")) = True, "", DRwser.Item("GDBH"))), String)
                            ntnNode = New Cls_TaNode(DRwser.Item("Subject"), _
                                                                Mode, _
                                                                DRwser.Item("Suffix"), _
                                                                Suffix)
                            ntnNode.cnQuatatix = PaNode.cnQuatatix
                            ntnNode.UID = PaNode.UID
                            ' A NULL PID becomes 0, which the #Db regrouping below treats as top
                            ' level.
                            ntnNode.PID = CType(IIf(IsDBNull(DRwser.Item("PID")) = True, 0, DRwser.Item("PID")), Integer)
                            ntnNode.CID = CType(DRwser.Item("ID"), Integer)
                            ntnNode.Kind = CType(DRwser.Item("Kind"), Byte)

                            ' The recycle bin gets no placeholder, so it shows no expand box.
                            If DRwser.Item("Suffix") <> "#RecycleBin" Then
                                ntnNode.Nodes.Add(New TreeNode("superwuyongxian"))
                            End If

                            PaNode.Nodes.Add(ntnNode)

                        End If

                        DRwser = Nothing

                    Next Ix

                    DaTable.Dispose()

                End If

                '重新排列树状文件
                If PaNode.Suffix = "#Db" Then
                    ' The loop walks backwards because moving a child out of PaNode.Nodes shifts
                    ' the later indexes. Each node with PID > 0 moves under the node still
                    ' directly under PaNode whose CID equals that PID, and the first move removes
                    ' that parent's placeholder. If no node matches, the child stays at the top
                    ' level.
                    For Ix As Short = PaNode.Nodes.Count - 1 To 0 Step -1
                        Dim ntnChild As Cls_TaNode
                        ntnChild = CType(PaNode.Nodes.Item(Ix), Cls_TaNode)
                        If ntnChild.PID > 0 Then
                            For Each ntnParent As Cls_TaNode In PaNode.Nodes
                                If ntnChild.PID = ntnParent.CID Then
                                    ntnChild.Remove()
                                    If ntnParent.FirstNode.Text = "superwuyongxian" Then
                                        ntnParent.Nodes.Clear()
                                    End If
                                    ntnParent.Nodes.Add(ntnChild)
                                    ' Only while PaNode.Mode is 1, as TreeStar sets it, are
                                    ' parents expanded and a parent with image 4 remembered as the
                                    ' node to return.
                                    If PaNode.Mode = 1 Then
                                        If ntnParent.ImageIndex = 4 Then '如果是收件箱
                                            lZdxzjd = ntnParent '记住，为选择状态。
                                        End If
                                        ntnParent.Expand()
                                    End If
                                    Exit For
                                End If
                            Next
                            ' The moved child's row is dropped from DaTable, and AcceptChanges
                            ' below commits those removals.
                            Dim drwMoved() As DataRow = DaTable.Select("ID = " & ntnChild.CID.ToString)
                            If drwMoved.Length > 0 Then DaTable.Rows.Remove(drwMoved(0))
                        End If
                    Next Ix
                    ' After this reset, later reloads of this database no longer expand folders or
                    ' pick the image-4 folder.
                    PaNode.Mode = 0

                    '接受修改
                    DaTable.AcceptChanges()

                End If

        End Select

        '恢复对树状节点控件的更新操作
        Me.EndUpdate()

        ' Returns the remembered folder, otherwise the first child, or Nothing when no child was
        ' added, as always happens for #RecycleBin.
        If lZdxzjd Is Nothing Then
            Return CType(PaNode.FirstNode, Cls_TaNode)
        Else
            Return lZdxzjd
        End If

    End Function


End Class
