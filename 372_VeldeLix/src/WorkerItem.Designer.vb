<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkerItem
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkerItem))
        Me.LabItem = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LabItem
        '
        Me.LabItem.Location = New System.Drawing.Point(3, 5)
        Me.LabItem.Name = "LabItem"
        Me.LabItem.Size = New System.Drawing.Size(16, 16)
        Me.LabItem.TabIndex = 0
        '
        'WorkerItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.LabItem)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MaximumSize = New System.Drawing.Size(21, 29)
        Me.MinimumSize = New System.Drawing.Size(21, 29)
        Me.Name = "WorkerItem"
        Me.Size = New System.Drawing.Size(21, 29)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabItem As System.Windows.Forms.Label

End Class
