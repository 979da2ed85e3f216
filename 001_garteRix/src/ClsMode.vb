Imports System.Data.SqlClient

''' <summary>
''' garteRix's own module, written from its callers (UpdataForm, TreeFor3Hmis): the tree's node, the
''' objects the copy shares, its log, rsToBin with the operator's password, SendMessage. The data
''' classes are ZaltaTro's; the tree sends its operator's password once (Cls_IsSysAdmin) for the
''' classes it then makes, as a module with shared credentials does.
''' </summary>
Public Module ClsMode
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Public Const WM_HSCROLL As Integer = &H114
    Public Const SB_LEFT As Integer = 6

    Public ListV As ListBox
    Public pPros() As PanPross
    Public GetPath As New Cls_GetPath
    Public cOpenCate As New Cls_OpenCategory
    Public GetFL As New Cls_GetFileList
    Public GetFC As New Cls_GetFileContent
    Public AFe As New Cls_AddFile_Ext
    Public Clsadd As New Cls_AddCategory
    Public cWJ As New Cls_AddFile
    Private sPassword As String

    ''' <summary>Adds a line to the log (ListV), keeping about a hundred; a line starting with "!" is also shown in a box.</summary>
    Public Sub lstAdd(Optional ByVal sT As String = "")
        If ListV.Items.Count > 100 Then ListV.Items.RemoveAt(0)
        ListV.Items.Add(sT)
        ListV.SelectedIndex = ListV.Items.Count - 1
        If sT.IndexOf("!"c) = 0 Then MessageBox.Show(sT, "警告提示")
    End Sub

    ''' <summary>
    ''' Hands tree t the connection to database db of this computer's SQL Server (Windows login), on
    ''' which it copies, and its operator (the password MD5-hashed, as the logins send it).
    ''' </summary>
    Public Sub OpenTree(ByVal t As TreeFor3Hmis, ByVal db As String, ByVal user As String, ByVal password As String)
        Dim cConDb As New Cls_ConnectDb
        cConDb.ServerName = SystemInformation.ComputerName
        cConDb.DatabaseName = db
        t.cnQuatatix = cConDb.Connect(Nothing)
        t.UserName = user
        t.Password = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(password, "MD5")
        t.GetUid()
    End Sub

    ''' <summary>ZaltaTro's rsToBin, for the operator whose password is given (the content goes through filetemp and WriteFile).</summary>
    Public Function rsToBin(ByRef Buf() As Byte, ByVal iID As Long, ByVal iUid As Integer, ByVal Password As String, ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlConnection, Optional ByVal Temp As String = "", Optional ByVal Sequence As Short = 0) As Integer
        Return ZaltaTro.ClToMod.rsToBin(Buf, iID, iUid, Suffix, fileTable, cn_Quatatix, Temp, Sequence)
    End Function

    ''' <summary>A node of TreeFor3Hmis: BraneRa's node (icons by Suffix, CID, PID, Mode, Kind, UID) with the connection of its database.</summary>
    Public Class Cls_TaNode
        Inherits BraneRa.AToMod.Cls_TaNode
        Public cnQuatatix As SqlConnection
        Public Sub New(ByVal Subject As String, Optional ByVal Mode As Byte = 1, Optional ByVal Suffix As String = "", Optional ByVal GDBH As String = "")
            MyBase.New(Subject, Mode, Suffix, GDBH)
        End Sub
    End Class

    Public Class Cls_GetCatalog
        Inherits ZaltaTro.ClTo_G.Cls_GetCatalog
    End Class

    Public Class Cls_IsUserName
        Inherits ZaltaTro.ClTo_I.Cls_IsUserName
        ''' <summary>The UID of UserName with Password in the database of cnndata.</summary>
        Public Function IsUserName1(ByRef cnndata As SqlConnection) As Integer
            Return IsUserName(cnndata)
        End Function
    End Class

    Public Class Cls_IsSysAdmin
        Inherits ZaltaTro.ClTo_I.Cls_IsSysAdmin
        Public Shadows WriteOnly Property Password() As String
            Set(ByVal Value As String)
                MyBase.Password = Value
                sPassword = Value
            End Set
        End Property
    End Class

    Public Class Cls_GetServers
        Inherits ZaltaTro.ClTo_G.Cls_GetServers
        Public Sub New()
            Password = sPassword
        End Sub
    End Class

    Public Class Cls_GetDbName
        Inherits ZaltaTro.ClTo_G.Cls_GetDbName
        Public Sub New()
            Password = sPassword
        End Sub
    End Class

    Public Class Cls_GetOrgCategory
        Inherits ZaltaTro.ClTo_G.Cls_GetOrgCategory
        Public Sub New()
            Password = sPassword
        End Sub
    End Class

    Public Class Cls_OpenCategory
        Inherits ZaltaTro.ClTo_O.Cls_OpenCategory
        Public Sub New()
            Password = sPassword
        End Sub
    End Class
End Module
