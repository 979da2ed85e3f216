<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetData
    Inherits System.Windows.Forms.UserControl

    ' UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ' 注意:  以下过程是 Windows 窗体设计器所必需的
    ' 可以使用 Windows 窗体设计器修改它。
    ' 不要使用代码编辑器修改它。
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents MessNo As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.Button2 = New System.Windows.Forms.Button
        Me.MessNo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Button1.Location = New System.Drawing.Point(75, 192)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(0, 0)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(150, 15)
        Me.PBar.TabIndex = 1
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(0, 192)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'MessNo
        '
        Me.MessNo.AutoSize = True
        Me.MessNo.BackColor = System.Drawing.Color.Transparent
        Me.MessNo.Location = New System.Drawing.Point(150, 0)
        Me.MessNo.Name = "MessNo"
        Me.MessNo.Size = New System.Drawing.Size(0, 12)
        Me.MessNo.TabIndex = 3
        '
        'GetData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.Controls.Add(Me.MessNo)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.Button1)
        Me.Name = "GetData"
        Me.Size = New System.Drawing.Size(268, 218)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
