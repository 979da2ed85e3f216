Imports System.Data.SqlClient
Imports System.IO
Imports BraneRa

''' <summary>
''' The direct SQL path (AToSer.RequestCls): each procedure's parameters come from its ParName
''' indexes, in order, with the values by position. A failed call logs them (the password masked)
''' in the error folder, which is where these tests read them.
''' </summary>
<TestFixture>
Public Class RequestClsTests
    Private errDir As String

    <SetUp>
    Public Sub MakeDir()
        errDir = Path.Combine(Path.GetTempPath(), "braneRa-err-" & Guid.NewGuid().ToString("N"))
    End Sub

    <TearDown>
    Public Sub RemoveDir()
        If Directory.Exists(errDir) Then Directory.Delete(errDir, True)
    End Sub

    Private Function Logged(ByVal proName As String, ByVal values As String()) As String
        Dim result As DataSet = AToSer.RequestCls(New SqlConnection(), proName, values, 1, errDir)
        Assert.IsNull(result)
        Return File.ReadAllText(Directory.GetFiles(errDir, "*.err")(0))
    End Function

    <Test>
    Public Sub KnownProcedure_ParametersFollowItsMap_PasswordMasked()
        Dim log As String = Logged("GetRight", New String() {"7", "secret", "42"})
        StringAssert.Contains("@OperationUid=7", log)
        StringAssert.Contains("@Pslwd=******", log)
        StringAssert.Contains("@ID=42", log)
        StringAssert.DoesNotContain("secret", log)
    End Sub

    <Test>
    Public Sub UnknownProcedure_WithThreeValues_GetsUidPasswordAndCid()
        Dim log As String = Logged("nosuchproc", New String() {"7", "pw", "*null*"})
        StringAssert.Contains("@OperationUid=7", log)
        StringAssert.Contains("@CID=<Null>", log)
    End Sub
End Class
