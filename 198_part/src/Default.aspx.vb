Imports System.IO
Imports System.Web
Imports System.Web.UI

Public Class Web_DotNetPage_Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strPorName As String
        ' The application-level project name wins when set; otherwise it is read from
        ' SysInitVal.ini (section "ver", key "ProjectsName", default empty). CStr turns a missing
        ' application value into an empty string, so that case also reads the file.
        If CStr(Application("PorName")) <> String.Empty Then

            strPorName = Application("PorName")
        Else

            strPorName = ZaltaTro.ClToMod.sGetINI(Request.PhysicalApplicationPath & "\SysInitVal.ini", "ver", "ProjectsName", "")
        End If

        Dim ss As New ASClass.Skin

        Dim projectPath As String = ss.GetSkinPath(strPorName)

        ' An empty skin path means no project could be resolved, and the request is sent to the
        ' login page.
        If projectPath = "" Then
            HttpContext.Current.Response.Redirect("../MisFrame/login.aspx")
        End If


        Dim projectFolder As String
        projectFolder = IO.Path.Combine(HttpContext.Current.Request.PhysicalApplicationPath, "web/" & projectPath)

        Dim PageName As String = "NoPage"


        If Request.QueryString("PageName") <> "" Then
            ' Only the text before the first comma is used, so "home,2" gives "home".
            PageName = Split(Request.QueryString("PageName"), ",")(0)
        End If


        If ss.GetSkinValue(strPorName, "type") = "ashx" Then


            ' For the ashx type the page is an .htm file, so the configured default has its
            ' extension stripped, e.g. "index.htm" becomes "index".
            If PageName = "NoPage" Then
                If ss.GetSkinValue(strPorName, "Default") <> String.Empty Then
                    PageName = System.IO.Path.GetFileNameWithoutExtension(ss.GetSkinValue(strPorName, "Default"))
                End If
            End If

            If IsInsideFolder(projectFolder, IO.Path.Combine(projectFolder, PageName & ".htm")) AndAlso File.Exists(IO.Path.Combine(projectFolder, PageName & ".htm")) Then

                Dim objReader1 As StreamReader
                objReader1 = File.OpenText(IO.Path.Combine(projectFolder, PageName & ".htm"))
                Dim ParsedHtm As Control = Nothing
                Try
                    ' Each @path@ marker becomes the project's web path with backslashes turned
                    ' into slashes, and the marker is kept at the end, e.g. "skins\blue" gives
                    ' "../Web/skins/blue/@path@".
                    ParsedHtm = ParseControl(objReader1.ReadToEnd.Replace("@path@", "../Web/" & projectPath.Replace("\", "/") & "/@path@"))
                Finally
                    objReader1.Close()
                End Try

                Me.Controls.Add(ParsedHtm)
                ss.AddControl(Me, strPorName, PageName)
            Else
                Response.Write("Error:未找到指定的文件!<br>文件路径:" + IO.Path.Combine(projectFolder, PageName))

            End If

        ElseIf ss.GetSkinValue(strPorName, "type") = "html" Then

            ' A postback for "login" keeps PageName without an extension. Every other non-default
            ' name gets ".html" appended before the file check below.
            If PageName = "NoPage" AndAlso ss.GetSkinValue(strPorName, "Default") <> String.Empty Then
                PageName = ss.GetSkinValue(strPorName, "Default")

                Response.Redirect(Path.Combine(projectPath, PageName))
            ElseIf Me.Page.IsPostBack AndAlso PageName = "login" Then
                ClsPub.Qy12345Login(Me)
            Else
                PageName = PageName & ".html"

            End If

            If IsInsideFolder(projectFolder, IO.Path.Combine(projectFolder, PageName)) AndAlso File.Exists(IO.Path.Combine(projectFolder, PageName)) Then
                Dim objReader As StreamReader
                objReader = File.OpenText(IO.Path.Combine(projectFolder, PageName))
                Dim ParsedHtml As Control = Nothing
                Try
                    ParsedHtml = ParseControl(objReader.ReadToEnd)
                Finally
                    objReader.Close()
                End Try

                Me.Controls.Add(ParsedHtml)
                ss.AddControl(Me)
            Else
                Response.Write("Error:未找到指定的文件!<br>文件路径:" + IO.Path.Combine(projectFolder, PageName))

            End If
        End If


    End Sub

    ''' <summary>
    ''' Both paths are made absolute first, so ".." segments are resolved before comparing. A
    ''' trailing separator is added to the base so that "web\a" does not match "web\ab". The
    ''' comparison ignores case.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal baseFolder As String, ByVal candidate As String) As Boolean
        Dim fullBase As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim fullCandidate As String = Path.GetFullPath(candidate)
        Return fullCandidate.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
