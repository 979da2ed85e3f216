<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRegExt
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
        Me.components = New System.ComponentModel.Container
        Me.ListVExt = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.butOk = New System.Windows.Forms.Button
        Me.butDel = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.RadServerWeb = New System.Windows.Forms.RadioButton
        Me.RadServerSql = New System.Windows.Forms.RadioButton
        Me.cmdProCount = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ListVExt
        '
        Me.ListVExt.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListVExt.FullRowSelect = True
        Me.ListVExt.HideSelection = False
        Me.ListVExt.Location = New System.Drawing.Point(12, 33)
        Me.ListVExt.MultiSelect = False
        Me.ListVExt.Name = "ListVExt"
        Me.ListVExt.Size = New System.Drawing.Size(394, 279)
        Me.ListVExt.SmallImageList = Me.ImgLst
        Me.ListVExt.TabIndex = 3
        Me.ListVExt.UseCompatibleStateImageBehavior = False
        Me.ListVExt.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "文件类型"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "编辑程序路径"
        Me.ColumnHeader2.Width = 325
        '
        'ImgLst
        '
        Me.ImgLst.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImgLst.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgLst.TransparentColor = System.Drawing.Color.Transparent
        '
        'butOk
        '
        Me.butOk.Location = New System.Drawing.Point(87, 385)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(74, 23)
        Me.butOk.TabIndex = 10
        Me.butOk.Text = "增加"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'butDel
        '
        Me.butDel.Location = New System.Drawing.Point(247, 385)
        Me.butDel.Name = "butDel"
        Me.butDel.Size = New System.Drawing.Size(74, 23)
        Me.butDel.TabIndex = 11
        Me.butDel.Text = "删除"
        Me.butDel.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(327, 385)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(74, 23)
        Me.butCancel.TabIndex = 12
        Me.butCancel.Text = "关闭"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(10, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 12)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "已设置编辑器的文件类型:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(167, 385)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(74, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "修改"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'RadServerWeb
        '
        Me.RadServerWeb.AutoSize = True
        Me.RadServerWeb.Checked = True
        Me.RadServerWeb.Location = New System.Drawing.Point(158, 346)
        Me.RadServerWeb.Name = "RadServerWeb"
        Me.RadServerWeb.Size = New System.Drawing.Size(89, 16)
        Me.RadServerWeb.TabIndex = 15
        Me.RadServerWeb.TabStop = True
        Me.RadServerWeb.Text = "web服务方式"
        Me.RadServerWeb.UseVisualStyleBackColor = True
        '
        'RadServerSql
        '
        Me.RadServerSql.AutoSize = True
        Me.RadServerSql.Location = New System.Drawing.Point(253, 346)
        Me.RadServerSql.Name = "RadServerSql"
        Me.RadServerSql.Size = New System.Drawing.Size(89, 16)
        Me.RadServerSql.TabIndex = 16
        Me.RadServerSql.Text = "Sql服务方式"
        Me.RadServerSql.UseVisualStyleBackColor = True
        '
        'cmdProCount
        '
        Me.cmdProCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdProCount.FormattingEnabled = True
        Me.cmdProCount.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.cmdProCount.Location = New System.Drawing.Point(158, 317)
        Me.cmdProCount.Name = "cmdProCount"
        Me.cmdProCount.Size = New System.Drawing.Size(42, 20)
        Me.cmdProCount.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 320)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 12)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "文件处理时允许的线程数："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(70, 348)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "正文传输方式："
        '
        'FormRegExt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(418, 426)
        Me.Controls.Add(Me.RadServerWeb)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdProCount)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RadServerSql)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListVExt)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOk)
        Me.Controls.Add(Me.butDel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRegExt"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "3Hmis万能编辑接口设置程序"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListVExt As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents butDel As System.Windows.Forms.Button
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents RadServerWeb As System.Windows.Forms.RadioButton
    Friend WithEvents RadServerSql As System.Windows.Forms.RadioButton
    Friend WithEvents cmdProCount As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
