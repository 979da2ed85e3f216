' Appends a notice to SPAN1's existing text based on the "ty" query value, prompting a download
' page visitor about the ActiveX control or a newer desktop tool.
Option Strict On
Imports System.Web

Partial Public Class MisFrame_AxDownLoad
    Inherits System.Web.UI.Page
    
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dowloadtype As String = Request.QueryString("ty")

        Select Case dowloadtype
            Case ""
            Case ""
        End Select

        ' Exact-case match only; a missing or other "ty" value leaves SPAN1 unchanged.
        If Request.QueryString("ty") = "Print" Then
            SPAN1.InnerText = SPAN1.InnerText & " - 请确认是否有安装和启用活动控件,否则请下载和启用控件才能使用此功能!"
        ElseIf Request.QueryString("ty") = "new" Then
            SPAN1.InnerText = SPAN1.InnerText & " - 检测到服务器有最新桌面工具下载,请下载以体验最新功能!"
        End If
    End Sub
End Class
