''' <summary>
''' Dialog that, on OK, passes the TextBox1 text and the extension path text to
''' BraneRa.AToMod.SetRegExtPath and then closes with an OK result; Cancel closes with a Cancel
''' result. The browse button fills the path box from a file picker.
''' </summary>
Public Class FormAdd

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        BraneRa.AToMod.SetRegExtPath(Me.TextBox1.Text, Me.txtExtPath.Text)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub butDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDisk.Click
        Me.OpenFdlg.FileName = Me.txtExtPath.Text
        ' The picker opens on the current path, and the path box changes only when the picker
        ' returns OK.
        If (Me.OpenFdlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Me.txtExtPath.Text = Me.OpenFdlg.FileName
        End If
    End Sub

    Private Sub FormSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
