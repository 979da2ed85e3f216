Imports System.IO

''' <summary>
''' The setup wizard started as the program (its Main, in an application domain of its own, so
''' that My.Application.Info.DirectoryPath is the program's folder) and clicked through its form,
''' against stand-in installers made for the run in the folders beside it: the first a Tk window
''' titled as the .NET installer (the wizard waits for that window to come and go), the second a
''' program, the last three through a stand-in msiexec.exe on the PATH. Each writes its line into a
''' log a moment after it starts, so a step that did not wait for it finds no line.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RunInstTests
    Private Shared ReadOnly Dir As String = TestContext.CurrentContext.TestDirectory
    Private Shared ReadOnly LogFile As String = Path.Combine(Dir, "runinst.log")
    Private ReadOnly Made() As String = {"DotNetFx", "SQL2005Express", "bin"}

    Private Shared Sub Script(ByVal path As String, ByVal text As String)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllText(path, text)
        Process.Start("chmod", "+x """ & path & """").WaitForExit()
    End Sub

    <OneTimeSetUp>
    Public Sub MakeInstallers()
        Dim say As String = "#!/bin/sh" & vbLf & "sleep 0.3; echo ""$(basename ""$0"") $*"" >> """ & LogFile & """" & vbLf
        Script(Path.Combine(Dir, "DotNetFx/dotnetfx20.exe"), "#!/usr/bin/wish" & vbLf &
               "wm title . ""Microsoft .NET Framework 2.0 安装程序""" & vbLf &
               "after 500 {set f [open " & LogFile & " a]; puts $f dotnetfx20.exe; close $f; exit}" & vbLf)
        Script(Path.Combine(Dir, "SQL2005Express/SQLEXPR_ADV_CHS.EXE"), say)
        Script(Path.Combine(Dir, "bin/msiexec.exe"), say)
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Dir, "bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    <OneTimeTearDown>
    Public Sub DropInstallers()
        For Each d As String In Made
            Directory.Delete(Path.Combine(Dir, d), True)
        Next
        File.Delete(LogFile)
    End Sub

    Private Shared Function LogLines() As String()
        Return If(File.Exists(LogFile), File.ReadAllLines(LogFile), New String() {})
    End Function

    ''' <summary>
    ''' Starts runInst.exe and, once its form is up, clicks the buttons named by their index
    ''' ("0" 下一步, "1" 跳过); gives, per click, the log's line count, the list's item of that step
    ''' and the label, then the form's state.
    ''' </summary>
    Private Shared Function Run(ByVal clicks As String) As String()
        Dim domain As AppDomain = AppDomain.CreateDomain("runInst", Nothing, Dir, "", False)
        Try
            domain.SetData("clicks", clicks)
            domain.DoCallBack(AddressOf DriveWhenShown)
            domain.ExecuteAssembly(Path.Combine(Dir, "runInst.exe"))
            Return DirectCast(domain.GetData("seen"), String())
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Sub DriveWhenShown()
        AddHandler Application.Idle, AddressOf Drive
    End Sub

    Private Shared Sub Drive(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler Application.Idle, AddressOf Drive
        Dim f As Form = Application.OpenForms(0)
        Dim list As ListBox = DirectCast(f.Controls.Find("List1", True)(0), ListBox)
        Dim seen As New List(Of String)
        Dim clicks As String = CStr(AppDomain.CurrentDomain.GetData("clicks"))
        For i As Integer = 0 To clicks.Length - 1
            DirectCast(f.Controls.Find("_Command1_" & clicks(i), True)(0), Button).PerformClick()
            If i < list.Items.Count Then seen.Add(LogLines().Length & " " & list.Items(i) & " " & f.Controls.Find("Label1", True)(0).Text)
        Next
        seen.Add(If(f.Visible, "open", "closed"))
        AppDomain.CurrentDomain.SetData("seen", seen.ToArray())
        If f.Visible Then f.Close()
    End Sub

    <Test>
    Public Sub NextRunsEachInstallerAndWaitsForIt()
        Dim seen() As String = Run("000000")
        ' Each click returns once its installer has finished (its line written).
        Assert.AreEqual({"1 1、微软DotNet20框架运行库安装完成。 2、SQL2005Express",
                         "2 2、SQL2005Express安装完成。 3、3Hmis数据库管理工具",
                         "3 3、3Hmis数据库管理工具安装完成。 4、mireMexWeb服务器站点",
                         "4 4、mireMexWeb服务器站点安装完成。 5、3Hmis桌面工具系列",
                         "5 5、3Hmis桌面工具系列安装完成。 6、完成"}, seen.Take(5).ToArray())
        Assert.AreEqual("closed", seen(5))
        Assert.AreEqual({"dotnetfx20.exe", "SQLEXPR_ADV_CHS.EXE ",
            "msiexec.exe /i " & Dir & "/mireMexData/mireMexDataInst.msi",
            "msiexec.exe /i " & Dir & "/mireMexWeb/3Hmisweb460.msi",
            "msiexec.exe /i " & Dir & "/3Hmis桌面工具/RalveVexNet.msi"}, LogLines())
    End Sub

    <Test>
    Public Sub NextReportsADotNetInstallerThatDidNotStart()
        Dim exe As String = Path.Combine(Dir, "DotNetFx/dotnetfx20.exe"), before As Integer = LogLines().Length
        File.Move(exe, exe & ".off")
        Try
            Assert.AreEqual({before & " 1、微软DotNet20框架运行库安装失败！~ 2、SQL2005Express", "open"}, Run("0"))
        Finally
            File.Move(exe & ".off", exe)
        End Try
    End Sub

    <Test>
    Public Sub SkipLeavesTheStepOut()
        Dim before As Integer = LogLines().Length
        Dim seen() As String = Run("1")
        Assert.AreEqual({before & " 1、跳过 安装微软DotNet20框架运行库！ 2、SQL2005Express", "open"}, seen)
    End Sub
End Class
