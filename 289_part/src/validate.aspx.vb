Imports System.Drawing
Imports System.Web
Imports System.Web.UI

''' <summary>
''' Serves a 4-digit verification image: Page_Load stores the code in Session("numcode") and then
''' CreateImage writes it out as a GIF.
''' </summary>
Public Class validate
    Inherits System.Web.UI.Page

    Public str As String

    Private Sub SetPageNoCache()
        ' 设置客户端不缓存页面
        Response.Buffer = True
        ' An expiry time in the past plus Expires = 0 makes the browser treat each copy as stale,
        ' so every request draws a new code.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0 ' 立即失效
        Response.CacheControl = "No-Cache"

        ' HTTP1.0
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here


        ' 设置客户端不缓存页面
        SetPageNoCache()

        Dim valistr As String
        valistr = GetRandomNumberString(4)
        ' The session value must be set before CreateImage, because CreateImage ends the response.
        Session("numcode") = valistr

        ' 创建验证码图片
        CreateImage(valistr)
    End Sub

    Public Function GetRandomColor() As System.Drawing.Color
        '使用系统类
        Dim seed As New Random()
        ' Pauses 0–49 ms so the next time-seeded Random tends to get a different seed from the
        ' first one.
        System.Threading.Thread.Sleep(seed.Next(50))

        Dim random As New Random()

        ' 线条和噪点除黑白色
        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        red = seed.Next(200)
        green = random.Next(200)
        blue = random.Next(200)

        ' Caps brightness: with red 150 and green 180 the sum 330 exceeds 255, so blue becomes 70
        ' and the channel total is 400.
        blue = IIf(red + green > 255, 400 - red - green, blue)

        Return Color.FromArgb(red, green, blue)
    End Function

    Public Function GetRandomNumberString(ByVal int_NumberLength As Integer) As String
        Dim number As String = String.Empty ' 存放最终的数字

        Dim j As Integer = 0
        Dim value As Integer ' 临时向量
        Dim ValiNum As New Random()
        While j < int_NumberLength
            ' Values 48 to 57 are the ASCII codes for the digits '0' to '9', so the result
            ' contains only digits.
            value = ValiNum.Next(48, 58)

            number &= Chr(value)

            j += 1
        End While
        Return number
    End Function

    Sub CreateImage(ByVal str_ValidateCode As String)
        ' 核心用到的类

        ' 原始图片 画图区
        Dim bmp = New Bitmap(str_ValidateCode.Length * 16, 23)

        ' 图片实例
        Dim graphics_image As Graphics = Graphics.FromImage(bmp)
        ' 清除图片实例 写上背景白色
        graphics_image.Clear(Color.White)

        ' 使用系统时间作为种子实例化random
        Dim random As New Random()


        Dim font As Font
        font = New Font("Georgia", 14, FontStyle.Bold)

        ' 括号内为绘制起点坐标 超过后就看不到 最大为低
        Dim i As Integer = 0
        While i < str_ValidateCode.Length
            Dim temp As String = str_ValidateCode.Substring(i, 1) '每次循环输入一个数字,逐个写
            Dim fontBrush As Brush = New SolidBrush(GetRandomColor()) '创建Brush
            ' Digits are placed 13 px apart, so with four digits the last one starts at x = 39.
            graphics_image.DrawString(temp, font, fontBrush, New PointF(i * 13, 0)) '按从左往右的顺序写字
            fontBrush.Dispose()

            i += 1
        End While

        Dim ms As New System.IO.MemoryStream
        bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Gif)
        Response.ClearContent()
        Response.ContentType = "image/Gif"
        Response.BinaryWrite(ms.ToArray)
        graphics_image.Dispose()
        font.Dispose()
        bmp.Dispose()
        ' Ends the request here, so only the GIF bytes reach the client.
        Response.End()
    End Sub

End Class
