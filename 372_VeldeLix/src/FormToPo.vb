''' <summary>
''' The hidden top window of the library (written from its caller PubFun.ReshToPo, which shows it once,
''' hides it and sets its Top).
''' </summary>
Public Class FormToPo : Inherits Form
    Public Sub New()
        Me.ShowInTaskbar = False
    End Sub
End Class
