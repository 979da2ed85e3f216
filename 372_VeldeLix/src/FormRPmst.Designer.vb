<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRPmst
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radio2 = New System.Windows.Forms.RadioButton
        Me.radio1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdTabN = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdDadN = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdDuiXian = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtRowCount = New System.Windows.Forms.TextBox
        Me.butSubmit = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radio2)
        Me.GroupBox1.Controls.Add(Me.radio1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(218, 42)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "表格格式"
        '
        'radio2
        '
        Me.radio2.AutoSize = True
        Me.radio2.Location = New System.Drawing.Point(136, 20)
        Me.radio2.Name = "radio2"
        Me.radio2.Size = New System.Drawing.Size(47, 16)
        Me.radio2.TabIndex = 1
        Me.radio2.TabStop = True
        Me.radio2.Text = "表格"
        Me.radio2.UseVisualStyleBackColor = True
        '
        'radio1
        '
        Me.radio1.AutoSize = True
        Me.radio1.Location = New System.Drawing.Point(22, 20)
        Me.radio1.Name = "radio1"
        Me.radio1.Size = New System.Drawing.Size(47, 16)
        Me.radio1.TabIndex = 0
        Me.radio1.TabStop = True
        Me.radio1.Text = "卡片"
        Me.radio1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdTabN)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmdDadN)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 52)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(218, 73)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "连接数据表"
        '
        'cmdTabN
        '
        Me.cmdTabN.FormattingEnabled = True
        Me.cmdTabN.Items.AddRange(New Object() {"子条目", "邮送清单", "批注清单", "借阅清单", "份数清单", "日志清单", "卷内目录", "进货记录", "出货记录", "附件清单"})
        Me.cmdTabN.Location = New System.Drawing.Point(84, 42)
        Me.cmdTabN.Name = "cmdTabN"
        Me.cmdTabN.Size = New System.Drawing.Size(121, 20)
        Me.cmdTabN.TabIndex = 3
        Me.cmdTabN.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "表格体表名"
        Me.Label2.Visible = False
        '
        'cmdDadN
        '
        Me.cmdDadN.FormattingEnabled = True
        Me.cmdDadN.Items.AddRange(New Object() {"主记录", "不连接数据表"})
        Me.cmdDadN.Location = New System.Drawing.Point(84, 14)
        Me.cmdDadN.Name = "cmdDadN"
        Me.cmdDadN.Size = New System.Drawing.Size(121, 20)
        Me.cmdDadN.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "数据表名"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "表格适用对象"
        '
        'cmdDuiXian
        '
        Me.cmdDuiXian.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdDuiXian.FormattingEnabled = True
        Me.cmdDuiXian.Items.AddRange(New Object() {"基本", "人员", "单位", "资产", "物品", "案卷"})
        Me.cmdDuiXian.Location = New System.Drawing.Point(92, 128)
        Me.cmdDuiXian.Name = "cmdDuiXian"
        Me.cmdDuiXian.Size = New System.Drawing.Size(121, 20)
        Me.cmdDuiXian.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 157)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "每页实际行数"
        Me.Label4.Visible = False
        '
        'txtRowCount
        '
        Me.txtRowCount.Location = New System.Drawing.Point(92, 154)
        Me.txtRowCount.Name = "txtRowCount"
        Me.txtRowCount.Size = New System.Drawing.Size(121, 21)
        Me.txtRowCount.TabIndex = 6
        Me.txtRowCount.Text = "10"
        Me.txtRowCount.Visible = False
        '
        'butSubmit
        '
        Me.butSubmit.Location = New System.Drawing.Point(57, 182)
        Me.butSubmit.Name = "butSubmit"
        Me.butSubmit.Size = New System.Drawing.Size(75, 23)
        Me.butSubmit.TabIndex = 7
        Me.butSubmit.Text = "确定(&K)"
        Me.butSubmit.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(138, 182)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 8
        Me.butCancel.Text = "取消(&C)"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'FormRPmst
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(233, 213)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butSubmit)
        Me.Controls.Add(Me.txtRowCount)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdDuiXian)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRPmst"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "表格格式设定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radio2 As System.Windows.Forms.RadioButton
    Friend WithEvents radio1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdTabN As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdDadN As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdDuiXian As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtRowCount As System.Windows.Forms.TextBox
    Friend WithEvents butSubmit As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
