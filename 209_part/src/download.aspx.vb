' Sends a stored file to the browser as a download, and honours HTTP Range requests so that an
' interrupted download can resume. Page_Load clears the response and passes control to
' ResponseFile. ResponseFile gets the file list for the CID query value and takes the size and
' name from the row whose Sequence matches. It then works out the byte range, writes the headers
' and streams that range in 10K blocks, calling GetCont once for each block. Each GetCont call
' opens its own connection and reads just that slice from the database.
Imports System.Web   '这个名字空间对于网络编程是必须的
Imports System.Threading
Imports System.Data.SqlClient

Partial Public Class File_Download
    Inherits System.Web.UI.Page
#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Page.Response.Clear()
        ' ResponseFile writes the response body itself, and the error text is added only when it
        ' returns False.
        Dim state As Boolean = ResponseFile(Me.Page.Request, Me.Page.Response, 1024000)
        If state = False Then
            Response.Write("下载文件出错！")
        End If
        ' End stops the page here, so no page markup follows the file bytes.
        Page.Response.End()
    End Sub
    Public Function ResponseFile(ByVal _Request As HttpRequest, ByVal _Response As HttpResponse, ByVal _speed As Long) As Boolean
        Dim CID As Long = Request.QueryString("CID")
        Dim ID As Integer = Request.QueryString("Sequence")

        Dim Gdll As New ZaltaTro.ClTo_G.Cls_GetFileList
        Dim TmpUserConn As New GARRAVEX.UserConn.UserConn
        Dim cn As SqlConnection = TmpUserConn.GetSqlDBconn

        Gdll.CID = CID
        Gdll.OperationUid = TmpUserConn.UserUID
        Gdll.Password = TmpUserConn.UserPsw
        Dim FileListTb As DataTable
        Try
            FileListTb = Gdll.GetFileList(cn)
        Finally
            cn.Close()
        End Try

        ' If no row has that Sequence, DRs is empty and DRs(0) below throws.
        Dim DRs() As DataRow = FileListTb.Select("Sequence=" & ID.ToString) '获取要下载的文件的详细信息

        Dim _FileLength As Long = DRs(0)("size") '获取下载文件的总大小
        Dim _filename As String = DRs(0)("Subject") & DRs(0)("Suffix")
        Dim _startPos As Long = 0
        ' Without a Range header the whole file, from 0 to size-1, is sent with the default
        ' status.
        Dim _endPos As Long = _FileLength - 1
        Dim fileBuffer As Integer = 1024 * 10  '//一次向客户端发送10K
        Dim blockSize As Integer

        Dim sleep As Integer = 0

        '添加协议头 206，服务器处理了部分GET请求
        _Response.AddHeader("Accept-Ranges", "bytes")
        ' With buffering off, each BinaryWrite goes to the client at once instead of the whole
        ' file being collected in memory first.
        _Response.Buffer = False   '主要是断点续传时经过测试的。

        If _Request.Headers("Range") IsNot Nothing Then
            _Response.StatusCode = 206
            ' A header such as "bytes=500-" splits into "bytes", "500" and "", so range(1) is the
            ' start offset and range(2) the end offset; "bytes=-500" asks for the last 500 bytes.
            Dim range As String() = _Request.Headers("Range").Split(","c)(0).Split(New Char() {"="c, "-"c})
            If range(1).Trim() = "" Then
                ' For a 25000-byte file, "bytes=-500" gives a start of 24500, and the end stays at
                ' 24999.
                _startPos = Math.Max(0, _FileLength - Convert.ToInt64(range(2)))
            Else
                _startPos = Convert.ToInt64(range(1))
                If range.Length > 2 AndAlso range(2).Trim() <> "" Then
                    ' An end past the file is clamped to the last byte.
                    _endPos = Math.Min(Convert.ToInt64(range(2)), _FileLength - 1)
                End If
            End If
        End If

        '添加头信息，为"断点续传"添加
        _Response.AddHeader("Content-Length", (_endPos + 1 - _startPos).ToString())
        If _Request.Headers("Range") IsNot Nothing Then
            ' For a 25000-byte file requested from byte 500, this gives " bytes 500-24999/25000".
            _Response.AddHeader("Content-Range", String.Format(" bytes {0}-{1}/{2}", _startPos, _endPos, _FileLength))
        End If

        _Response.AddHeader("Connection", "Keep-Alive")
        _Response.ContentType = "application/octet-stream"
        ' UrlEncode with UTF-8 keeps non-ASCII file names intact in the header.
        _Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(_filename, System.Text.Encoding.UTF8))

        ' This is one more than the number of full 10K blocks, so when the range is an exact
        ' multiple of 10240 the last block has length 0.
        blockSize = CInt(Math.Floor((_endPos + 1 - _startPos) / fileBuffer)) + 1
        For i As Integer = 0 To blockSize - 1   '按照BLOCK分段给它输出
            If _Response.IsClientConnected Then
                Dim Len As Integer = fileBuffer
                If i = blockSize - 1 Then
                    ' The last block carries the rest of the range, e.g. (25000 - 500) Mod 10240 =
                    ' 4020, so the blocks are 10240 + 10240 + 4020 bytes.
                    Len = (_endPos + 1 - _startPos) Mod fileBuffer
                End If
                _Response.BinaryWrite(GetCont(CID, ID, _startPos + fileBuffer * i, Len))
                Thread.Sleep(sleep)
            Else
                ' Setting i past the end stops the loop once the client has disconnected.
                i = blockSize
            End If
        Next i
        Return True
    End Function
    Public Function GetCont(ByVal Cid As Long, ByVal Id As Integer, ByVal offset As Integer, ByVal length As Integer) As Byte()
        Dim FileRows As DataTable
        Dim FileContent As Byte()
        Dim TmpUserConn As New GARRAVEX.UserConn.UserConn
        Dim readFilecontent As New ZaltaTro.ClTo_R.Cls_ReadFileContent
        Dim cn As SqlConnection = TmpUserConn.GetSqlDBconn
        readFilecontent.CID = Cid
        readFilecontent.ID = Id
        readFilecontent.offset = offset
        readFilecontent.length = length
        readFilecontent.OperationUid = TmpUserConn.UserUID
        readFilecontent.Password = TmpUserConn.UserPsw
        ' StartOK is 9 for the first slice (offset 0) and 0 for every later slice.
        readFilecontent.StartOK = CShort(IIf(offset = 0, 9, 0))
        ' Sequence 0 is read from the Files table, and any other Sequence from Files_Ext.
        readFilecontent.TableName = IIf(Id = 0, "Files", "Files_Ext")
        Try
            FileRows = readFilecontent.ReadFileContent(cn)
            ' The slice comes back as the first column of the first row.
            FileContent = CType(FileRows.Rows(0)(0), Byte())
        Finally
            ' The connection is closed in Finally, so it is released even when the read throws.
            cn.Close()
        End Try
        Return FileContent
    End Function

End Class
