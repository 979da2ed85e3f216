<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImgList As System.Windows.Forms.ImageList
    Friend WithEvents Foldlog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LabPath As System.Windows.Forms.Label
    Friend WithEvents butOk1 As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents LstView As System.Windows.Forms.ListBox
    Friend WithEvents txtDirPath As System.Windows.Forms.TextBox
    Friend WithEvents butGetPath As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TmisView As System.Windows.Forms.TreeView
    Friend WithEvents LabPathleft As System.Windows.Forms.Label
    Friend WithEvents LabPathAll As System.Windows.Forms.Label
    Friend WithEvents LabCID As System.Windows.Forms.Label
    Friend WithEvents PanelPpross As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents butOk2 As System.Windows.Forms.Button
    Friend WithEvents butOk3 As System.Windows.Forms.Button
    Friend WithEvents ButReshOk As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateForm))
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Foldlog = New System.Windows.Forms.FolderBrowserDialog
        Me.PanelPpross = New System.Windows.Forms.Panel
        Me.butCancel = New System.Windows.Forms.Button
        Me.butOk1 = New System.Windows.Forms.Button
        Me.LabPath = New System.Windows.Forms.Label
        Me.LstView = New System.Windows.Forms.ListBox
        Me.txtDirPath = New System.Windows.Forms.TextBox
        Me.butGetPath = New System.Windows.Forms.Button
        Me.TmisView = New System.Windows.Forms.TreeView
        Me.LabPathleft = New System.Windows.Forms.Label
        Me.LabPathAll = New System.Windows.Forms.Label
        Me.LabCID = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ButReshOk = New System.Windows.Forms.Button
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.butOk3 = New System.Windows.Forms.Button
        Me.butOk2 = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImgList
        '
        Me.ImgList.ImageStream = CType(resources.GetObject("ImgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgList.Images.SetKeyName(0, "SERVER16.gif")
        Me.ImgList.Images.SetKeyName(1, "BigCatalogclose16.gif")
        Me.ImgList.Images.SetKeyName(2, "BigCatalogopen16.gif")
        Me.ImgList.Images.SetKeyName(3, "Archiveclose16.gif")
        Me.ImgList.Images.SetKeyName(4, "Archiveopen16.gif")
        Me.ImgList.Images.SetKeyName(5, "CatalogClose16.gif")
        Me.ImgList.Images.SetKeyName(6, "CatalogOpen16.gif")
        Me.ImgList.Images.SetKeyName(7, "folderclose16.gif")
        Me.ImgList.Images.SetKeyName(8, "FolderOpen16.gif")
        Me.ImgList.Images.SetKeyName(9, "subArchiveclose16.gif")
        Me.ImgList.Images.SetKeyName(10, "subArchive16.gif")
        Me.ImgList.Images.SetKeyName(11, "")
        Me.ImgList.Images.SetKeyName(12, "")
        Me.ImgList.Images.SetKeyName(13, "")
        Me.ImgList.Images.SetKeyName(14, "")
        Me.ImgList.Images.SetKeyName(15, "")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(97, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "总路径:"
        Me.ToolTip1.SetToolTip(Me.Label1, "不选则不转")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "服务器："
        Me.ToolTip1.SetToolTip(Me.Label2, "不选则不转")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(157, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "数据库："
        Me.ToolTip1.SetToolTip(Me.Label3, "不选则不转")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(161, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "文档(正文与附件)保存方式："
        Me.ToolTip1.SetToolTip(Me.Label4, "不选则不转")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(183, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "文件服务器"
        Me.ToolTip1.SetToolTip(Me.Label5, "不选则不转")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(279, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "数据库"
        Me.ToolTip1.SetToolTip(Me.Label6, "不选则不转")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(113, 12)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "文件服务器总路径："
        Me.ToolTip1.SetToolTip(Me.Label7, "不选则不转")
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(3, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 28)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "在进行处理操作之前，一定要对数据库进行完全备份，最好能保存多份备份，此操作会清空替换数据表中的正文文档(正文与" & _
            "附件)。"
        Me.ToolTip1.SetToolTip(Me.Label8, "不选则不转")
        '
        'Foldlog
        '
        Me.Foldlog.Description = "DBF数据库目录选择"
        Me.Foldlog.ShowNewFolderButton = False
        '
        'PanelPpross
        '
        Me.PanelPpross.AutoScroll = True
        Me.PanelPpross.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelPpross.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PanelPpross.Location = New System.Drawing.Point(233, 202)
        Me.PanelPpross.Name = "PanelPpross"
        Me.PanelPpross.Size = New System.Drawing.Size(265, 176)
        Me.PanelPpross.TabIndex = 0
        '
        'butCancel
        '
        Me.butCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.butCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butCancel.Location = New System.Drawing.Point(84, 42)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(22, 19)
        Me.butCancel.TabIndex = 20
        Me.butCancel.Text = "关 闭"
        '
        'butOk1
        '
        Me.butOk1.Enabled = False
        Me.butOk1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.butOk1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butOk1.Location = New System.Drawing.Point(8, 42)
        Me.butOk1.Name = "butOk1"
        Me.butOk1.Size = New System.Drawing.Size(21, 19)
        Me.butOk1.TabIndex = 19
        Me.butOk1.Text = "将数据表中的文档(正文与附件)转存到" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "文件服务器"
        '
        'LabPath
        '
        Me.LabPath.BackColor = System.Drawing.Color.Transparent
        Me.LabPath.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabPath.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LabPath.Location = New System.Drawing.Point(817, 50)
        Me.LabPath.Name = "LabPath"
        Me.LabPath.Size = New System.Drawing.Size(218, 17)
        Me.LabPath.TabIndex = 10
        Me.LabPath.Text = "LabPath"
        '
        'LstView
        '
        Me.LstView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LstView.HorizontalScrollbar = True
        Me.LstView.ItemHeight = 12
        Me.LstView.Location = New System.Drawing.Point(233, 70)
        Me.LstView.Name = "LstView"
        Me.LstView.Size = New System.Drawing.Size(265, 124)
        Me.LstView.TabIndex = 5
        '
        'txtDirPath
        '
        Me.txtDirPath.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtDirPath.Location = New System.Drawing.Point(140, 15)
        Me.txtDirPath.Name = "txtDirPath"
        Me.txtDirPath.ReadOnly = True
        Me.txtDirPath.Size = New System.Drawing.Size(180, 21)
        Me.txtDirPath.TabIndex = 3
        '
        'butGetPath
        '
        Me.butGetPath.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.butGetPath.Location = New System.Drawing.Point(320, 15)
        Me.butGetPath.Name = "butGetPath"
        Me.butGetPath.Size = New System.Drawing.Size(40, 23)
        Me.butGetPath.TabIndex = 4
        Me.butGetPath.Text = "浏览"
        '
        'TmisView
        '
        Me.TmisView.HideSelection = False
        Me.TmisView.ImageIndex = 0
        Me.TmisView.ImageList = Me.ImgList
        Me.TmisView.ItemHeight = 16
        Me.TmisView.Location = New System.Drawing.Point(12, 70)
        Me.TmisView.Name = "TmisView"
        Me.TmisView.SelectedImageIndex = 0
        Me.TmisView.ShowRootLines = False
        Me.TmisView.Size = New System.Drawing.Size(215, 308)
        Me.TmisView.TabIndex = 1
        '
        'LabPathleft
        '
        Me.LabPathleft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabPathleft.Location = New System.Drawing.Point(825, 207)
        Me.LabPathleft.Name = "LabPathleft"
        Me.LabPathleft.Size = New System.Drawing.Size(102, 19)
        Me.LabPathleft.TabIndex = 7
        Me.LabPathleft.Text = "所选目录路径： "
        '
        'LabPathAll
        '
        Me.LabPathAll.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabPathAll.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabPathAll.Location = New System.Drawing.Point(9, 385)
        Me.LabPathAll.Name = "LabPathAll"
        Me.LabPathAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabPathAll.Size = New System.Drawing.Size(489, 39)
        Me.LabPathAll.TabIndex = 5
        Me.LabPathAll.Text = "所选目录路径： 无"
        '
        'LabCID
        '
        Me.LabCID.AutoSize = True
        Me.LabCID.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LabCID.Location = New System.Drawing.Point(72, 52)
        Me.LabCID.Name = "LabCID"
        Me.LabCID.Size = New System.Drawing.Size(29, 12)
        Me.LabCID.TabIndex = 4
        Me.LabCID.Text = "ID=0"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GroupBox1.Location = New System.Drawing.Point(824, 229)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(367, 75)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "系统现状"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.ButReshOk)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.txtDirPath)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.butGetPath)
        Me.GroupBox3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GroupBox3.Location = New System.Drawing.Point(819, 141)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(367, 63)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "设置文档(正文与附件)保存方式"
        '
        'ButReshOk
        '
        Me.ButReshOk.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButReshOk.Location = New System.Drawing.Point(284, 38)
        Me.ButReshOk.Name = "ButReshOk"
        Me.ButReshOk.Size = New System.Drawing.Size(76, 23)
        Me.ButReshOk.TabIndex = 6
        Me.ButReshOk.Text = "确定并刷新"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(8, 41)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(59, 16)
        Me.RadioButton2.TabIndex = 5
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "数据库"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(10, 18)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton1.TabIndex = 4
        Me.RadioButton1.Text = "文件服务器"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.butOk3)
        Me.GroupBox4.Controls.Add(Me.butOk2)
        Me.GroupBox4.Controls.Add(Me.butOk1)
        Me.GroupBox4.Controls.Add(Me.butCancel)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox4.Location = New System.Drawing.Point(819, 70)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(116, 65)
        Me.GroupBox4.TabIndex = 30
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "处理"
        '
        'butOk3
        '
        Me.butOk3.Enabled = False
        Me.butOk3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.butOk3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butOk3.Location = New System.Drawing.Point(57, 42)
        Me.butOk3.Name = "butOk3"
        Me.butOk3.Size = New System.Drawing.Size(21, 19)
        Me.butOk3.TabIndex = 22
        Me.butOk3.Text = "清除数据库中的文档(正文与附件)"
        '
        'butOk2
        '
        Me.butOk2.Enabled = False
        Me.butOk2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.butOk2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.butOk2.Location = New System.Drawing.Point(35, 42)
        Me.butOk2.Name = "butOk2"
        Me.butOk2.Size = New System.Drawing.Size(19, 19)
        Me.butOk2.TabIndex = 21
        Me.butOk2.Text = "将文件服务器上的文档(正文与附件)转存到数据库"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 423)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(512, 22)
        Me.StatusStrip1.TabIndex = 31
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripSeparator3})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(512, 25)
        Me.ToolStrip1.TabIndex = 32
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(111, 22)
        Me.ToolStripButton1.Text = "转存文件服务器"
        Me.ToolStripButton1.ToolTipText = "将数据表中的文档(正文与附件)转存到"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(87, 22)
        Me.ToolStripButton2.Text = "转存数据库"
        Me.ToolStripButton2.ToolTipText = "将文件服务器上的文档(正文与附件)转存到数据库"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(111, 22)
        Me.ToolStripButton3.Text = "清理数据库数据"
        Me.ToolStripButton3.ToolTipText = "清除数据库中的文档(正文与附件)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem4})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(512, 24)
        Me.MenuStrip1.TabIndex = 33
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(57, 20)
        Me.ToolStripMenuItem1.Text = "文件(&F)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = CType(resources.GetObject("ToolStripMenuItem2.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem2.Text = "文件系统管理"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem3.Text = "关闭"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripSeparator1, Me.ToolStripMenuItem7})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(82, 20)
        Me.ToolStripMenuItem4.Text = "数据处理(&D)"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Image = CType(resources.GetObject("ToolStripMenuItem5.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(158, 22)
        Me.ToolStripMenuItem5.Text = "转存文件服务器"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Image = CType(resources.GetObject("ToolStripMenuItem6.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(158, 22)
        Me.ToolStripMenuItem6.Text = "转存数据库"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(155, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Image = CType(resources.GetObject("ToolStripMenuItem7.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(158, 22)
        Me.ToolStripMenuItem7.Text = "清楚数据库数据"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 52)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "目录节点"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(237, 50)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "信息提示"
        '
        'UpdateForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(512, 445)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LstView)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.PanelPpross)
        Me.Controls.Add(Me.LabPath)
        Me.Controls.Add(Me.LabPathleft)
        Me.Controls.Add(Me.TmisView)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.LabPathAll)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LabCID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "UpdateForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "3Hmis文档保存方式转换程序 v1.00"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
