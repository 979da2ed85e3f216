''' <summary>
''' Top-docked control pairing a progress bar with a counter label and a text box. Setting MaxVal or
''' Value redraws the label as "value/maximum", so Value 3 with MaxVal 10 shows 3/10. Text reads and
''' writes the text box.
''' </summary>
Public Class PanPross

    Public Sub New()
        InitializeComponent()
        Me.Dock = DockStyle.Top
    End Sub

    Public Property MaxVal() As Integer
        Get
            Return Me.ProBar.Maximum
        End Get
        Set(ByVal value As Integer)
            Me.ProBar.Maximum = value
            Me.Label1.Text = Me.ProBar.Value & "/" & Me.ProBar.Maximum
        End Set
    End Property
    Public Property Value() As Integer
        Get
            Return Me.ProBar.Value
        End Get
        Set(ByVal newValue As Integer)
            Me.ProBar.Value = newValue
            Me.Label1.Text = Me.ProBar.Value & "/" & Me.ProBar.Maximum
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal value As String)
            Me.TextBox1.Text = value
        End Set
    End Property
End Class
