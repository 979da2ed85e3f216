Imports System.Web
Imports System.Web.UI

Partial Public Class FileBox_Download
    Inherits System.Web.UI.Page    '鉴于性能考虑默认实现了SessionState 对资源下载一般是大数据，因不需要Session,所有一定要实现 IRequiresSessionState 避免页面Session独享造成下载的效率问题,
    'asp.net 2
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Clears the buffer first and ends the response last, so only the file bytes or the error text
    ''' reach the client and no page markup is added.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Page.Response.Clear() '清除缓冲区内的所有内容
        ' Login runs before ResponseFile, so any sign-in from the query string happens before the
        ' file listing and chunks are read.
        Login()
        Dim Ok As Boolean = Me.ResponseFile(Page.Request, Page.Response, 1024000)
        If Ok = False Then
            Response.Write("下载文件出错！")
        End If
        Page.Response.End() '阻止其他内容
    End Sub

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' 读取过程
    ''' </summary>
    ''' <param name="_Request">当前的Request</param>
    ''' <param name="_Response">当前的Response</param>
    ''' <param name="_speed">下载的宽带(单位：字节/秒)</param>
    Public Function ResponseFile(ByVal _Request As HttpRequest, ByVal _Response As HttpResponse, ByVal _speed As Long) As Boolean
        Dim Cid As Long = Request.QueryString("CID")
        Dim Id As Integer = Request.QueryString("Sequence")
        Dim GetFileList As New ZaltaTro.ClTo_G.Cls_GetFileList
        Dim Conn As SqlClient.SqlConnection
        Dim dt As DataTable
        Dim dr() As DataRow

        Dim ConnF As New GARRAVEX.UserConn.UserConn
        Conn = ConnF.GetSqlDBconn
        GetFileList.CID = Cid
        GetFileList.OperationUid = ConnF.UserUID
        GetFileList.Password = ConnF.UserPsw
        Try
            dt = GetFileList.GetFileList(Conn)
        Finally
            Conn.Close()
        End Try
        ' The listing for this CID is filtered to the row whose Sequence matches the query string,
        ' and that row supplies the total size and the download name.
        dr = dt.Select("Sequence=" & Id.ToString)
        '文件总大小
        Dim fileSize As Long = dr(0)("size")
        '文件名
        Dim strFileName As String = dr(0)("Subject") & dr(0)("Suffix")
        '根据开始位置读取文件
        Dim startPos As Long = 0
        ' endPos is the inclusive last byte, so a 1000-byte file gives 0 to 999.
        Dim endPos As Long = fileSize - 1
        '分割包尺寸
        Dim fileBuffer As Integer = 10 * 1024
        '分割包数
        Dim packOfFile As Integer
        '客户端每次请求时间差(单位毫秒)
        Dim sleep As Integer = 0

        ' Accept-Ranges tells clients they may ask for byte ranges, and turning buffering off
        ' sends each chunk as it is written.
        _Response.AddHeader("Accept-Ranges", "bytes")
        _Response.Buffer = False

        If (_Request.Headers("Range") IsNot Nothing) Then
            ' 如果文件按照多线程下载
            'Range头的格式为"Range","bytes=[文件块的开始字节]-",
            'web服务器必须处理bytes=0-这种情形
            _Response.StatusCode = 206
            ' The first range before any comma is split on "=" and "-": "bytes=500-999" gives
            ' bytes, 500, 999, while "bytes=-200" gives bytes, "", 200.
            Dim range As String() = _Request.Headers("Range").Split(","c)(0).Split(New Char() {"="c, "-"c})
            If range(1).Trim() = "" Then
                ' An empty start means the last N bytes, so for 1000 bytes "-200" starts at 800.
                ' Max keeps the start at 0 when N is larger than the file.
                startPos = Math.Max(0, fileSize - Convert.ToInt64(range(2)))
            Else
                startPos = Convert.ToInt64(range(1))
                ' For "bytes=500-" the end part is empty, so endPos stays at the last byte.
                If range.Length > 2 AndAlso range(2).Trim() <> "" Then
                    ' Min clamps a requested end past the file to the last byte.
                    endPos = Math.Min(Convert.ToInt64(range(2)), fileSize - 1)
                End If
            End If
        End If
        '添加http头，支持多线程下载
        _Response.AddHeader("Content-Length", (endPos + 1 - startPos).ToString())

        If _Request.Headers("Range") IsNot Nothing Then
            ' Content-Range reports the served span and the total size, for example bytes
            ' 800-999/1000.
            _Response.AddHeader("Content-Range", String.Format(" bytes {0}-{1}/{2}", startPos, endPos, fileSize))
        End If

        ' 设置其他header头
        _Response.AddHeader("Connection", "Keep-Alive")
        _Response.ContentType = "application/octet-stream" '匹配任意二进制文件类型
        ' The name is URL-encoded as UTF-8 so non-ASCII names can go into the header.
        _Response.AddHeader("Content-Disposition", "attachment;filename=" + HttpUtility.UrlEncode(strFileName, System.Text.Encoding.UTF8))

        ' 按分割包传送文件到客户端
        packOfFile = CInt(Math.Floor((endPos + 1 - startPos) / fileBuffer)) + 1

        ' packOfFile is the number of whole 10240-byte chunks plus one. For 25000 bytes that is 2
        ' + 1 = 3 chunks of 10240, 10240 and 4520. When the length is an exact multiple, the last
        ' chunk has length 0.
        For i As Integer = 0 To packOfFile - 1
            ' Once the client disconnects, i is set to packOfFile, which ends the loop without
            ' reading more chunks.
            If _Response.IsClientConnected Then
                Dim sendLenght As Integer = fileBuffer

                ' 如果是最后一个包 则重新计算大小
                If i = packOfFile - 1 Then
                    ' The last chunk takes the remainder of the span divided by the chunk size.
                    sendLenght = CInt((endPos + 1 - startPos) Mod fileBuffer)
                End If

                ' 传送部分文件内容
                _Response.BinaryWrite(GetCont(Cid, Id, startPos + fileBuffer * i, sendLenght))
                ' With sleep at 0 there is no delay between chunks.
                System.Threading.Thread.Sleep(sleep)
            Else
                ' 如果已经断开客户端的连接
                i = packOfFile
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Each call opens its own connection and reads length bytes starting at offset for the given
    ''' CID and Sequence.
    ''' </summary>
    Public Function GetCont(ByVal Cid As Long, ByVal Id As Integer, ByVal offset As Integer, ByVal length As Integer) As Byte()
        Dim ConnF As New GARRAVEX.UserConn.UserConn
        Dim cont() As Byte
        Dim Conn As SqlClient.SqlConnection
        Dim dt As DataTable
        Dim Cls As New ZaltaTro.ClTo_R.Cls_ReadFileContent
        Conn = ConnF.GetSqlDBconn
        Cls.CID = Cid
        Cls.ID = Id
        Cls.offset = offset
        Cls.length = length
        Cls.OperationUid = ConnF.UserUID
        Cls.Password = ConnF.UserPsw
        ' StartOK is 9 only for the chunk at offset 0. Sequence 0 reads the Files table, and any
        ' other Sequence reads Files_Ext.
        Cls.StartOK = IIf(offset = 0, 9, 0)
        Cls.TableName = IIf(Id = 0, "Files", "Files_Ext")
        Try
            dt = Cls.ReadFileContent(Conn)
            ' The chunk is the first cell of the first row, and the Finally block closes the
            ' connection even when the read fails.
            cont = dt.Rows(0).Item(0)
        Finally
            Conn.Close()
        End Try
        Return cont
    End Function
    ''' <summary>
    ''' With a Login query value, the value is parsed under "LoginKey" into User and Psw, and
    ''' server, database and role settings are read from SysInitVal.ini. The user is checked, and
    ''' only a positive result stores the user and resets the connection target.
    ''' </summary>
    Public Sub Login()
        If Request.QueryString("Login") <> "" Then
            Dim ArrV As New GARRAVEX.DbFun.ArrayValue(Request.QueryString("Login").ToString, "LoginKey")
            Dim UserName As String = ArrV.MyItem("User")
            Dim UserPsw As String = ArrV.MyItem("Psw")
            Dim ConnF As New GARRAVEX.UserConn.UserConn
            Dim Srv, db, Rol, RolPsw, Fi As String
            Fi = System.Web.HttpContext.Current.Request.PhysicalApplicationPath & "SysInitVal.ini"
            Srv = ZaltaTro.ClToMod.sGetINI(Fi, "login", "ServerName", "")
            db = ZaltaTro.ClToMod.sGetINI(Fi, "login", "DataBaseName", "")
            Rol = ZaltaTro.ClToMod.sGetINI(Fi, "login", "RoleName", "")
            RolPsw = ZaltaTro.ClToMod.sGetINI(Fi, "login", "RolePassword", "")
            ConnF.SerDBName = db
            ConnF.SerRoleName = Rol
            ConnF.SerRolePsw = RolPsw
            ConnF.SerSVName = Srv
            ConnF.curSV = Srv
            ConnF.curDB = db
            Dim oRe As Long = ConnF.Check_UID(UserName, UserPsw)
            If oRe > 0 Then
                ConnF.UserName = UserName
                ConnF.UserPsw = UserPsw
                ConnF.ReSet(Srv, db)
            End If
        End If
    End Sub
End Class
