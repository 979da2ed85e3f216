Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web
Imports Ajax


Namespace myAjax
''' <summary>
''' Ajax methods for registration. The two checks return "OK" or a message to show. RegUser returns
''' "" on success or a failure message.
''' </summary>
Public Class AjaxRegister
    <Ajax.AjaxMethodAttribute()> _
    Public Function UserCNameCheck(ByVal UserCName As String) As String
        ' A non-zero id from IsUserName means the name is already taken. The check uses an empty
        ' password and RegisterConn's connection.
        Dim IsUserCName As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim Conn As System.Data.SqlClient.SqlConnection = RegisterConn.GetConn()
        Dim Uid As Int32
        IsUserCName.UserName = UserCName
        IsUserCName.Password = ""

        Uid = IsUserCName.IsUserName(Conn)
        Conn.Close()
        If Uid <> 0 Then
            Return "你的用户中文名已经存在"
        Else
            Return "OK"
        End If


    End Function
    <Ajax.AjaxMethodAttribute()> _
    Public Function UserNameCheck(ByVal UserName As String) As String
        ' Requires at least one letter or digit and nothing else, so an empty name is rejected
        ' before any database call.
        If Not System.Text.RegularExpressions.Regex.IsMatch(UserName, "^[A-Za-z0-9]+$") Then
            Return "用户名只能由英文和数字组成"
        End If

        Dim IsUserName As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim Conn As System.Data.SqlClient.SqlConnection = RegisterConn.GetConn()
        Dim Uid As Int32
        IsUserName.UserName = UserName
        IsUserName.Password = ""

        Uid = IsUserName.IsUserName(Conn)
        Conn.Close()
        If Uid <> 0 Then
            Return "你的用户名已经存在"
        Else
            Return "OK"
        End If


    End Function
    <Ajax.AjaxMethodAttribute()> _
    Public Function RegUser(ByVal UserName As String, _
                            ByVal UserCName As String, _
                            ByVal UserPsw As String _
                            ) As String
        Dim AddUser As New ZaltaTro.ClTo_A.Cls_AddRegUser
        ' The stored password is this MD5 hex digest followed by a fixed suffix added below.
        Dim PswMd5 As String = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(UserPsw, "MD5")


        With AddUser
            .UserName = UserName
            .UserCName = UserCName

            ' Profile fields are set to empty strings and BirthDay to the current time. Only the
            ' names and the password come from the caller.
            .XingBie = ""
            .BirthDay = Now()
            .YDDH = ""
            .Email = ""
            .SFZ = ""
            .BGDH = ""
            .GZDW = ""
            .DWDZ = ""
            .DWYB = ""
            .SZBM = ""
            .DRZW = ""
            .JTDH = ""
            .JTDZ = ""
            .JTYB = ""
            .Description = ""
        End With

        Dim Db As New GARRAVEX.UserConn.UserConn
        Dim DbConn As System.Data.SqlClient.SqlConnection = Db.GetSqlDBconn()
        Try
            Dim Path As String = HttpContext.Current.Request.PhysicalApplicationPath()
            Dim SysInitiPath As String = Path + "\SysInitVal.ini"
            ' The new user's category is UserCatId from the [login] section. An empty or
            ' non-numeric value makes CInt throw, and the Catch turns that into the failure
            ' message.
            Dim reString As String = ZaltaTro.ClToMod.sGetINI(SysInitiPath, "login", "UserCatId", "")
            AddUser.CateGoryID = CInt(reString)
            AddUser.Password = PswMd5 + ",#$#mireMexUser,###NETWEB"
            Dim dtAdd As DataTable = AddUser.AddRegUser(DbConn)
            DbConn.Close()
            DbConn = Nothing
            ' An empty string signals success. Any exception closes the connection and returns the
            ' failure message instead.
            Return ""
        Catch ex As Exception
            If DbConn IsNot Nothing Then DbConn.Close()
            Return "新建用户失败"

        End Try


    End Function

End Class
End Namespace
