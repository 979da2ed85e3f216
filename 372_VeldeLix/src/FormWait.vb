''' <summary>
''' The wait window of a long job (written from its callers: PubFun.TreeStar, Cls_SetRpt): the text
''' of the step under way and its progress.
''' </summary>
Public Class FormWait : Inherits Form
    Private ReadOnly LabText As New Label With {.Dock = DockStyle.Top, .Height = 30, .TextAlign = ContentAlignment.MiddleCenter}
    Private ReadOnly PBar As New ProgressBar With {.Dock = DockStyle.Bottom, .Maximum = 16}

    Public Sub New()
        Me.Text = "请等候"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(300, 60)
        Me.Controls.Add(LabText)
        Me.Controls.Add(PBar)
    End Sub

    Public Property PText() As String
        Get
            Return LabText.Text
        End Get
        Set(ByVal Value As String)
            LabText.Text = Value
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return PBar.Value
        End Get
        Set(ByVal Value As Integer)
            PBar.Value = Math.Min(Value, PBar.Maximum)
        End Set
    End Property
End Class
