' On first load, builds a JavaScript snippet that fills the imgUrl, imgText, imgLink and imgAlt
' arrays for up to CatalogNum items of a catalog, and exposes it in the public PhotoTest field.
' Page_Load resolves the catalog ID, GetPhotoTest reads the catalog list, and for each row
' GetPhotoUrl writes the item's picture into the FileTemp folder on disk if needed.
' SystemSetPhotoUrl is used when no picture is available. ToScriptText escapes text so it can sit
' inside single-quoted script strings.
Imports ASClass
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Web.UI
Public Class Web_Control_PhotoNews
    Inherits System.Web.UI.UserControl
    Public PhotoTest As String
    Public Width As String = "200"
    Public Height As String = "180"
    Public CatalogID As String = "0"
    Public SystemSetPhotoUrl As String = "Temp\SystemSetPhotoUrl.gif"
    Public CatalogNum As String = "5"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        If Me.Page.IsPostBack = False Then
            ' The default "0" means no catalog was given to the control, so the ID comes from the
            ' gPotoNewsID system parameter instead.
            If CatalogID = 0 Then
                Dim cfg As New GetSysPara
                CatalogID = cfg.GetSysPara("gPotoNewsID")
            End If
            ' An empty parameter skips the build, leaving PhotoTest as Nothing.
            If CatalogID <> "" Then
                PhotoTest = GetPhotoTest(CatalogID, CatalogNum)
            End If
        End If
    End Sub
    Private Function GetPhotoTest(ByVal CID As Long, ByVal NewCount As Integer) As String
        Dim PhotoHTML As String = String.Empty
        Dim dtPhoto As DataTable
        Dim gc As New GetCatalog
        dtPhoto = gc.GetCatalogList(CID, NewCount)
        If dtPhoto Is Nothing Then
            PhotoHTML = String.Empty
        Else
            ' Clamps the count to the rows returned. For example, 3 rows with NewCount 5 gives a
            ' loop over indexes 0 to 2.
            NewCount = IIf(dtPhoto.Rows.Count < NewCount, dtPhoto.Rows.Count, NewCount)
            For i As Integer = 0 To NewCount - 1
                Dim ImgUrl, ImgLink, ImgText, ImgAlt As String
                ImgUrl = GetPhotoUrl(dtPhoto.Rows(i)("Id"))
                ImgLink = "ReadFile.aspx?CID=" & dtPhoto.Rows(i)("Id").ToString
                ' The subject is HTML-encoded first, then script-escaped, so it stays plain text
                ' in the anchor markup and cannot end the quoted string.
                ImgText = ToScriptText(Server.HtmlEncode(dtPhoto.Rows(i)("Subject").ToString))
                PhotoHTML = PhotoHTML & "imgUrl[" & i & "]='" & ToScriptText(ImgUrl) & "';"
                PhotoHTML = PhotoHTML & "imgText[" & i & "]='<A HREF=" & ImgLink & " TARGET=_blank class=p1 >" & ImgText & "</A>';"
                PhotoHTML = PhotoHTML & "imgLink[" & i & "]='" & ImgLink & "';"
                PhotoHTML = PhotoHTML & "imgAlt[" & i & "]='" & ImgText & "';"
            Next
        End If
        Return PhotoHTML
    End Function
    Private Function GetPhotoUrl(ByVal CID As Long) As String
        Dim HasNoLast As Boolean = False
        Dim gf As New GetFile
        Dim PhotoHTML As String = String.Empty
        Dim dtFile As DataTable = gf.GetFileList(CID)
        ' The picture is taken from the second file row (index 1), so fewer than two rows falls
        ' back to the default image.
        If dtFile.Rows.Count < 2 Then
            HasNoLast = True
            Return SystemSetPhotoUrl
        End If
        Dim FileSuffix As String = dtFile.Rows(1)("Suffix").ToString
        dtFile = Nothing
        Dim FilePath As String = Request.PhysicalApplicationPath + "FileTemp\" + CID.ToString + FileSuffix
        Dim FileUrl As String = Request.ApplicationPath + "/FileTemp/" + CID.ToString + FileSuffix
        ' The cached file is named by ID plus suffix. An existing file is reused without reading
        ' the content from the store.
        If File.Exists(FilePath) = False Then
            dtFile = gf.GetFileContent(CID, 1)
            If dtFile IsNot Nothing Then
                If IsPhoto(dtFile.Rows(0)("Suffix").ToString) Then
                    Dim PhotoFile As Byte() = dtFile.Rows(0)("Content")
                    Dim sw As FileStream = File.Create(FilePath)
                    sw.Write(PhotoFile, 0, PhotoFile.Length)
                    sw.Close()
                Else
                    HasNoLast = True
                End If
            Else
                HasNoLast = True
            End If
            ' Reached when the content is missing or its suffix is not an image type.
            If HasNoLast Then
                FileUrl = SystemSetPhotoUrl
            End If
        End If
        Return FileUrl
    End Function
    Private Function ToScriptText(ByVal Value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In Value
            Dim code As Integer = AscW(c)
            If code < 32 OrElse c = "\"c OrElse c = "'"c OrElse c = """"c OrElse c = "<"c OrElse c = ">"c OrElse code = &H2028 OrElse code = &H2029 Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
    Private Function IsPhoto(ByVal Suffix As String) As Boolean
        ' The comparison ignores case and expects the leading dot, so "JPG" without a dot is
        ' rejected.
        If Suffix.ToLower = ".jpg" Or Suffix.ToLower = ".gif" Or Suffix.ToLower = ".bmp" Or Suffix.ToLower = ".jpeg" Or Suffix.ToLower = ".png" Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
