' Dialog for choosing the program path tied to one file suffix: the caller sets Suffix before
' showing it, Load fills the box from the current user's Extension registry key, and OK passes
' suffix and text to AToMod.SetRegExtPath.
Imports Microsoft.Win32
Imports BraneRa

Public Class FormSet

    Private _Suffix As String = String.Empty

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' The path is passed on only here; Cancel passes nothing.
        AToMod.SetRegExtPath(_Suffix, txtExtPath.Text)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub
    Public Property Suffix() As String
        Get
            Return _Suffix
        End Get
        Set(ByVal value As String)
            _Suffix = value
        End Set
    End Property

    Private Sub butDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDisk.Click
        ' Seeding FileName opens the picker at the current path, and cancelling the picker keeps
        ' the text unchanged.
        OpenFdlg.FileName = txtExtPath.Text
        If OpenFdlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtExtPath.Text = OpenFdlg.FileName
        End If

    End Sub

    Private Sub FormSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no suffix set, no icon, label or stored path is shown.
        If _Suffix = String.Empty Then
            Exit Sub
        End If

        ' The key is opened read-only, and a missing key gives Nothing, which is handled below.
        Dim reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb\Extension", False)
        PictureBox1.Image = AToMod.GetIcon(_Suffix, 0).ToBitmap
        Label2.Text = "文件类型:" & _Suffix
        If reg IsNot Nothing Then
            ' A suffix with no stored value shows an empty box.
            txtExtPath.Text = CStr(reg.GetValue(_Suffix, ""))
            reg.Close()
        Else
            txtExtPath.Text = ""
        End If
    End Sub
End Class
