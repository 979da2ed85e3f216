''' <summary>
''' Copies a selected branch of one 3mis archive tree into a chosen folder of another, logging each
''' step through lstAdd. Every read uses the credentials and connection of the source tree
''' TreeFor3Hmis1, and every write uses those of the target tree TreeFor3Hmis2. ButSubmit_Click
''' creates the top record with BuiltCat, copies its other fields with UpOFile and its body and
''' attachment blobs with ToZWFJ, then hands over to DfsMisTNode. DfsMisTNode walks the children
''' depth first and repeats the same sequence for each category row, while other rows become file
''' entries through BuiltWj. Each new record's returned ID becomes the parent ID for its own
''' children, and isRunning together with the disabled buttons marks a transfer in progress.
''' </summary>
Public Class UpdataForm
    ''' <summary>
    ''' Set True by ButSubmit_Click while a transfer runs and reset in its Finally block; a click
    ''' during that time only asks whether to stop, then returns.
    ''' </summary>
    Public isRunning As Boolean '运行中

#Region "窗体动作"
    Private Sub UpdataForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ListV is pointed at this form's list view ahead of every lstAdd call below.
        ListV = LstView
        ' Both trees are built inside one Try, so if either TreeStar throws, ButSubmit is not
        ' enabled here and only the failure message is logged.
        Try
            TreeFor3Hmis1.ImageList = ImageLst16
            TreeFor3Hmis1.TreeStar()
            lstAdd("源3mis数据树生成成功!")
            TreeFor3Hmis2.ImageList = ImageLst16
            TreeFor3Hmis2.TreeStar()
            lstAdd("目标3mis数据树生成成功!")
            ButSubmit.Enabled = True
            lstAdd("......")
            lstAdd(">请在树中选择要转出和转入的类目录。")
        Catch ex As Exception
            lstAdd("3mis数据树生成失败!")
        End Try
    End Sub

    Private Sub TreeFor3Hmis1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeFor3Hmis1.AfterSelect
        ' The node is cast to Cls_TaNode to show its CID in the group title; a node of any other
        ' type would make the cast throw.
        GroupBox1.Text = "移交（源）目录选择　　CID=" & CType(e.Node, ClsMode.Cls_TaNode).CID
        LabPath1.Text = e.Node.FullPath
    End Sub
    Private Sub TreeFor3Hmis2_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeFor3Hmis2.AfterSelect
        GroupBox2.Text = "接收（目标）目录选择　　CID=" & CType(e.Node, ClsMode.Cls_TaNode).CID
        LabPath2.Text = e.Node.FullPath
    End Sub


    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        ' Both tree connections are closed before the form itself closes.
        TreeFor3Hmis1.cnQuatatix.Close()
        TreeFor3Hmis2.cnQuatatix.Close()
        Me.Close()
    End Sub
#End Region
    ''' <summary>
    ''' Switches both buttons together, so neither can be clicked while a transfer is running.
    ''' </summary>
    Private Sub AllEnable(ByVal f As Boolean)
        ButSubmit.Enabled = f
        ButCancel.Enabled = f

    End Sub

    '转换数据
    Private Sub ButSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSubmit.Click
        If isRunning Then
            ' OK makes the comparison False and clears isRunning, while Cancel leaves it True;
            ' either way the click ends here without starting a new transfer.
            isRunning = MessageBox.Show("数据正在转换中，是否中止当前转换？", "提示", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        Dim SourceNode As ClsMode.Cls_TaNode = TreeFor3Hmis1.SelectedNode '源结点
        Dim ToNode As ClsMode.Cls_TaNode = TreeFor3Hmis2.SelectedNode '目标结点
        ' The source node must have a positive CID, while the target node only has to exist.
        If SourceNode IsNot Nothing AndAlso ToNode IsNot Nothing AndAlso SourceNode.CID > 0 Then
            '取源记录
            Dim csp As New ClsMode.Cls_GetCatalog
            Dim nCount As Integer
            With TreeFor3Hmis1
                csp.OperationUid = .UID
                csp.Password = .Password
                csp.CID = SourceNode.CID
                ' The source record is read through the selected node's own connection with the
                ' source tree's credentials, and only its first row is used below.
                Dim rs As DataTable = csp.GetCatalog(SourceNode.cnQuatatix)
                If Not rs Is Nothing Then '源记录不为空时
                    AllEnable(False)
                    isRunning = True
                    lstAdd("...开始转数据！")
                    Try
                    '建新记录
                    Dim TPID As Integer = BuiltCat(rs.Rows(0), ToNode.CID)
                    ' BuiltCat returns 0 on failure, so other fields, blobs and children are
                    ' copied only when a real target ID came back.
                    If TPID > 0 Then
                        '开始转附属
                        UpOFile(rs.Rows(0).Item("ID"), TPID)
                        '开始转正文附件
                        ToZWFJ(rs.Rows(0).Item("ID"), TPID)
                        '转子结点
                        nCount = DfsMisTNode(rs.Rows(0), TPID, 0) + 1
                    End If
                    ' Refresh and expand also run when BuiltCat returned 0, so the target node is
                    ' redrawn after every attempt that did not throw.
                    With TreeFor3Hmis2
                        .RefreshTreeNode(ToNode, Nothing)
                        '展开结点
                        ToNode.Expand()
                    End With
                    Catch ex As Exception
                        lstAdd(">Err:" & ex.Message)
                    Finally
                        ' Runs after success or exception alike, so the buttons are re-enabled and
                        ' isRunning cleared in both cases.
                        isRunning = False
                        AllEnable(True)
                    End Try
                Else
                    lstAdd("!源数据库读取错误！")
                End If
            End With
        Else
            lstAdd("!此树结点不能转，请重新选择。")
        End If

    End Sub

    '3Hmis数据库库树遍历操作函数　pRow 父结点行 / wbCID 新父结点 /chen层数
    Public Function DfsMisTNode(ByVal pRow As DataRow, ByVal wbCID As Integer, ByVal chen As Byte) As Integer
        ' Adds up the values returned by the recursive calls on category rows; file rows add
        ' nothing to it.
        Dim gjsCount As Integer '记录个数
        Dim k, csid As Integer
        Dim cnItems As DataTable
        ' A failure while reading the child list is only logged; cnItems then stays Nothing, the
        ' whole block below is skipped and 0 is returned.
        Try
            With TreeFor3Hmis1 '使用源数据库
                '显示代码当前路径
                GetPath.CID = pRow.Item("ID")
                Me.LabPath.Text = GetPath.GetPath(.cnQuatatix)
                '取得父类目记录集cnItems
                cOpenCate.OperationUid = .UID
                cOpenCate.Password = .Password
                cOpenCate.CID = pRow.Item("ID")
                cnItems = cOpenCate.OpenCategory(.cnQuatatix)
                ' DoEvents lets the path label repaint between database calls during the long
                ' recursive walk.
                Application.DoEvents()
            End With
        Catch ex As Exception
            lstAdd("执行遍历错误１：" & Err.Description)
        End Try
        If cnItems Is Nothing Then
        Else
            ' One progress panel per depth is created on first need: at depth 0 with no panels, 0
            ' - 1 < 0 creates pPros(0); at depth 1 with one panel, 0 < 1 creates pPros(1). Depth
            ' grows by one per recursion, so panels are added in depth order and reused on later
            ' visits.
            If PanelPpross.Controls.Count - 1 < chen Then
                ReDim Preserve pPros(chen)
                pPros(chen) = New PanPross
                PanelPpross.Controls.Add(pPros(chen))
                pPros(chen).BringToFront()
            End If
            With pPros(chen)
                If Not .Visible Then .Visible = True
                .Text = "第" & chen & "层：" & pRow.Item("Subject")
                .MaxVal = cnItems.Rows.Count
                .Value = 0
                Application.DoEvents()
            End With
            For k = 0 To cnItems.Rows.Count - 1
                ' Each child row has its own Try, so a failing row is logged and its siblings are
                ' still copied.
                Try
                    With cnItems.Rows(k)
                        ' A Suffix starting with "#" marks a category row, which is created with
                        ' BuiltCat and recursed into one level deeper; anything else, such as
                        ' "doc", becomes a file entry through BuiltWj and is not recursed into.
                        If .Item("Suffix").ToString.IndexOf("#") = 0 Then
                            csid = BuiltCat(cnItems.Rows(k), wbCID) '生成子类
                            If csid > 0 Then
                                UpOFile(cnItems.Rows(k).Item("ID"), csid)
                                ToZWFJ(cnItems.Rows(k).Item("ID"), csid)
                                gjsCount += DfsMisTNode(cnItems.Rows(k), csid, chen + 1) '遍历子类，参数：父结点,子父类CID,层
                            End If
                        Else
                            csid = BuiltWj(cnItems.Rows(k), wbCID)
                            If csid > 0 Then
                                UpOFile(cnItems.Rows(k).Item("ID"), csid)
                                '开始转正文附件
                                ToZWFJ(cnItems.Rows(k).Item("ID"), csid)
                            End If
                        End If
                    End With
                Catch ex As Exception
                    lstAdd("执行遍历错误２：" & Err.Description)
                End Try
            Next
            ' Once all children are handled, the table is disposed, this depth's panel hidden and
            ' the path label reset.
            cnItems.Dispose()
            pPros(chen).Visible = False
            Me.LabPath.Text = "\"
        End If
        Return gjsCount '返回移交了的子类数
    End Function

    '新建目录记录
    Public Function BuiltCat(ByVal tRow As DataRow, ByVal sPID As Integer) As Integer
        ' Copies the source row onto the shared Clsadd object under parent sPID with the target
        ' tree's credentials. A null text column becomes "", a null State, Tier or Tier_Sequence
        ' becomes 0, and the template and recycle fields are always blank or 0.
        Try
            Dim rs As DataTable
            With Clsadd
                .OperationUid = TreeFor3Hmis2.UID
                .Password = TreeFor3Hmis2.Password
                .ToID = sPID
                .ArchiveNO = IIf(IsDBNull(tRow.Item("ArchiveNO")), "", tRow.Item("ArchiveNO"))
                .Author = IIf(IsDBNull(tRow.Item("Author")), "", tRow.Item("Author"))
                ' BGQX, Kind, MjID and Mode are copied without a DBNull fallback.
                .BGQX = tRow.Item("BGQX")
                .CategoryName = tRow.Item("Subject")
                .CategorySuffix = tRow.Item("Suffix")
                .CategoryTag = IIf(IsDBNull(tRow.Item("Tag")), "", tRow.Item("Tag"))
                .CategoryTplsname = ""
                .Description = IIf(IsDBNull(tRow.Item("Description")), "", tRow.Item("Description"))
                .FileTplsname = ""
                .GeogID = IIf(IsDBNull(tRow.Item("GeogID")), "", tRow.Item("GeogID"))
                .IsRecycle = 0
                .Istpls = 0
                .Kind = tRow.Item("Kind")
                .MjID = tRow.Item("MjID")
                .Mode = tRow.Item("Mode")
                .Operation = IIf(IsDBNull(tRow.Item("Operation")), "", tRow.Item("Operation"))
                .OtherfieldTplsname = ""
                .QZH = IIf(IsDBNull(tRow.Item("QZH")), "", tRow.Item("QZH"))
                .RecycleBinName = ""
                .Rela = IIf(IsDBNull(tRow.Item("Rela")), "", tRow.Item("Rela"))
                .RptTplsName = ""
                .State = IIf(IsDBNull(tRow.Item("State")), 0, tRow.Item("State"))
                .Tier = IIf(IsDBNull(tRow.Item("Tier")), 0, tRow.Item("Tier"))
                .Tier_Sequence = IIf(IsDBNull(tRow.Item("Tier_Sequence")), 0, tRow.Item("Tier_Sequence"))
                .TplsName = ""
                rs = .AddCategory(TreeFor3Hmis2.cnQuatatix)
            End With
            ' A Nothing result or any exception yields 0, which the callers treat as failure;
            ' otherwise the new target ID is taken from the first returned row.
            If rs Is Nothing Then
                lstAdd("增加类目出错:源ID-" & tRow.Item("ID") & ",目标PID-" & sPID)
                Return 0
            Else
                lstAdd("增加类目成功:源ID-" & tRow.Item("ID") & ",目标ID-" & rs.Rows(0).Item("ID"))
                Return rs.Rows(0).Item("ID")
            End If
        Catch ex As Exception
            lstAdd("增加类目出错:源CID-" & tRow.Item("ID") & ",目标PID-" & sPID)
            lstAdd(">Err:" & Err.Description)
            Return 0
        End Try
    End Function
    '新建条目记录
    Public Function BuiltWj(ByVal tRow As DataRow, ByVal sPID As Integer) As Integer
        ' Follows the same pattern as BuiltCat, filling cWJ for a file entry under folder sPID. A
        ' null FileDate becomes today's short date string, and null Pages, Quantity or Size become
        ' 0.
        Try
            Dim rs As DataTable
            With cWJ
                .OperationUid = TreeFor3Hmis2.UID
                .Password = TreeFor3Hmis2.Password
                .ToFolderID = sPID
                .ArchiveNO = IIf(IsDBNull(tRow.Item("ArchiveNO")), "", tRow.Item("ArchiveNO"))
                .Author = IIf(IsDBNull(tRow.Item("Author")), "", tRow.Item("Author"))
                .BGQX = tRow.Item("BGQX")
                .Description = IIf(IsDBNull(tRow.Item("Description")), "", tRow.Item("Description"))
                .Emergency = IIf(IsDBNull(tRow.Item("Emergency")), "", tRow.Item("Emergency"))
                .FileDate = IIf(IsDBNull(tRow.Item("FileDate")), Now.ToShortDateString, tRow.Item("FileDate"))
                .FLH = IIf(IsDBNull(tRow.Item("FLH")), "", tRow.Item("FLH"))
                .GeogID = IIf(IsDBNull(tRow.Item("GeogID")), "", tRow.Item("GeogID"))
                .Kind = tRow.Item("Kind")
                .MjID = tRow.Item("MjID")
                .Mode = tRow.Item("Mode")
                .Operation = IIf(IsDBNull(tRow.Item("Operation")), "", tRow.Item("Operation"))
                .Pages = IIf(IsDBNull(tRow.Item("Pages")), 0, tRow.Item("Pages"))
                .Quantity = IIf(IsDBNull(tRow.Item("Quantity")), 0, tRow.Item("Quantity"))
                .QZH = IIf(IsDBNull(tRow.Item("QZH")), "", tRow.Item("QZH"))
                .Rela = IIf(IsDBNull(tRow.Item("Rela")), "", tRow.Item("Rela"))
                .Size = IIf(IsDBNull(tRow.Item("Size")), 0, tRow.Item("Size"))
                .State = IIf(IsDBNull(tRow.Item("State")), 0, tRow.Item("State"))
                .Subject = IIf(IsDBNull(tRow.Item("Subject")), "", tRow.Item("Subject"))
                .Suffix = IIf(IsDBNull(tRow.Item("Suffix")), "", tRow.Item("Suffix"))
                .Tag = IIf(IsDBNull(tRow.Item("Tag")), "", tRow.Item("Tag"))
                .Tier = IIf(IsDBNull(tRow.Item("Tier")), 0, tRow.Item("Tier"))
                .Tier_Sequence = IIf(IsDBNull(tRow.Item("Tier_Sequence")), 0, tRow.Item("Tier_Sequence"))
                .ZTC = IIf(IsDBNull(tRow.Item("ZTC")), "", tRow.Item("ZTC"))
                rs = .AddFile(TreeFor3Hmis2.cnQuatatix)
            End With

            If rs Is Nothing Then
                lstAdd("增加条目出错:源ID-" & tRow.Item("ID") & ",目标PID-" & sPID)
                Return 0
            Else
                lstAdd("增加条目成功:源ID-" & tRow.Item("ID") & ",目标ID-" & rs.Rows(0).Item("ID"))
                Return rs.Rows(0).Item("ID")
            End If

        Catch ex As Exception
            lstAdd("增加条目出错:源ID-" & tRow.Item("ID") & ",目标PID-" & sPID)
            lstAdd(">Err:" & Err.Description)
            Return 0
        End Try
    End Function

    '更新附属信息
    Public Function UpOFile(ByVal sID As Integer, ByVal tID As Integer) As Integer
        ' Reads every other-field row of source record sID and writes each onto target record tID,
        ' reusing one update object whose properties are overwritten for each row.
        Try
            '取源附属信息
            Dim gOf As New Cls_GetOtherField
            gOf.OperationUid = TreeFor3Hmis1.UID
            gOf.Password = TreeFor3Hmis1.Password
            gOf.CID = sID
            Dim OfData As DataTable = gOf.GetOtherField(TreeFor3Hmis1.cnQuatatix)
            '目标假设操作员还具有"修改附属内容"的权力
            Dim uOf As New Cls_UpdateOtherField
            uOf.OperationUid = TreeFor3Hmis2.UID
            uOf.Password = TreeFor3Hmis2.Password
            uOf.CID = tID
            Dim k As Int16
            ' Any exception in this loop, including one from a Nothing OfData, jumps to the Catch,
            ' which logs once, so the rows after it are not copied.
            For k = 0 To OfData.Rows.Count - 1
                uOf.Name = OfData.Rows(k).Item("Name")
                uOf.OfType = OfData.Rows(k).Item("OfType")
                uOf.Sequence = OfData.Rows(k).Item("Sequence")
                uOf.SubItems = OfData.Rows(k).Item("SubItems")
                uOf.Value = OfData.Rows(k).Item("Value")
                uOf.UpdateOtherField(TreeFor3Hmis2.cnQuatatix)
            Next

        Catch ex As Exception
            lstAdd("转附属错误,源ID-" & sID & ",目标ID-" & tID)
        End Try

    End Function
    ''' <summary>
    ''' Copies a record's body and attachments: file-list row k is fetched with ID k, from "Files"
    ''' when k is 0 and from "Files_Ext" otherwise. With three list rows, k = 0 is written to the
    ''' target body through rsToBin, and k = 1 and 2 each first get an attachment record from
    ''' AddFile_Ext, whose returned Sequence is passed to rsToBin.
    ''' </summary>
    Public Function ToZWFJ(ByVal sID As Integer, ByVal tID As Integer) As Integer
        GetFL.OperationUid = TreeFor3Hmis1.UID
        GetFL.Password = TreeFor3Hmis1.Password
        GetFL.CID = sID
        Dim tfl As DataTable = GetFL.GetFileList(TreeFor3Hmis1.cnQuatatix)
        If Not tfl Is Nothing Then
            ' CID stays fixed for the whole loop, while ID and TableName change with each row.
            GetFC.CID = sID
            Dim k As Int16
            Dim tfC As Byte()
            For k = 0 To tfl.Rows.Count - 1 '遍历行
                Try
                    GetFC.OperationUid = TreeFor3Hmis1.UID
                    GetFC.Password = TreeFor3Hmis1.Password
                    GetFC.ID = k
                    GetFC.TableName = IIf(k = 0, "Files", "Files_Ext")
                    Dim tfC1 As DataTable = GetFC.GetFileContent(TreeFor3Hmis1.cnQuatatix)
                    ' Rows with no result, a DBNull Content or an empty byte array are skipped
                    ' without a message.
                    If Not (tfC1 Is Nothing) AndAlso tfC1.Rows.Count > 0 Then
                        If Not IsDBNull(tfC1.Rows(0).Item("Content")) Then
                            tfC = tfC1.Rows(0).Item("Content")
                            If tfC.Length > 0 Then
                                If k = 0 Then
                                    '转正文
                                    rsToBin(tfC, tID, TreeFor3Hmis2.UID, TreeFor3Hmis2.Password, tfC1.Rows(0).Item("Suffix"), "files", TreeFor3Hmis2.cnQuatatix)
                                Else
                                    '转附件
                                    AFe.OperationUid = TreeFor3Hmis2.UID
                                    AFe.Password = TreeFor3Hmis2.Password
                                    AFe.CID = tID
                                    ' Attachment metadata comes from the file-list row, not from
                                    ' the fetched content row.
                                    AFe.Subject = tfl.Rows(k).Item("Subject")
                                    AFe.FileDate = tfl.Rows(k).Item("FileDate")
                                    AFe.Size = tfl.Rows(k).Item("Size")
                                    AFe.Suffix = tfl.Rows(k).Item("Suffix")
                                    Dim ft As DataTable = AFe.AddFile_Ext(TreeFor3Hmis2.cnQuatatix)
                                    rsToBin(tfC, tID, AFe.OperationUid, TreeFor3Hmis2.Password, AFe.Suffix, "Files_Ext", TreeFor3Hmis2.cnQuatatix, "", ft.Rows(0).Item("Sequence"))
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' The failure is logged for this row only, and the loop moves on to the next
                    ' one.
                    lstAdd("转正文附件错误,源ID-" & sID & ",目标ID-" & tID)
                End Try
            Next
        End If

    End Function
End Class
