<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AllSearch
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
        Dim Label7 As System.Windows.Forms.Label
        Dim Label9 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Panel6 As System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.DateTimePicker3 = New System.Windows.Forms.DateTimePicker
        Me.Label5 = New System.Windows.Forms.Label
        Me.DateTimePicker4 = New System.Windows.Forms.DateTimePicker
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.FullText = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.SearchKeyText = New System.Windows.Forms.TextBox
        Me.AnxAtr = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.AllFindentry = New System.Windows.Forms.CheckBox
        Me.AllFindcategory = New System.Windows.Forms.CheckBox
        Me.AllFindFullText = New System.Windows.Forms.CheckBox
        Me.ALLFindAnxAtr = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.AllFindTo = New System.Windows.Forms.DateTimePicker
        Me.Label3 = New System.Windows.Forms.Label
        Me.AllFindFrom = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.AllFindText = New System.Windows.Forms.TextBox
        Me.MjText = New System.Windows.Forms.Label
        Me.AllFindonlyArchive = New System.Windows.Forms.CheckBox
        Me.AllFindonlyNOArchive = New System.Windows.Forms.CheckBox
        Me.TypeTC = New System.Windows.Forms.TabControl
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Path = New System.Windows.Forms.Label
        Me.CatFindText = New System.Windows.Forms.TextBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.CatFindFrom = New System.Windows.Forms.DateTimePicker
        Me.CatFindTo = New System.Windows.Forms.DateTimePicker
        Me.CatFindAnxAtr = New System.Windows.Forms.CheckBox
        Me.CatFindFullText = New System.Windows.Forms.CheckBox
        Me.CatFindcategory = New System.Windows.Forms.CheckBox
        Me.CatFindentry = New System.Windows.Forms.CheckBox
        Panel6 = New System.Windows.Forms.Panel
        Label7 = New System.Windows.Forms.Label
        Label9 = New System.Windows.Forms.Label
        Label8 = New System.Windows.Forms.Label
        Panel6.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TypeTC.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel6
        '
        Panel6.Controls.Add(Me.Label1)
        Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Panel6.Location = New System.Drawing.Point(3, 27)
        Panel6.Name = "Panel6"
        Panel6.Size = New System.Drawing.Size(74, 18)
        Panel6.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "检索词:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Label7.Anchor = System.Windows.Forms.AnchorStyles.None
        Label7.AutoSize = True
        Label7.Location = New System.Drawing.Point(27, 3)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(47, 12)
        Label7.TabIndex = 0
        Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Label9.AutoSize = True
        Label9.Location = New System.Drawing.Point(3, 4)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(17, 12)
        Label9.TabIndex = 0
        '
        'Label8
        '
        Label8.AutoSize = True
        Label8.Location = New System.Drawing.Point(141, 4)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(17, 12)
        Label8.TabIndex = 2
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(259, 286)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(173, 35)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 6)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(80, 22)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "检索"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(89, 6)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 22)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(83, 3)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(272, 21)
        Me.TextBox2.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 25)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "检索词:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(83, 158)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox5.TabIndex = 4
        Me.CheckBox5.Text = "包含具体条目"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(83, 133)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(60, 16)
        Me.CheckBox6.TabIndex = 3
        Me.CheckBox6.Text = "包含类"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(83, 108)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(132, 16)
        Me.CheckBox7.TabIndex = 2
        Me.CheckBox7.Text = "查找全文(全文检索)"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(83, 83)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox8.TabIndex = 1
        Me.CheckBox8.Text = "查找附加属性"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LinkLabel1)
        Me.Panel1.Controls.Add(Me.LinkLabel2)
        Me.Panel1.Controls.Add(Me.LinkLabel3)
        Me.Panel1.Controls.Add(Me.LinkLabel4)
        Me.Panel1.Controls.Add(Me.LinkLabel5)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(83, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(314, 23)
        Me.Panel1.TabIndex = 6
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(120, 4)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(53, 12)
        Me.LinkLabel1.TabIndex = 4
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "组织博客"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(179, 4)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(53, 12)
        Me.LinkLabel2.TabIndex = 3
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "个人博客"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(85, 4)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(29, 12)
        Me.LinkLabel3.TabIndex = 2
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "博客"
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Location = New System.Drawing.Point(38, 4)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(41, 12)
        Me.LinkLabel4.TabIndex = 1
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "顺序号"
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LinkLabel5.Location = New System.Drawing.Point(3, 4)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(29, 12)
        Me.LinkLabel5.TabIndex = 0
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "标识"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DateTimePicker3)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.DateTimePicker4)
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(83, 57)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(314, 20)
        Me.Panel3.TabIndex = 7
        '
        'DateTimePicker3
        '
        Me.DateTimePicker3.Location = New System.Drawing.Point(164, -1)
        Me.DateTimePicker3.Name = "DateTimePicker3"
        Me.DateTimePicker3.Size = New System.Drawing.Size(108, 21)
        Me.DateTimePicker3.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(141, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "至"
        '
        'DateTimePicker4
        '
        Me.DateTimePicker4.Location = New System.Drawing.Point(26, 0)
        Me.DateTimePicker4.Name = "DateTimePicker4"
        Me.DateTimePicker4.Size = New System.Drawing.Size(109, 21)
        Me.DateTimePicker4.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "从"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.FullText)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.SearchKeyText)
        Me.TabPage3.Controls.Add(Me.AnxAtr)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(427, 260)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "组合查询"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'FullText
        '
        Me.FullText.AutoSize = True
        Me.FullText.Location = New System.Drawing.Point(317, 17)
        Me.FullText.Name = "FullText"
        Me.FullText.Size = New System.Drawing.Size(72, 16)
        Me.FullText.TabIndex = 9
        Me.FullText.Text = "全文检索"
        Me.FullText.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 17)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 12)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "检索词"
        '
        'SearchKeyText
        '
        Me.SearchKeyText.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.SearchKeyText.Location = New System.Drawing.Point(53, 14)
        Me.SearchKeyText.Name = "SearchKeyText"
        Me.SearchKeyText.Size = New System.Drawing.Size(165, 21)
        Me.SearchKeyText.TabIndex = 7
        '
        'AnxAtr
        '
        Me.AnxAtr.AutoSize = True
        Me.AnxAtr.Location = New System.Drawing.Point(224, 17)
        Me.AnxAtr.Name = "AnxAtr"
        Me.AnxAtr.Size = New System.Drawing.Size(72, 16)
        Me.AnxAtr.TabIndex = 6
        Me.AnxAtr.Text = "附加属性"
        Me.AnxAtr.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FlowLayoutPanel1)
        Me.GroupBox2.Controls.Add(Me.ListBox1)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.ComboBox3)
        Me.GroupBox2.Controls.Add(Me.ComboBox2)
        Me.GroupBox2.Controls.Add(Me.ComboBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 42)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(419, 212)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "检索条件生成器"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.TextBox1)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(13, 46)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(260, 34)
        Me.FlowLayoutPanel1.TabIndex = 6
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(3, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(256, 21)
        Me.TextBox1.TabIndex = 0
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(16, 86)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(379, 112)
        Me.ListBox1.TabIndex = 5
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(278, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 22)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "增加条件"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"主题", "责任者", "编号", "主题词", "分类号", "文件日期", "密级Id", "保管期限Id", "全宗号Id", "档号", "存放地点Id", "缓急程度", "备注", "归档编号", "标识号"})
        Me.ComboBox3.Location = New System.Drawing.Point(122, 20)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(150, 20)
        Me.ComboBox3.TabIndex = 2
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(278, 20)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(120, 20)
        Me.ComboBox2.TabIndex = 1
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"", "与", "或", "与非"})
        Me.ComboBox1.Location = New System.Drawing.Point(16, 20)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(100, 20)
        Me.ComboBox1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(427, 260)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "快捷查询"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 320.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.AllFindentry, 1, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.AllFindcategory, 1, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.AllFindFullText, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.ALLFindAnxAtr, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.AllFindText, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Panel6, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.MjText, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.AllFindonlyArchive, 1, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.AllFindonlyNOArchive, 1, 8)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(10, 10)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 9
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(400, 230)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'AllFindentry
        '
        Me.AllFindentry.AutoSize = True
        Me.AllFindentry.Location = New System.Drawing.Point(83, 149)
        Me.AllFindentry.Name = "AllFindentry"
        Me.AllFindentry.Size = New System.Drawing.Size(96, 16)
        Me.AllFindentry.TabIndex = 4
        Me.AllFindentry.Text = "包含具体条目"
        Me.AllFindentry.UseVisualStyleBackColor = True
        '
        'AllFindcategory
        '
        Me.AllFindcategory.AutoSize = True
        Me.AllFindcategory.Location = New System.Drawing.Point(83, 125)
        Me.AllFindcategory.Name = "AllFindcategory"
        Me.AllFindcategory.Size = New System.Drawing.Size(60, 16)
        Me.AllFindcategory.TabIndex = 3
        Me.AllFindcategory.Text = "包含类"
        Me.AllFindcategory.UseVisualStyleBackColor = True
        '
        'AllFindFullText
        '
        Me.AllFindFullText.AutoSize = True
        Me.AllFindFullText.Location = New System.Drawing.Point(83, 101)
        Me.AllFindFullText.Name = "AllFindFullText"
        Me.AllFindFullText.Size = New System.Drawing.Size(132, 16)
        Me.AllFindFullText.TabIndex = 2
        Me.AllFindFullText.Text = "查找全文(全文检索)"
        Me.AllFindFullText.UseVisualStyleBackColor = True
        '
        'ALLFindAnxAtr
        '
        Me.ALLFindAnxAtr.AutoSize = True
        Me.ALLFindAnxAtr.Location = New System.Drawing.Point(83, 77)
        Me.ALLFindAnxAtr.Name = "ALLFindAnxAtr"
        Me.ALLFindAnxAtr.Size = New System.Drawing.Size(96, 16)
        Me.ALLFindAnxAtr.TabIndex = 1
        Me.ALLFindAnxAtr.Text = "查找附加属性"
        Me.ALLFindAnxAtr.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.AllFindTo)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.AllFindFrom)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(83, 51)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(314, 20)
        Me.Panel2.TabIndex = 7
        '
        'AllFindTo
        '
        Me.AllFindTo.Location = New System.Drawing.Point(164, -1)
        Me.AllFindTo.Name = "AllFindTo"
        Me.AllFindTo.Size = New System.Drawing.Size(108, 21)
        Me.AllFindTo.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(141, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "至"
        '
        'AllFindFrom
        '
        Me.AllFindFrom.Location = New System.Drawing.Point(26, 0)
        Me.AllFindFrom.Name = "AllFindFrom"
        Me.AllFindFrom.Size = New System.Drawing.Size(109, 21)
        Me.AllFindFrom.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "从"
        '
        'AllFindText
        '
        Me.AllFindText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AllFindText.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.AllFindText.Location = New System.Drawing.Point(83, 27)
        Me.AllFindText.Name = "AllFindText"
        Me.AllFindText.Size = New System.Drawing.Size(272, 21)
        Me.AllFindText.TabIndex = 5
        '
        'MjText
        '
        Me.MjText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.MjText.AutoSize = True
        Me.MjText.Location = New System.Drawing.Point(83, 0)
        Me.MjText.Name = "MjText"
        Me.MjText.Size = New System.Drawing.Size(314, 24)
        Me.MjText.TabIndex = 9
        Me.MjText.Text = "您能查找密级*以下的数据"
        Me.MjText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AllFindonlyArchive
        '
        Me.AllFindonlyArchive.AutoSize = True
        Me.AllFindonlyArchive.Location = New System.Drawing.Point(83, 173)
        Me.AllFindonlyArchive.Name = "AllFindonlyArchive"
        Me.AllFindonlyArchive.Size = New System.Drawing.Size(120, 16)
        Me.AllFindonlyArchive.TabIndex = 10
        Me.AllFindonlyArchive.Text = "不包含已归档信息"
        Me.AllFindonlyArchive.UseVisualStyleBackColor = True
        '
        'AllFindonlyNOArchive
        '
        Me.AllFindonlyNOArchive.AutoSize = True
        Me.AllFindonlyNOArchive.Location = New System.Drawing.Point(83, 197)
        Me.AllFindonlyNOArchive.Name = "AllFindonlyNOArchive"
        Me.AllFindonlyNOArchive.Size = New System.Drawing.Size(120, 16)
        Me.AllFindonlyNOArchive.TabIndex = 11
        Me.AllFindonlyNOArchive.Text = "只包含已归档信息"
        Me.AllFindonlyNOArchive.UseVisualStyleBackColor = True
        '
        'TypeTC
        '
        Me.TypeTC.Controls.Add(Me.TabPage1)
        Me.TypeTC.Controls.Add(Me.TabPage3)
        Me.TypeTC.Location = New System.Drawing.Point(6, 1)
        Me.TypeTC.Name = "TypeTC"
        Me.TypeTC.SelectedIndex = 0
        Me.TypeTC.Size = New System.Drawing.Size(435, 285)
        Me.TypeTC.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 27)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(74, 18)
        Me.Panel4.TabIndex = 12
        '
        'Path
        '
        Me.Path.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Path.AutoSize = True
        Me.Path.Location = New System.Drawing.Point(83, 0)
        Me.Path.Name = "Path"
        Me.Path.Size = New System.Drawing.Size(314, 24)
        Me.Path.TabIndex = 11
        Me.Path.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CatFindText
        '
        Me.CatFindText.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.CatFindText.Location = New System.Drawing.Point(83, 27)
        Me.CatFindText.Name = "CatFindText"
        Me.CatFindText.Size = New System.Drawing.Size(272, 21)
        Me.CatFindText.TabIndex = 5
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(83, 51)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(314, 18)
        Me.Panel5.TabIndex = 7
        '
        'CatFindFrom
        '
        Me.CatFindFrom.Location = New System.Drawing.Point(26, 0)
        Me.CatFindFrom.Name = "CatFindFrom"
        Me.CatFindFrom.Size = New System.Drawing.Size(109, 21)
        Me.CatFindFrom.TabIndex = 1
        '
        'CatFindTo
        '
        Me.CatFindTo.Location = New System.Drawing.Point(164, -1)
        Me.CatFindTo.Name = "CatFindTo"
        Me.CatFindTo.Size = New System.Drawing.Size(108, 21)
        Me.CatFindTo.TabIndex = 3
        '
        'CatFindAnxAtr
        '
        Me.CatFindAnxAtr.AutoSize = True
        Me.CatFindAnxAtr.Location = New System.Drawing.Point(83, 75)
        Me.CatFindAnxAtr.Name = "CatFindAnxAtr"
        Me.CatFindAnxAtr.Size = New System.Drawing.Size(96, 16)
        Me.CatFindAnxAtr.TabIndex = 1
        Me.CatFindAnxAtr.Text = "查找附加属性"
        Me.CatFindAnxAtr.UseVisualStyleBackColor = True
        '
        'CatFindFullText
        '
        Me.CatFindFullText.AutoSize = True
        Me.CatFindFullText.Location = New System.Drawing.Point(83, 99)
        Me.CatFindFullText.Name = "CatFindFullText"
        Me.CatFindFullText.Size = New System.Drawing.Size(132, 16)
        Me.CatFindFullText.TabIndex = 2
        Me.CatFindFullText.Text = "查找全文(全文检索)"
        Me.CatFindFullText.UseVisualStyleBackColor = True
        '
        'CatFindcategory
        '
        Me.CatFindcategory.AutoSize = True
        Me.CatFindcategory.Location = New System.Drawing.Point(83, 123)
        Me.CatFindcategory.Name = "CatFindcategory"
        Me.CatFindcategory.Size = New System.Drawing.Size(60, 16)
        Me.CatFindcategory.TabIndex = 3
        Me.CatFindcategory.Text = "包含类"
        Me.CatFindcategory.UseVisualStyleBackColor = True
        '
        'CatFindentry
        '
        Me.CatFindentry.AutoSize = True
        Me.CatFindentry.Location = New System.Drawing.Point(83, 147)
        Me.CatFindentry.Name = "CatFindentry"
        Me.CatFindentry.Size = New System.Drawing.Size(96, 16)
        Me.CatFindentry.TabIndex = 4
        Me.CatFindentry.Text = "包含具体条目"
        Me.CatFindentry.UseVisualStyleBackColor = True
        '
        'AllSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(444, 325)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TypeTC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AllSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "全数据库检索"
        Panel6.ResumeLayout(False)
        Panel6.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TypeTC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents DateTimePicker3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker4 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents FullText As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents SearchKeyText As System.Windows.Forms.TextBox
    Friend WithEvents AnxAtr As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AllFindentry As System.Windows.Forms.CheckBox
    Friend WithEvents AllFindcategory As System.Windows.Forms.CheckBox
    Friend WithEvents AllFindFullText As System.Windows.Forms.CheckBox
    Friend WithEvents ALLFindAnxAtr As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents AllFindTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AllFindFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AllFindText As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MjText As System.Windows.Forms.Label
    Friend WithEvents AllFindonlyArchive As System.Windows.Forms.CheckBox
    Friend WithEvents AllFindonlyNOArchive As System.Windows.Forms.CheckBox
    Friend WithEvents TypeTC As System.Windows.Forms.TabControl
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Path As System.Windows.Forms.Label
    Friend WithEvents CatFindText As System.Windows.Forms.TextBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents CatFindFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents CatFindTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents CatFindAnxAtr As System.Windows.Forms.CheckBox
    Friend WithEvents CatFindFullText As System.Windows.Forms.CheckBox
    Friend WithEvents CatFindcategory As System.Windows.Forms.CheckBox
    Friend WithEvents CatFindentry As System.Windows.Forms.CheckBox

End Class
