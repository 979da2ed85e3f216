Imports ZaltaTro.ClToMod

''' <summary>SysInitVal.ini and the other INI files, read and written through ClToMod as the pages do.</summary>
<TestFixture>
Public Class IniTests
    Private dir As String

    <SetUp>
    Public Sub MakeDir()
        dir = IO.Path.Combine(IO.Path.GetTempPath(), "initest_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
    End Sub

    <TearDown>
    Public Sub DropDir()
        IO.Directory.Delete(dir, True)
    End Sub

    <Test>
    Public Sub WriteIni_ThenSGetINI_ReadsValueBack_MissingKeyGivesDefault()
        Dim ini As String = dir & "\SysInitVal.ini"
        WriteIni(ini, "login", "ServerName", "127.0.0.1,14330")
        WriteIni(ini, "login", "SysTitle", "办公系统")
        Assert.AreEqual("127.0.0.1,14330", sGetINI(ini, "login", "ServerName", ""))
        Assert.AreEqual("办公系统", sGetINI(ini, "LOGIN", "systitle", ""))
        Assert.AreEqual("none", sGetINI(ini, "login", "DataBaseName", "none"))
    End Sub

    <Test>
    Public Sub WriteIni_ValueWithLineBreaks_StaysOnOneLine()
        Dim ini As String = dir & "\Err.ini"
        WriteIni(ini, "err", "first", "line one" & vbCrLf & "other=x")
        WriteIni(ini, "err", "second", "2")
        Assert.AreEqual("line one  other=x", sGetINI(ini, "err", "first", ""))
        Assert.AreEqual("", sGetINI(ini, "err", "other", ""))
        Assert.AreEqual("2", sGetINI(ini, "err", "second", ""))
    End Sub

    <Test, Timeout(20000)>
    Public Sub RsToBin_DatabaseErrorInARequest_GivesZeroAndGoesToTheErrLog()
        ' A site in dir: no dialog can be shown there, the error goes to its ErrLog.
        AppDomain.CurrentDomain.SetData(".appPath", dir & "/")
        Web.HttpContext.Current = New Web.HttpContext(New Web.Hosting.SimpleWorkerRequest("/", dir, "x.aspx", "", New IO.StringWriter()))
        Try
            Dim down As New Data.SqlClient.SqlConnection("data source=127.0.0.1,1;connect timeout=1")
            Assert.AreEqual(0, rsToBin(New IO.MemoryStream(New Byte() {1}), 1, 1, ".txt", "Mail_Attach", down, "", 0))
            Assert.AreEqual(1, IO.Directory.GetFiles(dir & "/ErrLog").Length)
        Finally
            Web.HttpContext.Current = Nothing
        End Try
    End Sub
End Class
