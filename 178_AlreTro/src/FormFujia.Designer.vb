<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFujia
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFujia))
        Me.butfjok = New System.Windows.Forms.Button
        Me.txtfjDbname = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtLdf = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtMdf = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.oFdlog = New System.Windows.Forms.OpenFileDialog
        Me.butMdf = New System.Windows.Forms.PictureBox
        Me.butLdf = New System.Windows.Forms.PictureBox
        CType(Me.butMdf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.butLdf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butfjok
        '
        Me.butfjok.Enabled = False
        Me.butfjok.Location = New System.Drawing.Point(77, 87)
        Me.butfjok.Name = "butfjok"
        Me.butfjok.Size = New System.Drawing.Size(70, 26)
        Me.butfjok.TabIndex = 43
        Me.butfjok.Text = "加载确认"
        Me.butfjok.UseVisualStyleBackColor = True
        '
        'txtfjDbname
        '
        Me.txtfjDbname.Enabled = False
        Me.txtfjDbname.Location = New System.Drawing.Point(72, 59)
        Me.txtfjDbname.Name = "txtfjDbname"
        Me.txtfjDbname.Size = New System.Drawing.Size(228, 21)
        Me.txtfjDbname.TabIndex = 42
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(7, 62)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 41
        Me.Label8.Text = "数据库名："
        '
        'txtLdf
        '
        Me.txtLdf.AcceptsReturn = True
        Me.txtLdf.Location = New System.Drawing.Point(72, 33)
        Me.txtLdf.Name = "txtLdf"
        Me.txtLdf.ReadOnly = True
        Me.txtLdf.Size = New System.Drawing.Size(228, 21)
        Me.txtLdf.TabIndex = 40
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(7, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "日志文件："
        '
        'txtMdf
        '
        Me.txtMdf.AcceptsReturn = True
        Me.txtMdf.Location = New System.Drawing.Point(72, 8)
        Me.txtMdf.Name = "txtMdf"
        Me.txtMdf.ReadOnly = True
        Me.txtMdf.Size = New System.Drawing.Size(228, 21)
        Me.txtMdf.TabIndex = 36
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(7, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "数据文件："
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(215, 87)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(70, 26)
        Me.Button1.TabIndex = 44
        Me.Button1.Text = "关 闭"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'butMdf
        '
        Me.butMdf.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butMdf.Image = CType(resources.GetObject("butMdf.Image"), System.Drawing.Image)
        Me.butMdf.Location = New System.Drawing.Point(307, 10)
        Me.butMdf.Name = "butMdf"
        Me.butMdf.Size = New System.Drawing.Size(16, 16)
        Me.butMdf.TabIndex = 45
        Me.butMdf.TabStop = False
        '
        'butLdf
        '
        Me.butLdf.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butLdf.Enabled = False
        Me.butLdf.Image = CType(resources.GetObject("butLdf.Image"), System.Drawing.Image)
        Me.butLdf.Location = New System.Drawing.Point(307, 36)
        Me.butLdf.Name = "butLdf"
        Me.butLdf.Size = New System.Drawing.Size(16, 16)
        Me.butLdf.TabIndex = 46
        Me.butLdf.TabStop = False
        '
        'FormFujia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(352, 139)
        Me.Controls.Add(Me.butLdf)
        Me.Controls.Add(Me.butMdf)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.butfjok)
        Me.Controls.Add(Me.txtfjDbname)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtLdf)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtMdf)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFujia"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "3Hmis数据库加载"
        CType(Me.butMdf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.butLdf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butfjok As System.Windows.Forms.Button
    Private WithEvents txtfjDbname As System.Windows.Forms.TextBox
    Private WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtLdf As System.Windows.Forms.TextBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMdf As System.Windows.Forms.TextBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents oFdlog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents butMdf As System.Windows.Forms.PictureBox
    Friend WithEvents butLdf As System.Windows.Forms.PictureBox
End Class
