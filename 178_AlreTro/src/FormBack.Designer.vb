<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBack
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBack))
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.PicGetPath = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.butBak = New System.Windows.Forms.Button()
        Me.LabDbName = New System.Windows.Forms.Label()
        Me.OfDiog = New System.Windows.Forms.OpenFileDialog()
        Me.butClose = New System.Windows.Forms.Button()
        CType(Me.PicGetPath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtPath
        '
        Me.txtPath.AcceptsReturn = True
        Me.txtPath.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPath.Location = New System.Drawing.Point(14, 48)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(293, 21)
        Me.txtPath.TabIndex = 3
        '
        'PicGetPath
        '
        Me.PicGetPath.BackColor = System.Drawing.Color.Transparent
        Me.PicGetPath.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PicGetPath.Image = CType(resources.GetObject("PicGetPath.Image"), System.Drawing.Image)
        Me.PicGetPath.Location = New System.Drawing.Point(310, 50)
        Me.PicGetPath.Name = "PicGetPath"
        Me.PicGetPath.Size = New System.Drawing.Size(16, 16)
        Me.PicGetPath.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicGetPath.TabIndex = 4
        Me.PicGetPath.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "备份文件路径："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "需要备份的数据库："
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 48)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(312, 22)
        Me.ProgressBar1.TabIndex = 5
        Me.ProgressBar1.Visible = False
        '
        'butBak
        '
        Me.butBak.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.butBak.Location = New System.Drawing.Point(179, 78)
        Me.butBak.Name = "butBak"
        Me.butBak.Size = New System.Drawing.Size(70, 26)
        Me.butBak.TabIndex = 1
        Me.butBak.Text = "备份"
        Me.butBak.UseVisualStyleBackColor = True
        '
        'LabDbName
        '
        Me.LabDbName.AutoSize = True
        Me.LabDbName.BackColor = System.Drawing.Color.Transparent
        Me.LabDbName.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabDbName.ForeColor = System.Drawing.Color.DarkViolet
        Me.LabDbName.Location = New System.Drawing.Point(131, 9)
        Me.LabDbName.Name = "LabDbName"
        Me.LabDbName.Size = New System.Drawing.Size(41, 12)
        Me.LabDbName.TabIndex = 5
        Me.LabDbName.Text = "sloadb"
        '
        'OfDiog
        '
        Me.OfDiog.CheckFileExists = False
        Me.OfDiog.DefaultExt = "bak"
        Me.OfDiog.Filter = "SQL数据库备份文件(*.bak)|*.bak"
        Me.OfDiog.Title = "备份文件路径选择"
        '
        'butClose
        '
        Me.butClose.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.butClose.Location = New System.Drawing.Point(255, 79)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(70, 26)
        Me.butClose.TabIndex = 7
        Me.butClose.Text = "关  闭"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'FormBack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(343, 114)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butBak)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabDbName)
        Me.Controls.Add(Me.PicGetPath)
        Me.Controls.Add(Me.txtPath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBack"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "3Hmis数据库备份"
        CType(Me.PicGetPath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents PicGetPath As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabDbName As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents butBak As System.Windows.Forms.Button
    Friend WithEvents OfDiog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents butClose As System.Windows.Forms.Button
End Class
