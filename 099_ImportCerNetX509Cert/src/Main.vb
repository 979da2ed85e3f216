Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The start form: a PFX file and its password; 导入 imports it into the user's store (Cert.Read)
''' and lists the certificates imported with their keys. A file that is no PFX, or a wrong password,
''' is refused before the import (PFXIsPFXBlob, PFXVerifyPassword).
''' </summary>
Public Class Main
    Private Sub BtnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBrowse.Click
        Using dlg As New OpenFileDialog()
            dlg.Filter = "个人信息交换(*.pfx;*.p12)|*.pfx;*.p12|所有文件(*.*)|*.*"
            If dlg.ShowDialog(Me) = DialogResult.OK Then TxtFile.Text = dlg.FileName
        End Using
    End Sub

    Private Sub BtnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnImport.Click
        If Not File.Exists(TxtFile.Text) Then
            LabMsg.Text = "请选择证书文件"
            Return
        End If
        Dim bytes As Byte() = File.ReadAllBytes(TxtFile.Text)
        Dim blob As New WIN32.CRYPT_DATA_BLOB
        blob.cbData = bytes.Length
        blob.pbData = Marshal.AllocHGlobal(bytes.Length)
        Marshal.Copy(bytes, 0, blob.pbData, bytes.Length)
        Dim isPfx As Boolean = WIN32.PFXIsPFXBlob(blob)
        Dim passwordOk As Boolean = isPfx AndAlso WIN32.PFXVerifyPassword(blob, TxtPassword.Text, 0)
        Marshal.FreeHGlobal(blob.pbData)
        If Not isPfx Then
            LabMsg.Text = "不是PFX证书文件"
            Return
        End If
        If Not passwordOk Then
            LabMsg.Text = "证书密码错误"
            Return
        End If
        Try
            Dim certs As X509Certificate() = Cert.Read(TxtFile.Text, TxtPassword.Text)
            ListCert.Items.Clear()
            For Each c As X509Certificate In certs
                ListCert.Items.Add(New ListViewItem(New String() {c.Subject, c.Issuer, c.GetExpirationDateString()}))
            Next
            LabMsg.Text = "已导入 " & certs.Length & " 个证书"
        Catch ex As Exception
            LabMsg.Text = ex.Message
        End Try
    End Sub
End Class
