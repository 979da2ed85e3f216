<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtFile = New System.Windows.Forms.TextBox
        Me.BtnBrowse = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.BtnImport = New System.Windows.Forms.Button
        Me.ListCert = New System.Windows.Forms.ListView
        Me.ColSubject = New System.Windows.Forms.ColumnHeader
        Me.ColIssuer = New System.Windows.Forms.ColumnHeader
        Me.ColExpire = New System.Windows.Forms.ColumnHeader
        Me.LabMsg = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Size = New System.Drawing.Size(70, 20)
        Me.Label1.Text = "证书文件："
        Me.TxtFile.Location = New System.Drawing.Point(85, 12)
        Me.TxtFile.Name = "TxtFile"
        Me.TxtFile.Size = New System.Drawing.Size(330, 21)
        Me.BtnBrowse.Location = New System.Drawing.Point(421, 10)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.BtnBrowse.Text = "浏览..."
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Size = New System.Drawing.Size(70, 20)
        Me.Label2.Text = "密码："
        Me.TxtPassword.Location = New System.Drawing.Point(85, 41)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = "*"c
        Me.TxtPassword.Size = New System.Drawing.Size(330, 21)
        Me.BtnImport.Location = New System.Drawing.Point(421, 39)
        Me.BtnImport.Name = "BtnImport"
        Me.BtnImport.Size = New System.Drawing.Size(75, 23)
        Me.BtnImport.Text = "导入"
        Me.ListCert.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColSubject, Me.ColIssuer, Me.ColExpire})
        Me.ListCert.FullRowSelect = True
        Me.ListCert.Location = New System.Drawing.Point(12, 72)
        Me.ListCert.Name = "ListCert"
        Me.ListCert.Size = New System.Drawing.Size(484, 200)
        Me.ListCert.View = System.Windows.Forms.View.Details
        Me.ColSubject.Text = "颁发给"
        Me.ColSubject.Width = 180
        Me.ColIssuer.Text = "颁发者"
        Me.ColIssuer.Width = 180
        Me.ColExpire.Text = "截止日期"
        Me.ColExpire.Width = 120
        Me.LabMsg.Location = New System.Drawing.Point(12, 280)
        Me.LabMsg.Name = "LabMsg"
        Me.LabMsg.Size = New System.Drawing.Size(484, 20)
        Me.ClientSize = New System.Drawing.Size(508, 306)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.TxtFile, Me.BtnBrowse, Me.Label2, Me.TxtPassword, Me.BtnImport, Me.ListCert, Me.LabMsg})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入PFX证书"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtFile As System.Windows.Forms.TextBox
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents BtnImport As System.Windows.Forms.Button
    Friend WithEvents ListCert As System.Windows.Forms.ListView
    Friend WithEvents ColSubject As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColIssuer As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColExpire As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabMsg As System.Windows.Forms.Label
End Class
