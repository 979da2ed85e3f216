<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPTool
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
        Me.butDinYi = New System.Windows.Forms.Button()
        Me.butGeDbd = New System.Windows.Forms.Button()
        Me.butLeDbd = New System.Windows.Forms.Button()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Lab_7 = New System.Windows.Forms.Label()
        Me.Lab_10 = New System.Windows.Forms.Label()
        Me.Lab_9 = New System.Windows.Forms.Label()
        Me.Lab_3 = New System.Windows.Forms.Label()
        Me.Lab_2 = New System.Windows.Forms.Label()
        Me.Lab_0 = New System.Windows.Forms.Label()
        Me.LabShowMeg = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'butDinYi
        '
        Me.butDinYi.Location = New System.Drawing.Point(3, 33)
        Me.butDinYi.Name = "butDinYi"
        Me.butDinYi.Size = New System.Drawing.Size(119, 23)
        Me.butDinYi.TabIndex = 0
        Me.butDinYi.Text = "表格格式定义(&R)"
        Me.butDinYi.UseVisualStyleBackColor = True
        '
        'butGeDbd
        '
        Me.butGeDbd.Location = New System.Drawing.Point(3, 70)
        Me.butGeDbd.Name = "butGeDbd"
        Me.butGeDbd.Size = New System.Drawing.Size(119, 23)
        Me.butGeDbd.TabIndex = 1
        Me.butGeDbd.Text = "单元格数据绑定(&U)"
        Me.butGeDbd.UseVisualStyleBackColor = True
        '
        'butLeDbd
        '
        Me.butLeDbd.Location = New System.Drawing.Point(3, 105)
        Me.butLeDbd.Name = "butLeDbd"
        Me.butLeDbd.Size = New System.Drawing.Size(119, 23)
        Me.butLeDbd.TabIndex = 2
        Me.butLeDbd.Text = "表格列数据绑定(&G)"
        Me.butLeDbd.UseVisualStyleBackColor = True
        '
        'txtInput
        '
        Me.txtInput.Location = New System.Drawing.Point(69, 6)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(189, 21)
        Me.txtInput.TabIndex = 4
        Me.txtInput.Text = "新建打印格式模板"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "模板名称："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Lab_7)
        Me.GroupBox1.Controls.Add(Me.Lab_10)
        Me.GroupBox1.Controls.Add(Me.Lab_9)
        Me.GroupBox1.Controls.Add(Me.Lab_3)
        Me.GroupBox1.Controls.Add(Me.Lab_2)
        Me.GroupBox1.Controls.Add(Me.Lab_0)
        Me.GroupBox1.Controls.Add(Me.LabShowMeg)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(125, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(133, 108)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "定义信息"
        '
        'Lab_7
        '
        Me.Lab_7.AutoSize = True
        Me.Lab_7.Location = New System.Drawing.Point(70, 85)
        Me.Lab_7.Name = "Lab_7"
        Me.Lab_7.Size = New System.Drawing.Size(35, 12)
        Me.Lab_7.TabIndex = 6
        Me.Lab_7.Text = "Lab_7"
        '
        'Lab_10
        '
        Me.Lab_10.AutoSize = True
        Me.Lab_10.Location = New System.Drawing.Point(70, 71)
        Me.Lab_10.Name = "Lab_10"
        Me.Lab_10.Size = New System.Drawing.Size(41, 12)
        Me.Lab_10.TabIndex = 5
        Me.Lab_10.Text = "Lab_10"
        '
        'Lab_9
        '
        Me.Lab_9.AutoSize = True
        Me.Lab_9.Location = New System.Drawing.Point(70, 57)
        Me.Lab_9.Name = "Lab_9"
        Me.Lab_9.Size = New System.Drawing.Size(35, 12)
        Me.Lab_9.TabIndex = 4
        Me.Lab_9.Text = "Lab_9"
        '
        'Lab_3
        '
        Me.Lab_3.AutoSize = True
        Me.Lab_3.Location = New System.Drawing.Point(70, 43)
        Me.Lab_3.Name = "Lab_3"
        Me.Lab_3.Size = New System.Drawing.Size(35, 12)
        Me.Lab_3.TabIndex = 3
        Me.Lab_3.Text = "Lab_3"
        '
        'Lab_2
        '
        Me.Lab_2.AutoSize = True
        Me.Lab_2.Location = New System.Drawing.Point(70, 29)
        Me.Lab_2.Name = "Lab_2"
        Me.Lab_2.Size = New System.Drawing.Size(35, 12)
        Me.Lab_2.TabIndex = 2
        Me.Lab_2.Text = "Lab_2"
        '
        'Lab_0
        '
        Me.Lab_0.AutoSize = True
        Me.Lab_0.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_0.ForeColor = System.Drawing.Color.Red
        Me.Lab_0.Location = New System.Drawing.Point(70, 15)
        Me.Lab_0.Name = "Lab_0"
        Me.Lab_0.Size = New System.Drawing.Size(35, 12)
        Me.Lab_0.TabIndex = 1
        Me.Lab_0.Text = "Lab_0"
        '
        'LabShowMeg
        '
        Me.LabShowMeg.Location = New System.Drawing.Point(3, 12)
        Me.LabShowMeg.Name = "LabShowMeg"
        Me.LabShowMeg.Size = New System.Drawing.Size(118, 92)
        Me.LabShowMeg.TabIndex = 0
        Me.LabShowMeg.Text = "      格式:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  数据表名:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "表格体表名:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  适" & _
            "用对象:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  每页行数:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "表格头位置:"
        Me.LabShowMeg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabShowMeg.UseCompatibleTextRendering = True
        '
        'FormPTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 140)
        Me.Controls.Add(Me.butGeDbd)
        Me.Controls.Add(Me.butLeDbd)
        Me.Controls.Add(Me.butDinYi)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPTool"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "3Hmis打印模板设计"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butDinYi As System.Windows.Forms.Button
    Friend WithEvents butGeDbd As System.Windows.Forms.Button
    Friend WithEvents butLeDbd As System.Windows.Forms.Button
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabShowMeg As System.Windows.Forms.Label
    Friend WithEvents Lab_10 As System.Windows.Forms.Label
    Friend WithEvents Lab_9 As System.Windows.Forms.Label
    Friend WithEvents Lab_3 As System.Windows.Forms.Label
    Friend WithEvents Lab_2 As System.Windows.Forms.Label
    Friend WithEvents Lab_0 As System.Windows.Forms.Label
    Friend WithEvents Lab_7 As System.Windows.Forms.Label
End Class
