Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Math

Namespace Ixreren
''' <summary>
''' UserFace类用于用户头的操作
''' </summary>
Public Class UserFace
    ''' <summary>
    ''' 生成头像缩略图并保存
    ''' </summary>
    ''' <param name="sourceImage">原图单位是象素,下同</param>
    ''' <param name="NewWidth">生成缩略图宽度</param>
    ''' <param name="NewHeight">生成缩略图高度</param>
    ''' <param name="thumbpath">保存的绝对路径,文件夹必须存在</param>
    Public Sub GetThumbImg(ByVal sourceImage As System.Drawing.Image, ByVal NewWidth As Integer, _
                           ByVal NewHeight As Integer, ByVal thumbpath As String)
        Dim bmg As System.Drawing.Image = Nothing
        Dim g As Graphics = Nothing
        Try


            Dim sw As Integer = sourceImage.Width  '取资源图片宽
            Dim sh As Integer = sourceImage.Height  '取资源图片高
            bmg = New System.Drawing.Bitmap(NewWidth, NewHeight)
            g = Graphics.FromImage(bmg)      'Graphics类提供将对象绘制到显示设备的方法
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.Clear(Color.White)         '清除整个绘图面并以指定背景色填充

            Dim i As Double = Geti(NewWidth, NewHeight, sw, sh)
            Dim asw As Integer = sw * i
            Dim ash As Integer = sh * i
            Dim w As Integer = (NewWidth - asw) / 2    '上下左右各留白,白色不流出痕迹
            Dim h As Integer = (NewHeight - ash) / 2
            g.DrawImage(sourceImage, New Rectangle(w, h, asw, ash), 0, 0, sw, sh, System.Drawing.GraphicsUnit.Pixel)
            bmg.Save(thumbpath, Imaging.ImageFormat.Jpeg)

            bmg.Dispose()
        Finally
            If g IsNot Nothing Then g.Dispose()
            If bmg IsNot Nothing Then bmg.Dispose()
        End Try


    End Sub

    Public Function Geti(ByVal w As Integer, ByVal h As Integer, ByVal ow As Integer, ByVal oh As Integer) As Double
        Geti = IIf(w > h, h, w) / IIf(ow > oh, oh, ow)
    End Function
    Public Sub BindBigFace(ByVal Image As System.Drawing.Image, ByVal UserCatId As Long)
        GetThumbImg(Image, 150, 150, HttpContext.Current.Request.PhysicalApplicationPath + "\User\face\UF" + UserCatId.ToString + "_150X150.jpeg")

    End Sub
    Public Sub BindMinFace(ByVal Image As System.Drawing.Image, ByVal UserCatId As Long)
        GetThumbImg(Image, 50, 50, HttpContext.Current.Request.PhysicalApplicationPath + "\User\face\UF" + UserCatId.ToString + "_50X50.jpeg")

    End Sub

End Class
End Namespace
