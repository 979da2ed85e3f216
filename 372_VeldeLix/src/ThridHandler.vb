Imports BraneRa.AToMod
''' <summary>
''' The object the site's top bar creates in the browser (072 top.aspx: new ActiveXObject('VeldeLix.ThridHandler'),
''' SetSerConnect(document.location.href, 1), SetLogin(uid, password, name)), written from that caller: the
''' service address and the login that the library's data classes (BraneRa) then use.
''' </summary>
<Runtime.InteropServices.ProgId("VeldeLix.ThridHandler")> _
Public Class ThridHandler
    Implements BraneRa.AToMod.IObjectSafety

    ''' <summary>
    ''' Url is the page's address; the service SerZaltatro.asmx stands at the site's root, Level folders
    ''' above the page's (1 for MisFrame/top.aspx).
    ''' </summary>
    Public Sub SetSerConnect(ByVal Url As String, ByVal Level As Integer)
        Dim ze As New ClsTo_Zot
        ze.SerConnect.Url = New Uri(New Uri(Url), String.Concat(Enumerable.Repeat("../", Level)) & "SerZaltatro.asmx").ToString
    End Sub

    Public Sub SetLogin(ByVal UID As String, ByVal Psw As String, ByVal CName As String)
        Conn_UserId = CInt(UID)
        Conn_UserPwd = Psw
        UInf.UsrID = Conn_UserId
        UInf.UsrPsw = Psw
        UInf.gUserCName = CName
    End Sub

    Private Sub GetInterfaceSafetyOptions(ByVal riid As Integer, ByRef pdwSupportedOptions As Integer, ByRef pdwEnabledOptions As Integer) Implements BraneRa.AToMod.IObjectSafety.GetInterfaceSafetyOptions
        pdwSupportedOptions = 1
        pdwEnabledOptions = 2
    End Sub

    Private Sub SetInterfaceSafetyOptions(ByVal riid As Integer, ByVal dwOptionsSetMask As Integer, ByVal dwEnabledOptions As Integer) Implements BraneRa.AToMod.IObjectSafety.SetInterfaceSafetyOptions
    End Sub
End Class
