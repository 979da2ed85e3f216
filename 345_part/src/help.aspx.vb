' Fills an about/help page with licensing details when it loads. Page_Load reads the first row of
' the table returned by GetSS and derives the user limit, edition and serial from it. It then adds
' the current user's name and the SystemUpdate system parameter to the labels.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI

Imports GARRAVEXLibrary

Public Class MisFrame_Help
    Inherits System.Web.UI.Page

#Region " 代码生成器生成的前端控件 "

    'web 窗体设计器要求该声明。
    '请不要移动或删除它。
    Protected WithEvents Ver_No As System.Web.UI.WebControls.Label
    Protected WithEvents Xlh_No As System.Web.UI.WebControls.Label
    Protected WithEvents SSUserMun_no As System.Web.UI.WebControls.Label

    Protected WithEvents Mesbox As System.Web.UI.WebControls.Label
    Protected WithEvents SystemUpdate As System.Web.UI.WebControls.Label
    Protected WithEvents User_Name As System.Web.UI.WebControls.Label

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim GetSs As New GARRAVEX.System.GetSS
        Dim sdt As DataTable = GetSs.GetSSdt
        '(1)软件序列号
        Dim strSysCode As String = ""
        '(2)最大授权用户数
        Dim intMaxUserNo As Integer = 0
        '(3)企业版,标准版,学习版
        Dim strVer As String = ""
        Dim strVer_No As String = ""
        Dim strSys_Version As String = ""
        Dim strSys_Mes As String = ""
        ' With no rows the defaults stay, so the page shows the server-licensed text, an empty
        ' serial and the 学习版 edition.
        If sdt.Rows.Count > 0 Then
            ' The serial is read by column position (the second column), not by name.
            strSysCode = sdt.Rows(0).Item(1)
            intMaxUserNo = sdt.Rows(0).Item("QUATATIX09")
            ' The edition code is the serial's seventh character; for example, serial ABCDEFEXYZ12
            ' gives E and the prefix ABCDEFEXYZ. A serial shorter than ten characters makes these
            ' calls throw.
            strVer = strSysCode.Chars(6).ToString
            strVer_No = strSysCode.Substring(0, 10)

            strSys_Version = sdt.Rows(0).Item("QUATATIX01")
            strSys_Mes = sdt.Rows(0).Item("QUATATIX05")
        End If
        Dim GetSys_para As GARRAVEX.System.GetQuatatix_Sys
        ' Zero means no user cap and is shown as server-based licensing; 25 is shown as 25用户.
        Select Case intMaxUserNo
            Case 0
                Me.SSUserMun_no.Text = "按服务器授权"
            Case Else
                Me.SSUserMun_no.Text = CStr(intMaxUserNo) + "用户"
        End Select
        Select Case strVer
            Case "E"
                Me.Ver_No.Text = strVer_No + " 企业版"
            Case "S"
                Me.Ver_No.Text = strVer_No + " 标准版"
            Case "P"
                Me.Ver_No.Text = strVer_No + " 单用户版"
            Case "G"
                Me.Ver_No.Text = strVer_No + " 工作组版"
            Case "T"
                Me.Ver_No.Text = strVer_No + " 体验版"
            ' Any letter not listed above, including the empty default, falls back to 学习版.
            Case Else
                Me.Ver_No.Text = strVer_No + " 学习版"
        End Select
        Me.Ver_No.Text &= "&nbsp" + strSys_Version
        Me.Xlh_No.Text = strSysCode
        Me.Mesbox.Text = strSys_Mes
        Dim SystemUser As New GARRAVEXLibrary.GARRAVEX_UserConn
        Me.User_Name.Text = SystemUser.UserCName
        '增加从sloa_sys中取SystemUpdate变量值的显示
        GetSys_para = New GARRAVEX.System.GetQuatatix_Sys
        Me.SystemUpdate.Text = GetSys_para.GetSysPara("SystemUpdate")
    End Sub

End Class
