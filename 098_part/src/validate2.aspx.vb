Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.UI
Imports System.Web.SessionState

Partial Class validate2
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Code generation and drawing happen on each load, and GetRandomNumberString and CreateImage
    ''' depend on each other only through the string passed between them.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Public str As String

    ''' <summary>
    ''' Shared by all requests and used only through SecureNext, so the code characters come from a
    ''' cryptographic source while colours and offsets use System.Random.
    ''' </summary>
    Private Shared ReadOnly secureRng As New RNGCryptoServiceProvider()

    ''' <summary>
    ''' The past absolute expiry, zero Expires and no-cache headers stop browsers and proxies from
    ''' reusing an old image, so each request shows the code that was just stored in session.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' The code must be stored in Session before CreateImage runs, because CreateImage ends the
    ''' response and nothing after it would execute.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim validateCode As String

        SetPageNoCache()
        validateCode = GetRandomNumberString(4)    'generate the check coder
        Session("numcode") = validateCode            'save the check coder
        CreateImage(validateCode)    'Generate to image
    End Sub

    ''' <summary>
    ''' Red, green and blue each start in 0 to 199.
    ''' </summary>
    Public Function GetRandomColor() As Color
        ' 实例化一个随机数对象r
        Dim randomnum As New Random()

        ' Sleep 一段时间确保 Random 对象不会被循环使用
        System.Threading.Thread.Sleep(randomnum.Next(50))

        ' 实例化一个新的随机数对象

        Dim rd As New Random()

        ' 计算出红绿蓝的色值
        Dim int_Red As Integer
        Dim int_Green As Integer
        Dim int_Blue As Integer

        int_Red = randomnum.Next(200)
        int_Green = rd.Next(200)
        int_Blue = rd.Next(200)
        ' When red plus green exceeds 255, blue becomes 400 minus both; for example, red 150 and
        ' green 180 give blue 70, so that case yields blue between 2 and 144.
        int_Blue = IIf((int_Red + int_Green > 255), 400 - int_Red - int_Green, int_Blue)

        ' 返回一个颜色对象

        GetRandomColor = Color.FromArgb(int_Red, int_Green, int_Blue)

    End Function

    ''' <summary>
    ''' Four random bytes form an unsigned value whose remainder gives a result from minValue up to
    ''' maxValue minus one; maxValue must exceed minValue.
    ''' </summary>
    Private Shared Function SecureNext(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Dim buffer(3) As Byte
        secureRng.GetBytes(buffer)
        Dim value As UInteger = BitConverter.ToUInt32(buffer, 0)
        Return minValue + CInt(value Mod CUInt(maxValue - minValue))
    End Function

    Public Function GetRandomNumberString(ByVal int_NumberLength As Integer) As String

        Dim str_Char As String = String.Empty

        Dim i As Integer = 0

        While i < int_NumberLength

            Dim int_cast As Integer

            ' Values 48 to 89 map to '0' through 'Y'; the inner loop redraws 58 to 64 (':' through
            ' '@'), leaving only digits and capitals A to Y.
            int_cast = SecureNext(48, 90)

            While (int_cast >= 58 And int_cast <= 64)
                int_cast = SecureNext(48, 90)
            End While

            str_Char = str_Char & Chr(int_cast)    'take a check code

            i += 1

        End While

        GetRandomNumberString = str_Char

    End Function

    ''' <summary>
    ''' Each character gets a 16-pixel cell in a 20-pixel-high image, drawn at x = i*16+1 with a
    ''' vertical offset of 1 to 3 pixels.
    ''' </summary>
    Public Sub CreateImage(ByVal str_ValidateCode As String)

        Dim int_Width As Integer = str_ValidateCode.Length * 16    'The length of image

        Using objbmp As New Bitmap(int_Width, 20)    'Structure new bitmap

        Dim random As New Random()

        '实例化新的画布
        Using graphics As Graphics = Graphics.FromImage(objbmp)
        graphics.Clear(Color.White)

        Using pen_Border As New Pen(Color.LightGray, 1)
            graphics.DrawRectangle(pen_Border, 0, 0, int_Width - 1, 19)
        End Using

        ' 实例化新的字体
        Using font_ValidateCode As New Font("Arial", 10)

        For i As Integer = 0 To str_ValidateCode.Length - 1
            Dim str_Char As String = str_ValidateCode.Substring(i, 1)

            Using br As Brush = New SolidBrush(GetRandomColor())

            Dim point1 As New PointF(i * 16 + 1, 1 + random.Next(3))


            ' 画出字符串
            graphics.DrawString(str_Char, font_ValidateCode, br, point1)
            End Using
        Next
        End Using

        Dim ms As New IO.MemoryStream()

        objbmp.Save(ms, System.Drawing.Imaging.ImageFormat.Gif)

        ' Clearing buffered content leaves the GIF bytes as the only body of the response.
        Response.ClearContent()

        Response.ContentType = "image/Gif"

        Response.BinaryWrite(ms.ToArray())

        ' 释放占用的所有资源
        graphics.Dispose()
        End Using

        objbmp.Dispose()
        End Using
        ' Ends page processing right after the image is written.
        Response.End()
    End Sub

End Class
