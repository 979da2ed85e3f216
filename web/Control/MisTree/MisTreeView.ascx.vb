''' <summary>
''' The catalog tree (Control/MisTree/MisTreeView.ascx), written from the pages that declare it
''' (144, 163, 224, 246, 284, 319, 362; 055 in C#) and 003's CMTreeView Ajax methods.
''' </summary>
Partial Public Class Control_MisTree_MisTreeView
    Inherits System.Web.UI.UserControl

    Public InitSV As String = ""
    Public InitDB As String = ""
    Public TopId As Long = 0
    Public ShowHead As Integer = 0
    Public OrgNum As Integer = 0
    Public JavaScript As String = ""
    Public JavaScript_oncontextmenu As String = ""
    Public DefaultClick As CMTreeView.CatClickArg = 0
    Public _NotShowLi As String = ""
    Public _NotShowChild As String = ""
    Public _ShowCat As String = ""
End Class
