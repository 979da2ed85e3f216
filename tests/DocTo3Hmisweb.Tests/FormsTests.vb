Imports Microsoft.Win32
Imports BraneRa.AToMod
Imports DocTo3Hmisweb

''' <summary>
''' The settings tool, driven through its own forms as a user would (needs a display; test.sh
''' starts Xvfb where none is set). Each test puts back the registry values it changed.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FormsTests
    Private Const Ext As String = ".dt3test"
    Private savedRember, savedProCount As Integer

    <SetUp>
    Public Sub Save()
        savedRember = GetRegVal("Rember")
        savedProCount = GetRegVal("ProCount")
    End Sub

    <TearDown>
    Public Sub Restore()
        SetRegVal("Rember", savedRember)
        SetRegVal("ProCount", savedProCount)
        Dim k As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb\Extension", True)
        If k IsNot Nothing Then k.DeleteValue(Ext, False)
    End Sub

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>The path the list shows for Ext, or Nothing when Ext is not listed.</summary>
    Private Shared Function ListedPath() As String
        Dim main As New FormRegExt
        main.Show()
        Try
            For Each it As ListViewItem In DirectCast(Ctl(main, "ListVExt"), ListView).Items
                If it.Text = Ext Then Return it.SubItems(1).Text
            Next
            Return Nothing
        Finally
            main.Close()
        End Try
    End Function

    <Test>
    Public Sub AddThenChangeMapping_ListShowsEachAfterReopening()
        Dim add As New FormAdd
        add.Show()
        Ctl(add, "TextBox1").Text = Ext
        Ctl(add, "txtExtPath").Text = "/usr/bin/editor1"
        DirectCast(Ctl(add, "OK_Button"), Button).PerformClick()
        Assert.AreEqual("/usr/bin/editor1", GetRegExtPath(Ext))
        Assert.AreEqual("/usr/bin/editor1", ListedPath())

        Dim change As New FormSet
        change.Suffix = Ext
        change.Show()
        Assert.AreEqual("/usr/bin/editor1", Ctl(change, "txtExtPath").Text)
        Ctl(change, "txtExtPath").Text = "/usr/bin/editor2"
        DirectCast(Ctl(change, "OK_Button"), Button).PerformClick()
        Assert.AreEqual("/usr/bin/editor2", GetRegExtPath(Ext))
        Assert.AreEqual("/usr/bin/editor2", ListedPath())
    End Sub

    <Test>
    Public Sub TransferModeAndThreads_AreKeptInTheirBits()
        SetRegVal("Rember", 1)
        SetRegVal("ProCount", 0)
        Dim main As New FormRegExt
        main.Show()
        Try
            Assert.AreEqual(3, GetRegVal("ProCount"), "an unset thread count becomes 3")
            DirectCast(Ctl(main, "RadServerSql"), RadioButton).PerformClick()
            Assert.AreEqual(5, GetRegVal("Rember"))
            DirectCast(Ctl(main, "cmdProCount"), ComboBox).SelectedItem = "5"
            Assert.AreEqual(5, GetRegVal("ProCount"))
        Finally
            main.Close()
        End Try
        main = New FormRegExt
        main.Show()
        Try
            Assert.IsTrue(DirectCast(Ctl(main, "RadServerSql"), RadioButton).Checked)
            Assert.AreEqual("5", Ctl(main, "cmdProCount").Text)
            DirectCast(Ctl(main, "RadServerWeb"), RadioButton).PerformClick()
            Assert.AreEqual(1, GetRegVal("Rember"))
        Finally
            main.Close()
        End Try
    End Sub
End Class
