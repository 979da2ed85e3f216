' Handles an uploaded map image by decoding it once to read its size and detect its real format,
' which picks the stored file extension. It registers the map record first, then writes the raw
' uploaded bytes under the returned map id. Finally it emits script that hands the new id to the
' dialog's opener page and closes the window.
Imports System.Drawing

Partial Class GeogMap_Add_Map
    Inherits System.Web.UI.Page

    Protected Sub Button1_ServerClick(sender As Object, e As EventArgs) Handles Button1.ServerClick
        Dim mapname As String = GeogText.Value
        Dim img As System.Drawing.Image = System.Drawing.Image.FromStream(File1.PostedFile.InputStream)
        ' Decoding moved the stream position, so rewinding lets the later read copy the upload
        ' from its first byte.
        File1.PostedFile.InputStream.Seek(0, System.IO.SeekOrigin.Begin)
        Dim extension As String = GetImageExtension(img, System.IO.Path.GetExtension(File1.PostedFile.FileName))
        Dim filename As String = System.DateTime.Now.Ticks.ToString & extension
        Dim path As String = "Map/" & filename
        Dim width As Integer = img.Width
        Dim height As Integer = img.Height
        img.Dispose()
        Dim objMap As New GARRAVEX.Map.MapBase
        Dim mapid As Integer = objMap.AddMap(mapname, path, width, height)
        ' The bound is Length minus one, so the array holds exactly Length bytes.
        Dim b(CInt(File1.PostedFile.InputStream.Length - 1)) As Byte
        File1.PostedFile.InputStream.Read(b, 0, CInt(File1.PostedFile.InputStream.Length))
        objMap.WriteMap(mapid, System.IO.Path.GetFileNameWithoutExtension(File1.PostedFile.FileName) & extension, b)
        Dim str As String = "parent.GetdialogArguments().document.getElementById('MapId').value='" & mapid.ToString() & "';parent.GetdialogArguments().document.forms[0].submit();parent.closeWin();"
        Response.Write("<script type='text/javascript'>" & str & "</script>")
    End Sub

    ''' <summary>
    ''' Keeps the requested extension when the detected decoder lists it; otherwise returns that
    ''' decoder's first pattern in lower case, so a PNG named ".jpg" becomes ".png". An unmatched
    ''' format gives an empty string.
    ''' </summary>
    Private Shared Function GetImageExtension(ByVal img As System.Drawing.Image, ByVal requested As String) As String
        For Each codec As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageDecoders()
            If codec.FormatID = img.RawFormat.Guid AndAlso Not String.IsNullOrEmpty(codec.FilenameExtension) Then
                Dim patterns() As String = codec.FilenameExtension.Split(";"c)
                For Each pattern As String In patterns
                    If String.Compare(pattern.Trim().TrimStart("*"c), requested, StringComparison.OrdinalIgnoreCase) = 0 Then
                        Return requested
                    End If
                Next
                Return patterns(0).Trim().TrimStart("*"c).ToLowerInvariant()
            End If
        Next
        Return String.Empty
    End Function
End Class
