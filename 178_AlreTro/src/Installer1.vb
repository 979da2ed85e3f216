Imports System.ComponentModel
Imports Microsoft.Win32

''' <summary>
''' RunInstaller(True) makes setup tooling run this class during installation.
''' </summary>
<RunInstaller(True)> Public Class Installer1
    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region
    ''' <summary>
    ''' Runs after setup commits and starts the tool with "THInst" so it opens straight into the
    ''' install dialog.
    ''' </summary>
    Private Sub Installer1_Committed(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.Committed
        Dim InstPath As String
        Dim reskey As Microsoft.Win32.RegistryKey
        reskey = Registry.CurrentUser.OpenSubKey("Software\Valmenix\mireMexTools", False)
        ' Without this key nothing is launched.
        If reskey Is Nothing Then
            Exit Sub
        End If
        ' Reads the key's default value as the tool folder; an empty value skips the launch.
        InstPath = reskey.GetValue("", "").ToString.Trim
        If InstPath <> "" Then
            Process.Start(InstPath + "\AlreTro.exe", "THInst")
        End If


    End Sub
End Class
