Partial Public Class Text_Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The ANSI entry point matches the single-byte character arrays declared in SHFILEINFO.
    ''' </summary>
    Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" _
    (ByVal pszPath As String, _
     ByVal dwFileAttributes As Integer, _
     ByRef psfi As SHFILEINFO, _
     ByVal cbFileInfo As Integer, _
     ByVal uFlags As Integer) As Integer

    ''' <summary>
    ''' Field order and the fixed string sizes must match the native layout, because the structure's
    ''' size is passed as cbFileInfo.
    ''' </summary>
    Public Structure SHFILEINFO
        Dim hIcon As Integer
        ' : icon
        Dim iIcon As Integer
        ' : icoIndex 
        Dim dwAttributes As Integer
        ' : SFGAO_ flags
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        ' : char szDisplayName[MAX_PATH]
        <VBFixedString(80), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        ' : char szTypeName[80]
    End Structure

    Const SHGFI_ICON As Short = &H100S            '    /* get icon */ 
    Const SHGFI_USEFILEATTRIBUTES As Short = &H10S

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Function recolorGif(ByVal image As Drawing.Image) As Drawing.Bitmap
        'IMPORTANT: For a recolored 8bpp gandf image only 255 different colors are possible - so don't expect that every existing color in the original truecolor image will be in the recolored image
        Dim desiredWidth As Integer = image.Width
        Dim desiredHeight As Integer = image.Height
        Dim newimage As New Drawing.Bitmap(desiredWidth, desiredHeight, Drawing.Imaging.PixelFormat.Format8bppIndexed)
        'problem is that pixelformat.format8bppindexed is a grey image

        Dim ccr As Integer = 16 'number of ccr should be a multiple of 2 - so e.g. 0, 2, 4, 8, 16, 32, 64,... 256

        Dim palette As Drawing.Imaging.ColorPalette = GetColorPalette(256)

        ' Entries 5 to ccr - 2 are never chosen below but still get a defined grey.
        For i As Integer = 0 To ccr - 1
            palette.Entries(i) = Drawing.Color.FromArgb(255, 100, 100, 100)
        Next

        palette.Entries(0) = Drawing.Color.FromArgb(255, 0, 0, 0) 'black
        palette.Entries(1) = Drawing.Color.FromArgb(255, 255, 0, 0) 'rot
        palette.Entries(2) = Drawing.Color.FromArgb(255, 0, 255, 0) 'green
        palette.Entries(3) = Drawing.Color.FromArgb(255, 0, 0, 255) 'blue
        palette.Entries(4) = Drawing.Color.FromArgb(255, 204, 204, 204) '40% gray
        ' With ccr = 16 the transparent entry is index 15, the value every unmatched pixel gets.
        palette.Entries(ccr - 1) = Drawing.Color.FromArgb(0, 255, 255, 255) 'transparent

        newimage.Palette = palette

        'neuer bitmap für 32bit
        Dim bmp32bitOrg As New Drawing.Bitmap(desiredWidth, desiredHeight, Drawing.Imaging.PixelFormat.Format32bppArgb)

        'mit dem neuen bitmap als vorlage neuen graphics objekt
        Dim graphWork As System.Drawing.Graphics = Drawing.Graphics.FromImage(bmp32bitOrg) 'graph mit neuem 32bit bitmap
        ' Together with the explicit width and height in DrawImage this draws the source at its
        ' own pixel size, whatever its resolution.
        graphWork.PageUnit = Drawing.GraphicsUnit.Pixel '<= Dieses Statement sagt, dass die in 'DrawImage' angegebenen dimensionen Pixel sein sollen.

        'mit dem neuen graph die gewünschte grösse ins neue bild zeichnen
        graphWork.DrawImage(image, 0, 0, desiredWidth, _
                            desiredHeight)
        ' Disposing finishes the drawing before the pixels are read back.
        graphWork.Dispose()

        'New rectangle for locking the image into a gandf format
        Dim rect = New Drawing.Rectangle(0, 0, desiredWidth, desiredHeight)
        '8bppIndex gandf als output, da nur palette 256 farben besitzt - muss aber versch. farben enthalten, da die palette unwichtig
        Dim bmpData As System.Drawing.Imaging.BitmapData = newimage.LockBits(rect, Drawing.Imaging.ImageLockMode.WriteOnly, Drawing.Imaging.PixelFormat.Format8bppIndexed)


        'Declerate scan0 as a integer pointer
        Dim scan0 As System.IntPtr = bmpData.Scan0

        'Declerate image pointer
        Dim imgptr As IntPtr

        ' Use negative stride if needed
        If bmpData.Stride > 0 Then
            imgptr = scan0
        Else
            ' The block copy writes upward from one address, so with a negative stride the start
            ' moves to the lowest address of the locked block, which is the last row.
            imgptr = New IntPtr(scan0.ToInt64() + bmpData.Stride * (desiredHeight - 1))
        End If

        ' Rows are padded, so a row holds Stride bytes, not Width; at 8bpp a width of 10 gives a
        ' stride of 12, and the two padding bytes stay 0.
        Dim nFilb As Integer = System.Math.Abs(bmpData.Stride)

        Dim p(desiredHeight * nFilb + 1 - 1) As Byte

        Dim x As Integer
        Dim y As Integer
        For y = 0 To desiredHeight - 1
            For x = 0 To desiredWidth - 1

                ' Pixel (3, 2) with a 12-byte stride lands at index 2 * 12 + 3 = 27.
                Dim pix As Integer = y * nFilb + x
                ' Pixels are read from the 32-bit copy so every source format yields plain ARGB
                ' values.
                Dim orgcolor As Drawing.Color = bmp32bitOrg.GetPixel(x, y)
                Dim c As Double

                ' Only pure channels match: (150, 0, 0) maps to red, but (150, 1, 0) falls through
                ' to the transparent entry; alpha is not checked.
                If orgcolor.R = 0 And orgcolor.G = 0 And orgcolor.B = 0 Then
                    c = 0 'black
                ElseIf orgcolor.R > 100 And orgcolor.G = 0 And orgcolor.B = 0 Then
                    c = 1 'rot
                ElseIf orgcolor.G > 100 And orgcolor.R = 0 And orgcolor.B = 0 Then
                    c = 2 'green
                ElseIf orgcolor.B > 100 And orgcolor.R = 0 And orgcolor.G = 0 Then
                    c = 3 'blue
                ElseIf orgcolor.B = 204 And orgcolor.R = 204 And orgcolor.G = 204 Then
                    c = 4 '40% gray
                Else
                    c = ccr - 1
                End If
                p(pix) = CByte(c)
            Next x
        Next y

        ' Copies exactly Height * Stride bytes, the size of the locked block; the array's one
        ' extra byte is never copied.
        System.Runtime.InteropServices.Marshal.Copy(p, 0, imgptr, desiredHeight * nFilb)
        ' The bitmap must stay locked until the copy is done; unlocking commits the written bytes.
        newimage.UnlockBits(bmpData)
        ' The working copy is disposed here; the returned indexed bitmap is the caller's to
        ' dispose.
        bmp32bitOrg.Dispose()

        Return newimage
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Shared Function GetEncoderInfo(ByVal mimeType As String) As Drawing.Imaging.ImageCodecInfo
        Dim j As Integer
        Dim encoders As Drawing.Imaging.ImageCodecInfo()
        encoders = Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        j = 0
        While j < encoders.Length
            If encoders(j).MimeType = mimeType Then
                Return encoders(j)
            End If
            System.Threading.Interlocked.Increment(j)
        End While
        ' Returns Nothing when no encoder has this MIME type.
        Return Nothing
    End Function

    Public Function GetImg(ByRef Pattern As String, Optional ByRef Icon_Size As Byte = 0) As System.Drawing.Image
        Using ico As System.Drawing.Icon = GetIcon(Pattern, Icon_Size)
            Return ico.ToBitmap
        End Using
    End Function

    Public Function GetIcon(ByRef Pattern As String, Optional ByRef Icon_Size As Byte = 0) As System.Drawing.Icon
        Dim i As New SHFILEINFO
        ' 128 is FILE_ATTRIBUTE_NORMAL; with SHGFI_USEFILEATTRIBUTES the file need not exist, so a
        ' pattern such as ".txt" yields that type's icon. Icon_Size is added, not ORed, so it must
        ' not contain the &H100 or &H10 bits.
        SHGetFileInfo(Pattern, 128, i, Len(i), SHGFI_ICON + Icon_Size + SHGFI_USEFILEATTRIBUTES)
        Dim hIcon As New System.IntPtr(i.hIcon)
        Dim ico As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
        Dim owned As System.Drawing.Icon = CType(ico.Clone(), System.Drawing.Icon)
        ico.Dispose()
        DestroyIcon(hIcon)
        Return owned
    End Function

    Private Function BindIco32(ByVal Suffix As String) As System.Drawing.Icon

        Dim key As String = IIf(Suffix.IndexOf("."c) = 0, Suffix.Substring(1).ToUpper, Suffix.ToUpper)
        ' get user type icon 
        Return GetIcon(Suffix, Convert.ToByte(0))

    End Function

    ''' <summary>
    ''' Picks the smallest indexed format that holds nColors: 2 or fewer gives 1bpp, 3 to 16 gives
    ''' 4bpp, more gives 8bpp.
    ''' </summary>
    Private Function GetColorPalette(ByVal nColors As Integer) As Drawing.Imaging.ColorPalette
        Dim pf As Drawing.Imaging.PixelFormat = Drawing.Imaging.PixelFormat.Format1bppIndexed
        If nColors > 2 Then
            pf = Drawing.Imaging.PixelFormat.Format4bppIndexed
        End If
        If nColors > 16 Then
            pf = Drawing.Imaging.PixelFormat.Format8bppIndexed
        End If
        'New 1x1 bitmap
        Dim bmTemp As New Drawing.Bitmap(1, 1, pf)
        'Get the palette from 1x1 bitmap
        Dim nPalette As Drawing.Imaging.ColorPalette
        ' The palette is read before the temporary bitmap is disposed.
        nPalette = bmTemp.Palette
        'no longer needed
        bmTemp.Dispose()
        'use this palette
        Return nPalette
    End Function
    Private Function GetColorPalette() As Drawing.Imaging.ColorPalette
        Dim pf As Drawing.Imaging.PixelFormat = Drawing.Imaging.PixelFormat.Format32bppPArgb
        'New 1x1 bitmap
        Dim bmTemp As New Drawing.Bitmap(1, 1, pf)
        'Get the palette from 1x1 bitmap
        Dim nPalette As Drawing.Imaging.ColorPalette
        nPalette = bmTemp.Palette
        'no longer needed
        bmTemp.Dispose()
        'use this palette
        Return nPalette
    End Function

    ''' <summary>
    ''' Maps colours to the same indices as recolorGif, except that unmatched pixels get 255; each
    ''' pixel is written as one byte at y * Stride + x.
    ''' </summary>
    Private Function SaveGIF(ByVal image As Drawing.Image) As Drawing.Bitmap
        Dim desiredWidth As Integer = image.Width
        Dim desiredHeight As Integer = image.Height
        Dim newimage As New Drawing.Bitmap(image.Width, image.Height, Drawing.Imaging.PixelFormat.Format8bppIndexed)
        Dim palette As Drawing.Imaging.ColorPalette = GetColorPalette(256)
        palette.Entries(0) = Drawing.Color.FromArgb(255, 0, 0, 0) 'black
        palette.Entries(1) = Drawing.Color.FromArgb(255, 255, 0, 0) 'red
        palette.Entries(2) = Drawing.Color.FromArgb(255, 0, 255, 0) 'green
        palette.Entries(3) = Drawing.Color.FromArgb(255, 0, 0, 255) 'blue
        palette.Entries(4) = Drawing.Color.FromArgb(255, 204, 204, 204) '40% gray
        palette.Entries(255) = Drawing.Color.FromArgb(0, 255, 255, 255) 'transparent

        newimage.Palette = palette

        'neuer bitmap für 32bit
        Dim bmp32bitOrg As New Drawing.Bitmap(image.Width, image.Height, Drawing.Imaging.PixelFormat.Format32bppArgb)

        'mit dem neuen bitmap als vorlage neuen graphics objekt
        Dim graphWork As System.Drawing.Graphics = Drawing.Graphics.FromImage(bmp32bitOrg) 'graph mit neuem 32bit bitmap
        graphWork.PageUnit = Drawing.GraphicsUnit.Pixel '<= Dieses Statement sagt, dass die in 'DrawImage' angegebenen dimensionen Pixel sein sollen.

        'mit dem neuen graph die gewünschte grösse ins neue bild zeichnen
        graphWork.DrawImage(image, 0, 0, image.Width, _
                            image.Height)
        graphWork.Dispose()

        'New rectangle for locking the image into a gandf format
        Dim rect = New Drawing.Rectangle(0, 0, image.Width, image.Height)
        Dim bmpData As System.Drawing.Imaging.BitmapData = newimage.LockBits(rect, Drawing.Imaging.ImageLockMode.WriteOnly, Drawing.Imaging.PixelFormat.Format8bppIndexed)

        'Declerate scan0 as a integer pointer
        Dim scan0 As System.IntPtr = bmpData.Scan0

        'Declerate image pointer
        Dim imgptr As IntPtr

        ' Use negative stride if needed
        If bmpData.Stride > 0 Then
            imgptr = scan0
        Else
            imgptr = New IntPtr(scan0.ToInt64() + bmpData.Stride * (desiredHeight - 1))
        End If

        Dim nFilb As Integer = System.Math.Abs(bmpData.Stride)

        Dim p(desiredHeight * nFilb + 1 - 1) As Byte

        Dim x As Integer
        Dim y As Integer
        For y = 0 To desiredHeight - 1
            For x = 0 To desiredWidth - 1

                Dim pix As Integer = y * nFilb + x
                Dim orgcolor As Drawing.Color = bmp32bitOrg.GetPixel(x, y)
                Dim c As Double

                If orgcolor.R = 0 And orgcolor.G = 0 And orgcolor.B = 0 Then
                    c = 0 'black / default text
                ElseIf orgcolor.R > 100 And orgcolor.G = 0 And orgcolor.B = 0 Then
                    c = 1 'red /  text selection
                ElseIf orgcolor.G > 100 And orgcolor.R = 0 And orgcolor.B = 0 Then
                    c = 2 'green
                ElseIf orgcolor.B > 100 And orgcolor.R = 0 And orgcolor.G = 0 Then
                    c = 3 'blue
                ElseIf orgcolor.B = 204 And orgcolor.R = 204 And orgcolor.G = 204 Then
                    c = 4 '40% gray
                Else
                    c = 255 'transparency
                End If
                p(pix) = CByte(c)
            Next x
        Next y

        'Copy the array p inside the locked image
        System.Runtime.InteropServices.Marshal.Copy(p, 0, imgptr, desiredHeight * nFilb)
        newimage.UnlockBits(bmpData)
        bmp32bitOrg.Dispose()

        Return newimage

    End Function

    Private Function SaveGIFWithNewColorTable(ByVal image As Drawing.Image, _
                                      ByVal filename As String, _
                                      ByVal nColors As Integer, _
                                      ByVal fTransparent As Boolean) As Drawing.Bitmap
        ' Clamps to 2..256: an 8bpp index holds at most 256 values, and at least 2 keeps nColors -
        ' 1 from being zero in the divisions below.
        If nColors > 256 Then nColors = 256
        If nColors < 2 Then nColors = 2
        '
        ' Make a new 8-bit color table with a shade of gray for each
        ' color.
        Dim desiredWidth As Integer = image.Width
        Dim desiredHeight As Integer = image.Height
        Dim newimage As New Drawing.Bitmap(desiredWidth, desiredHeight, Drawing.Imaging.PixelFormat.Format8bppIndexed)
        Dim palette As Drawing.Imaging.ColorPalette = GetColorPalette(nColors)
        For i As Integer = 0 To nColors - 1
            Dim Alpha As Integer = 255
            ' Spreads the greys evenly from 0 to 255; for nColors = 4 that is 0, 85, 170, 255.
            Dim lColor As Double = (i * 255 / (nColors - 1))
            ' Only index 0, black, becomes transparent, so the darkest pixels vanish.
            If i = 0 And fTransparent Then Alpha = 0
            palette.Entries(i) = Drawing.Color.FromArgb(Alpha, lColor, lColor, lColor)
        Next i
        newimage.Palette = palette
        'neuer bitmap für 32bit
        Dim bmp32bitOrg As New Drawing.Bitmap(desiredWidth, desiredHeight, Drawing.Imaging.PixelFormat.Format32bppArgb)

        'mit dem neuen bitmap als vorlage neuen graphics objekt
        Dim graphWork As System.Drawing.Graphics = Drawing.Graphics.FromImage(bmp32bitOrg) 'graph mit neuem 32bit bitmap
        graphWork.PageUnit = Drawing.GraphicsUnit.Pixel '<= Dieses Statement sagt, dass die in 'DrawImage' angegebenen dimensionen Pixel sein sollen.
        'mit dem neuen graph die gewünschte grösse ins neue bild zeichnen
        graphWork.DrawImage(image, 0, 0, desiredWidth, _
                            desiredHeight)
        graphWork.Dispose()

        ' Lock a rectangle in the bitmap for writing.
        Dim rc As New Drawing.Rectangle(0, 0, desiredWidth, desiredHeight)
        Dim bmpData As Drawing.Imaging.BitmapData
        bmpData = newimage.LockBits(rc, Drawing.Imaging.ImageLockMode.WriteOnly, Drawing.Imaging.PixelFormat.Format8bppIndexed)

        ' Get the address of the first line.
        Dim pRow0 As IntPtr = bmpData.Scan0

        ' Get image pointer for lock.
        Dim scan0 As IntPtr

        ' Use negative stride if needed.
        If bmpData.Stride > 0 Then
            scan0 = pRow0
        Else
            scan0 = New IntPtr(pRow0.ToInt64() + bmpData.Stride * (desiredHeight - 1))
        End If

        ' X Screen Pixels = n
        ' X Stride Pixels = n, where n is multiple of 4
        Dim nFillPixels As Integer = Math.Abs(bmpData.Stride)
        Dim aB((desiredHeight * nFillPixels) + 1 - 1) As Byte

        ' Store a initial color.
        Dim newColor As Double

        ' Store a reference for colors from the color table.
        Dim palPixel As Integer

        ' Store color data.
        Dim bmpColor As Drawing.Color

        ' Store the average grey values.
        Dim grayValue As Double

        Dim x As Integer
        Dim y As Integer

        ' Locate the bitmap colors and store to the 8-bit image.
        For y = 0 To desiredHeight - 1
            ' Each pixel is weighted by luminance: red (255, 0, 0) gives 76.245, and with nColors
            ' = 4 that is 76.245 * 3 / 255 = 0.897, rounded to index 1. Results stay within 0 to
            ' nColors - 1, and Math.Round sends halves to the even neighbour.
            For x = 0 To desiredWidth - 1

                ' Get the palettepixel.
                palPixel = (y * nFillPixels) + x

                ' Obtain the bitmap pixel option B.
                bmpColor = bmp32bitOrg.GetPixel(x, y)

                ' Get the average grey value.
                grayValue = (bmpColor.R * 0.299) + (bmpColor.G * 0.587) + (bmpColor.B * 0.114)

                ' Calculate grey shade to be used.
                newColor = Math.Round(grayValue * (nColors - 1) / 255)

                ' Set the new palette value.
                aB(palPixel) = newColor
            Next x
        Next y

        ' Copy the array to the image.
        System.Runtime.InteropServices.Marshal.Copy(aB, 0, scan0, desiredHeight * nFillPixels)

        ' Unlock the bitmap.
        newimage.UnlockBits(bmpData)
        bmp32bitOrg.Dispose()
        Return newimage

    End Function

End Class

Public Class win32api
    ''' <summary>
    ''' Copies cbCopy bytes from the array to the address given as a 32-bit integer.
    ''' </summary>
    Public Declare Auto Sub CopyArrayTo Lib "KERNEL32.DLL" Alias "RtlMoveMemory" (<System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.I4)> ByVal hpvDest As Integer, <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByVal hpvSource() As Byte, ByVal cbCopy As Integer)

End Class
