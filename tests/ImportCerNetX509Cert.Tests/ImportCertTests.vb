Imports System.IO
Imports ImportCer_Net.X509Cert

''' <summary>
''' The start form's import (导入) of a PFX made by the test (openssl: a certificate and its key),
''' into the user's store that the crypt32 stand-in keeps under $HOME/.crypt32 (HOME a folder made
''' for the run).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ImportCertTests
    Private Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "cert" & Now.ToString("HHmmssfff"))
    Private ReadOnly Pfx As String = Path.Combine(Root, "test.pfx")
    Private savedHome As String
    Private f As Main

    Private Shared Sub OpenSsl(ByVal args As String)
        Dim p As Process = Process.Start(New ProcessStartInfo("openssl", args) With {.WorkingDirectory = Root, .UseShellExecute = False, .RedirectStandardError = True})
        p.StandardError.ReadToEnd()
        p.WaitForExit()
    End Sub

    <OneTimeSetUp>
    Public Sub MakePfx()
        Directory.CreateDirectory(Path.Combine(Root, "home"))
        OpenSsl("req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -days 30 -subj /CN=ImportTest/O=Enterprise")
        OpenSsl("pkcs12 -export -inkey key.pem -in cert.pem -out test.pfx -passout pass:pfx123")
        savedHome = Environment.GetEnvironmentVariable("HOME")
        Environment.SetEnvironmentVariable("HOME", Path.Combine(Root, "home"))
    End Sub

    <OneTimeTearDown>
    Public Sub Drop()
        Environment.SetEnvironmentVariable("HOME", savedHome)
        Directory.Delete(Root, True)
    End Sub

    <SetUp>
    Public Sub Open()
        f = New Main()
        f.Show()
    End Sub

    <TearDown>
    Public Sub Close()
        f.Close()
    End Sub

    Private Function Store() As String()
        Dim my As String = Path.Combine(Root, "home/.crypt32/My")
        Return If(Directory.Exists(my), Directory.GetFiles(my), New String() {})
    End Function

    Private Function Ctl(Of T As Control)(ByVal name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Private Sub Import(ByVal password As String)
        Ctl(Of TextBox)("TxtFile").Text = Pfx
        Ctl(Of TextBox)("TxtPassword").Text = password
        Ctl(Of Button)("BtnImport").PerformClick()
    End Sub

    <Test>
    Public Sub WrongPasswordIsRefused()
        Dim before As Integer = Store().Length
        Import("wrong")
        Assert.AreEqual("证书密码错误", Ctl(Of Label)("LabMsg").Text)
        Assert.AreEqual(0, Ctl(Of ListView)("ListCert").Items.Count)
        Assert.AreEqual(before, Store().Length)
    End Sub

    <Test>
    Public Sub ImportsThePfxAndListsItsCertificate()
        Import("pfx123")
        Assert.AreEqual("已导入 1 个证书", Ctl(Of Label)("LabMsg").Text)
        Assert.AreEqual(1, Ctl(Of ListView)("ListCert").Items.Count)
        StringAssert.Contains("CN=ImportTest", Ctl(Of ListView)("ListCert").Items(0).Text)
        Dim stored As New Security.Cryptography.X509Certificates.X509Certificate(Store().Single())
        Assert.AreEqual(Ctl(Of ListView)("ListCert").Items(0).Text, stored.Subject)
    End Sub
End Class
