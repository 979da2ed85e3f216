<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdataForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdataForm))
        Me.ImageLst16 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeFor3Hmis1 = New _garteRix.TreeFor3Hmis()
        Me.LabPath1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TreeFor3Hmis2 = New _garteRix.TreeFor3Hmis()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PanelPpross = New System.Windows.Forms.Panel()
        Me.LabPath = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.LstView = New System.Windows.Forms.ListBox()
        Me.ButSubmit = New System.Windows.Forms.Button()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.LabPath2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageLst16
        '
        Me.ImageLst16.ImageStream = CType(resources.GetObject("ImageLst16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageLst16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageLst16.Images.SetKeyName(0, "#AllNet")
        Me.ImageLst16.Images.SetKeyName(1, "#Server")
        Me.ImageLst16.Images.SetKeyName(2, "#Db")
        Me.ImageLst16.Images.SetKeyName(3, "#mireMexOrg")
        Me.ImageLst16.Images.SetKeyName(4, "#mireMexUser")
        Me.ImageLst16.Images.SetKeyName(5, "#Tpls")
        Me.ImageLst16.Images.SetKeyName(6, "#OtherFieldTpls")
        Me.ImageLst16.Images.SetKeyName(7, "#FileTpls")
        Me.ImageLst16.Images.SetKeyName(8, "#CategoryTpls")
        Me.ImageLst16.Images.SetKeyName(9, "#RptTpls")
        Me.ImageLst16.Images.SetKeyName(10, "#Recyclebin")
        Me.ImageLst16.Images.SetKeyName(11, "#Recyclebin_")
        Me.ImageLst16.Images.SetKeyName(12, "#OrgCategory")
        Me.ImageLst16.Images.SetKeyName(13, "#OrgCategory_")
        Me.ImageLst16.Images.SetKeyName(14, "#OrgCategory50")
        Me.ImageLst16.Images.SetKeyName(15, "#OrgCategory50_")
        Me.ImageLst16.Images.SetKeyName(16, "#Category")
        Me.ImageLst16.Images.SetKeyName(17, "#Category_")
        Me.ImageLst16.Images.SetKeyName(18, "#Folder")
        Me.ImageLst16.Images.SetKeyName(19, "#Folder_")
        Me.ImageLst16.Images.SetKeyName(20, "#Archive")
        Me.ImageLst16.Images.SetKeyName(21, "#Archive_")
        Me.ImageLst16.Images.SetKeyName(22, "Author16.png")
        Me.ImageLst16.Images.SetKeyName(23, "ZiChang16.png")
        Me.ImageLst16.Images.SetKeyName(24, "danwei16.png")
        Me.ImageLst16.Images.SetKeyName(25, "wuping16.png")
        Me.ImageLst16.Images.SetKeyName(26, "X1")
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.TreeFor3Hmis1)
        Me.GroupBox1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(274, 18)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(250, 357)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "移交（源）目录选择"
        '
        'TreeFor3Hmis1
        '
        Me.TreeFor3Hmis1.cnQuatatix = Nothing
        Me.TreeFor3Hmis1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFor3Hmis1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TreeFor3Hmis1.Location = New System.Drawing.Point(3, 17)
        Me.TreeFor3Hmis1.Name = "TreeFor3Hmis1"
        Me.TreeFor3Hmis1.Password = Nothing
        Me.TreeFor3Hmis1.Size = New System.Drawing.Size(244, 337)
        Me.TreeFor3Hmis1.TabIndex = 3
        Me.TreeFor3Hmis1.UID = CType(0, Short)
        Me.TreeFor3Hmis1.UserName = Nothing
        '
        'LabPath1
        '
        Me.LabPath1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabPath1.Location = New System.Drawing.Point(62, 382)
        Me.LabPath1.Name = "LabPath1"
        Me.LabPath1.Size = New System.Drawing.Size(464, 35)
        Me.LabPath1.TabIndex = 0
        Me.LabPath1.Text = "\"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.TreeFor3Hmis2)
        Me.GroupBox2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(9, 18)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(250, 357)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "接收（目标）目录选择"
        '
        'TreeFor3Hmis2
        '
        Me.TreeFor3Hmis2.cnQuatatix = Nothing
        Me.TreeFor3Hmis2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFor3Hmis2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TreeFor3Hmis2.Location = New System.Drawing.Point(3, 17)
        Me.TreeFor3Hmis2.Name = "TreeFor3Hmis2"
        Me.TreeFor3Hmis2.Password = Nothing
        Me.TreeFor3Hmis2.Size = New System.Drawing.Size(244, 337)
        Me.TreeFor3Hmis2.TabIndex = 3
        Me.TreeFor3Hmis2.UID = CType(0, Short)
        Me.TreeFor3Hmis2.UserName = Nothing
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.PanelPpross)
        Me.GroupBox3.Controls.Add(Me.LabPath)
        Me.GroupBox3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GroupBox3.Location = New System.Drawing.Point(546, 18)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(272, 209)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "以层方式显示执行进度"
        '
        'PanelPpross
        '
        Me.PanelPpross.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelPpross.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPpross.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PanelPpross.Location = New System.Drawing.Point(3, 17)
        Me.PanelPpross.Name = "PanelPpross"
        Me.PanelPpross.Size = New System.Drawing.Size(266, 150)
        Me.PanelPpross.TabIndex = 0
        '
        'LabPath
        '
        Me.LabPath.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabPath.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabPath.ForeColor = System.Drawing.SystemColors.Desktop
        Me.LabPath.Location = New System.Drawing.Point(3, 167)
        Me.LabPath.Name = "LabPath"
        Me.LabPath.Size = New System.Drawing.Size(266, 39)
        Me.LabPath.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.LstView)
        Me.GroupBox4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GroupBox4.Location = New System.Drawing.Point(546, 234)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(272, 141)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "执行过程提示信息"
        '
        'LstView
        '
        Me.LstView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LstView.FormattingEnabled = True
        Me.LstView.ItemHeight = 12
        Me.LstView.Location = New System.Drawing.Point(3, 17)
        Me.LstView.Name = "LstView"
        Me.LstView.Size = New System.Drawing.Size(266, 112)
        Me.LstView.TabIndex = 0
        '
        'ButSubmit
        '
        Me.ButSubmit.Enabled = False
        Me.ButSubmit.Location = New System.Drawing.Point(576, 386)
        Me.ButSubmit.Name = "ButSubmit"
        Me.ButSubmit.Size = New System.Drawing.Size(100, 50)
        Me.ButSubmit.TabIndex = 5
        Me.ButSubmit.Text = "导入"
        Me.ButSubmit.UseVisualStyleBackColor = True
        '
        'ButCancel
        '
        Me.ButCancel.Location = New System.Drawing.Point(706, 386)
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.Size = New System.Drawing.Size(100, 50)
        Me.ButCancel.TabIndex = 6
        Me.ButCancel.Text = "关闭"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'LabPath2
        '
        Me.LabPath2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabPath2.Location = New System.Drawing.Point(62, 417)
        Me.LabPath2.Name = "LabPath2"
        Me.LabPath2.Size = New System.Drawing.Size(464, 35)
        Me.LabPath2.TabIndex = 7
        Me.LabPath2.Text = "\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 382)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "数据源:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 417)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "目　标:"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 466)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(847, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'UpdataForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(847, 488)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabPath2)
        Me.Controls.Add(Me.LabPath1)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ButSubmit)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "UpdataForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "3Hmis数据移交工具"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageLst16 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabPath1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeFor3Hmis1 As _garteRix.TreeFor3Hmis
    Friend WithEvents TreeFor3Hmis2 As _garteRix.TreeFor3Hmis
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents PanelPpross As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents LstView As System.Windows.Forms.ListBox
    Friend WithEvents ButSubmit As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents LabPath As System.Windows.Forms.Label
    Friend WithEvents LabPath2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip

End Class
