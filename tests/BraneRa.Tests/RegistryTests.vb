Imports Microsoft.Win32
Imports BraneRa.AToMod

''' <summary>
''' The settings BraneRa keeps in HKCU\Software\Valmenix\mireMexWeb: editor per file type, the
''' stored login and the web service address. Each test puts back what it changed.
''' </summary>
<TestFixture>
Public Class RegistryTests
    Private Const KeyPath As String = "Software\Valmenix\mireMexWeb"
    Private savedLogin As Object, savedUrl As Object

    <SetUp>
    Public Sub Save()
        Dim k As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPath, False)
        savedLogin = Nothing : savedUrl = Nothing
        If k IsNot Nothing Then savedLogin = k.GetValue("ClentUspw") : savedUrl = k.GetValue("linkUrl")
    End Sub

    <TearDown>
    Public Sub Restore()
        Dim k As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyPath)
        If savedLogin Is Nothing Then k.DeleteValue("ClentUspw", False) Else k.SetValue("ClentUspw", savedLogin, RegistryValueKind.Binary)
        If savedUrl Is Nothing Then k.DeleteValue("linkUrl", False) Else k.SetValue("linkUrl", savedUrl)
        Dim ext As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPath & "\Extension", True)
        If ext IsNot Nothing Then ext.DeleteValue(".brtest", False)
    End Sub

    <Test>
    Public Sub ExtPath_WithOrWithoutDot_IsStoredUnderTheDottedName()
        SetRegExtPath("brtest", "/opt/editor")
        Dim ext As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPath & "\Extension", False)
        Assert.AreEqual("/opt/editor", ext.GetValue(".brtest"))
        Assert.AreEqual("/opt/editor", GetRegExtPath("brtest"))
        SetRegExtPath(".brtest", "/opt/other")
        Assert.AreEqual("/opt/other", GetRegExtPath(".brtest"))
    End Sub

    <Test>
    Public Sub Login_IsStoredProtectedAndReadBack()
        SetRegUsrPsw("admin", "pa|ss")
        Dim raw As Byte() = Registry.CurrentUser.OpenSubKey(KeyPath).GetValue("ClentUspw")
        Assert.AreEqual(-1, System.Text.Encoding.Default.GetString(raw).IndexOf("admin"))
        Dim usr As String = Nothing, psw As String = Nothing
        GetRegUsrPsw(usr, psw)
        Assert.AreEqual("admin", usr)
        Assert.AreEqual("pa|ss", psw)
    End Sub

    <Test>
    Public Sub Login_InTheOlderXorForm_IsStillRead()
        ' ChangeUsrPsw gives the older form (XOR, URL-encoded) that GetRegUsrPsw falls back to.
        Dim old As Byte() = System.Web.HttpUtility.UrlDecodeToBytes(ChangeUsrPsw("user1", "pw1"))
        Registry.SetValue("HKEY_CURRENT_USER\" & KeyPath, "ClentUspw", old, RegistryValueKind.Binary)
        Dim usr As String = Nothing, psw As String = Nothing
        GetRegUsrPsw(usr, psw)
        Assert.AreEqual("user1", usr)
        Assert.AreEqual("pw1", psw)
    End Sub

    <Test>
    Public Sub WebService_AddressIsTheLinkUrlSetting()
        SetRegUrl("http://127.0.0.1:8080/3Hmisweb/SerZaltatro.asmx")
        Assert.AreEqual("http://127.0.0.1:8080/3Hmisweb/SerZaltatro.asmx", New ClsTo_Zot().SerConnect.Url)
    End Sub
End Class
