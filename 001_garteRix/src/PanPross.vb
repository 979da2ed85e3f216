''' <summary>
''' A progress panel docked at the top of its container, pairing a progress bar with a value/maximum
''' counter label and a caption text box that the Text property reads and writes.
''' </summary>
Public Class PanPross

    Public Sub New()
        '调用设计器生成的必需代码
        InitializeComponent()
        '在 InitializeComponent() 调用之后添加任何初始化
        Me.Dock = DockStyle.Top

    End Sub

    Public Property MaxVal() As Integer
        Get
            MaxVal = [ProBar].Maximum
        End Get
        Set(ByVal value As Integer)
            [ProBar].Maximum = value
            Me.Label1.Text = [ProBar].Value & "/" & [ProBar].Maximum
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Value = [ProBar].Value
        End Get
        Set(ByVal value As Integer)
            ' ProgressBar throws when the value falls outside Minimum..Maximum, so raise MaxVal
            ' before setting a larger value. A value of 3 with a maximum of 10 shows "3/10".
            [ProBar].Value = value
            Me.Label1.Text = [ProBar].Value & "/" & [ProBar].Maximum
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Text = Me.TextBox1.Text
        End Get
        Set(ByVal value As String)
            Me.TextBox1.Text = value
        End Set
    End Property

End Class
