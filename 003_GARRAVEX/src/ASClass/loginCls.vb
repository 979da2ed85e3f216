Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.IO
Imports System.Web
Imports System.Web.Security
Imports System.configuration
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text
Namespace ASClass
Public Class loginCls
    ''' <summary>
    ''' Backing fields for the properties below. Every string setter trims surrounding spaces, so "
    ''' bob " is stored as "bob".
    ''' </summary>
    Dim usr, psw, usrc, checkcode As String
    Dim rempsw As Boolean

    ''用户名
    Public Property UserName() As String
        Get
            Return usr
        End Get
        Set(ByVal value As String)
            usr = Trim(value)
        End Set
    End Property
    ''密码
    Public Property UserPsw() As String
        Get
            Return psw
        End Get
        Set(ByVal value As String)
            psw = Trim(value)
        End Set
    End Property
    ''用户中文名称
    Public Property UserCName() As String
        Get
            Return usrc
        End Get
        Set(ByVal value As String)
            usrc = Trim(value)
        End Set
    End Property
    ''验证码
    Public Property ChkCode() As String
        Get
            Return checkcode
        End Get
        Set(ByVal value As String)
            checkcode = Trim(value)
        End Set
    End Property

    ''记住密码
    Public Property RePsw() As Boolean
        Get
            Return rempsw
        End Get
        Set(ByVal value As Boolean)
            rempsw = value
        End Set
    End Property

    ''数据库用户、密码设置
    ''取用户名
    Private ReadOnly Property RoleUsr() As String
        Get
            Return DbConn.RoleName
        End Get
    End Property
    ''取密码
    Private ReadOnly Property RolePsw() As String
        Get
            Return DbConn.RolePsw
        End Get
    End Property
    ''取服务器名
    Private ReadOnly Property SvName() As String
        Get
            Return DbConn.SvName
        End Get
    End Property
    ''取数据库
    Private ReadOnly Property DbName() As String
        Get
            Return DbConn.DbName
        End Get
    End Property

    ''无数据库版
    Public Sub tologin2()
        Dim sqlconn As SqlClient.SqlConnection = DbConn.GetConn()
        Try
            Dim eusr As String = ""
            Dim epsw As String = ""
            Dim t As String = ""
            Dim sname As String = ""

            ' ApplicationPath is the virtual root, so the redirect target stays inside this
            ' application.
            sname = System.Web.HttpContext.Current.Request.ApplicationPath
            ' Both values are DES-encrypted to Base64. Only the user name goes into the URL, so
            ' only it is URL-encoded, because Base64 can contain +, / and =.
            eusr = EncryptDES(UserName, "<DESKEY>")
            epsw = EncryptDES(UserPsw, "<DESKEY>")
            eusr = System.Web.HttpUtility.UrlEncode(eusr)
            ''服务器、数据库和角色由登录页取自SysInitVal.ini，密码经会话传递，均不入URL
            System.Web.HttpContext.Current.Session("x2") = epsw
            ' RePsw concatenates as "True" or "False", giving for example
            ' x1=...&act=False&rpc=True&lgt=MM.
            t = "x1=" & eusr & "&act=False&rpc=" & RePsw & "&lgt=" & "MM"

            ' Redirect ends the response by throwing, and Finally still closes the connection.
            System.Web.HttpContext.Current.Response.Redirect(sname & "/MisFrame/login.aspx?" & t)
        Catch

        Finally
            sqlconn.Close()
        End Try
    End Sub

    Public Sub tologin1()
        Dim sqlconn As SqlClient.SqlConnection = DbConn.GetConn()
        Try
            Dim db As String = ""
            Dim rolusr As String = ""
            Dim rolpsw As String = ""
            Dim t As String
            Dim eusr As String
            Dim epsw As String
            Dim YunSvName As String
            Dim YunPath As String
            Dim da_s As DataTable
            Dim trpc As New ZaltaTro.ClTo_G.Cls_GetSheQu
            YunSvName = ""
            YunPath = ""
            t = ""
            rolpsw = ""
            ' Looks up the record named ValmenixTech and uses only its first row. With no rows,
            ' every target value stays empty and is still encrypted and sent.
            trpc.SheQuName = "ValmenixTech"
            da_s = trpc.GetSheQu(sqlconn)

            If Not da_s Is Nothing AndAlso da_s.Rows.Count > 0 Then
                YunSvName = da_s.Rows(0).Item("SVname").ToString
                db = da_s.Rows(0).Item("DBname").ToString
                rolusr = da_s.Rows(0).Item("DBUser").ToString
                rolpsw = String.Empty
                rolpsw = rolpsw.Replace(ChrW(0), "")
                YunPath = da_s.Rows(0).Item("Path").ToString
            End If

            ' Each of the six values is DES-encrypted and then URL-encoded, so the Base64
            ' characters survive the query string.
            YunSvName = EncryptDES(YunSvName, "<DESKEY>")
            db = EncryptDES(db, "<DESKEY>")
            rolusr = EncryptDES(rolusr, "<DESKEY>")
            rolpsw = EncryptDES(rolpsw, "<DESKEY>")
            eusr = EncryptDES(UserName, "<DESKEY>")
            epsw = EncryptDES(UserPsw, "<DESKEY>")
            YunSvName = System.Web.HttpUtility.UrlEncode(YunSvName)
            db = System.Web.HttpUtility.UrlEncode(db)
            rolusr = System.Web.HttpUtility.UrlEncode(rolusr)
            rolpsw = System.Web.HttpUtility.UrlEncode(rolpsw)
            eusr = System.Web.HttpUtility.UrlEncode(eusr)
            epsw = System.Web.HttpUtility.UrlEncode(epsw)

            t = "svn=" & YunSvName & "&db=" & db & "&rolusr=" & rolusr & "&rolpsw=" & rolpsw & "&x1=" & eusr & "&x2=" & epsw & "&act=False&rpc=" & RePsw & "&lgt=" & "MM"
            ' YunPath from the record prefixes the target page, so the browser leaves for whatever
            ' location the record holds.
            System.Web.HttpContext.Current.Response.Redirect(YunPath & "/login1.aspx?" & t)

        Catch

        Finally
            sqlconn.Close()
        End Try


    End Sub


    ''加密
    Public Function EncryptDES(ByVal encryptString As String, ByVal encryptKey As String) As String
        Try
            ' The key is the UTF-8 bytes of encryptKey's first eight characters, which gives DES
            ' its 8-byte key for ASCII text.
            Dim rgbKey As Byte() = System.Text.Encoding.UTF8.GetBytes(encryptKey.Substring(0, 8))
            Dim rgbIV As Byte() = Keys
            Dim inputByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(encryptString)
            ' Default CBC mode with PKCS7 padding pads the output to the next multiple of 8 bytes.
            ' So "admin" (5 bytes) becomes 8 bytes and 12 Base64 characters, while an 8-byte input
            ' becomes 16 bytes.
            Dim dCSP As New DESCryptoServiceProvider()
            Dim mStream As New System.IO.MemoryStream()
            Dim cStream As New System.Security.Cryptography.CryptoStream(mStream, dCSP.CreateEncryptor(rgbKey, rgbIV), System.Security.Cryptography.CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the padded last block; without it the stream would not hold
            ' the complete ciphertext.
            cStream.FlushFinalBlock()
            Return Convert.ToBase64String(mStream.ToArray())
        Catch
            Return encryptString
        End Try
    End Function

    ''解密
    Public Function DecryptDES(ByVal decryptString As String, ByVal decryptKey As String) As String
        Try
            ' The whole decryptKey is used as the key, so it must encode to exactly 8 bytes for
            ' DES.
            Dim rgbKey As Byte() = System.Text.Encoding.UTF8.GetBytes(decryptKey)
            Dim rgbIV As Byte() = Keys
            ' Reverses EncryptDES: Base64-decode, decrypt with the same IV, then UTF-8-decode.
            Dim inputByteArray As Byte() = Convert.FromBase64String(decryptString)
            Dim DCSP As New DESCryptoServiceProvider()
            Dim mStream As New System.IO.MemoryStream()
            Dim cStream As New System.Security.Cryptography.CryptoStream(mStream, DCSP.CreateDecryptor(rgbKey, rgbIV), System.Security.Cryptography.CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            cStream.FlushFinalBlock()
            Return System.Text.Encoding.UTF8.GetString(mStream.ToArray())
        Catch
            Return decryptString
        End Try
    End Function
    ''' <summary>
    ''' IV shared by both methods; text encrypted with one IV decrypts only with the same one.
    ''' </summary>
    Private Shared Keys As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}


    ''验证码
    Public Sub ValidateCode()
        ' StrComp's default comparison is binary, so the stored session code must be uppercase to
        ' match. For example, session "A7K2" accepts a typed "a7k2".
        Dim CN As String = UCase(ChkCode)
        Dim SC As String = CStr(System.Web.HttpContext.Current.Session("numcode"))
        ' Removing the code before comparing makes each code single-use: a retry or a second post
        ' finds no code and fails.
        System.Web.HttpContext.Current.Session.Remove("numcode")
        ' An empty typed code or a missing session code also fails. Failure redirects to err.ashx
        ' with err=9, and success simply returns.
        If String.IsNullOrEmpty(CN) OrElse String.IsNullOrEmpty(SC) OrElse StrComp(CN, SC) <> 0 Then
            System.Web.HttpContext.Current.Response.Redirect("err.ashx?err=9")
        End If
    End Sub

End Class
End Namespace
