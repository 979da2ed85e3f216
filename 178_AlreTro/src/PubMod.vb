' Holds program-wide state and the entry point: the shared master connection, a backup path stored
' in the current user's registry, and the choice of which form to show. main searches the whole
' command line for THInst, which the installer's Committed handler passes. In that case it first
' opens the master connection through starRun, because the install form attaches the database
' through it, and then shows the install form topmost and centred. Otherwise it shows FormStar.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration.Install
Imports System.Reflection
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System


Public Module PubMod
    ''' <summary>
    ''' Assigned by starRun and left open; nothing in this module closes it.
    ''' </summary>
    Public cunn As SqlConnection
    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    Public Function GetPath() As String
        Dim resis As Microsoft.Win32.RegistryKey
        resis = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexWeb", False)
        If Not resis Is Nothing Then
            ' Returns an empty string both when the key is missing and when the value is missing,
            ' so callers can't tell the two apart.
            GetPath = resis.GetValue("bakPath", "")
        Else
            GetPath = ""
        End If
    End Function
    Public Sub SetPath(ByVal bakPath As String)
        ' Registry.SetValue creates the key if it doesn't exist yet.
        Registry.SetValue("HKEY_CURRENT_USER\" & "Software\Valmenix\mireMexWeb", "bakPath", bakPath, RegistryValueKind.String)
    End Sub
    Public Function starRun() As Boolean
        Try
            ' On failure cunn still holds the new, unopened connection object.
            cunn = New SqlConnection("server=localhost;database=master;Integrated Security=true")
            cunn.Open()
            starRun = True
        Catch ex As Exception
            MessageBox.Show("本地登陆连接SqlServer服务系统失败！" & vbCrLf & _
                        "1、是否已安装SqlServer服务；" & vbCrLf & _
                        "2、SqlServer是否充许本地window连接；" & vbCrLf & _
                        "3、错误描述：" & Err.Description)
            starRun = False
        End Try
    End Function
    <STAThread()> _
    Public Sub main()
        Application.EnableVisualStyles()
        Dim userstr As String
        userstr = Environment.CommandLine
        ' This is a substring match, so any argument containing THInst selects install mode.
        If userstr.IndexOf("THInst") > -1 Then
            If Not starRun() Then
                Exit Sub
            End If
            FormTHInst.TopMost = True
            FormTHInst.StartPosition = FormStartPosition.CenterScreen
            FormTHInst.ShowDialog()
            FormTHInst.Dispose()

        Else
            FormStar.ShowDialog()
            ' Disposed while the program runs: Mono's finalizer can't dispose a form that owns another.
            FormStar.Dispose()
        End If
    End Sub

End Module
