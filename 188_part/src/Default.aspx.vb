' On every page load, fills the Image1 control's URL with a path that GetCreat.GetSufImgPath
' builds from fixed arguments.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRAVEX.ICO

Partial Public Class Text_GDI_Default
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on each request, postbacks included, since nothing checks IsPostBack.
    ''' </summary>
    Protected Sub Text_GDI_Default_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim GC As New GetCreat
        ' The returned path is assigned as is, unchecked.
        Me.Image1.ImageUrl = GC.GetSufImgPath(".HTML", 0, 0, 0, "", CStr(32), False)
    End Sub

End Class
