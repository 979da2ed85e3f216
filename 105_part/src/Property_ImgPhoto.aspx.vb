Imports System.Data.SqlClient
Imports System.Text.Encoding
Imports System.Convert
Imports System.Web.HttpContext
Imports ZaltaTro.ClTo_G

Public Class Property_ImgPhoto
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Opened in Page_Load, reused by getCName for the name lookup, and closed in Page_Unload once
    ''' the request ends.
    ''' </summary>
    Private cnn As SqlConnection
    ''' <summary>
    ''' 设置页面关闭缓存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        ' An expiry time in the past, plus the no-cache headers below, makes browsers and proxies
        ' fetch the content again on every request.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        SetPageNoCache()

        ' A missing CID converts to 0, but a non-numeric CID throws here.
        Dim CID As Long = Request.QueryString("CID")
        Dim Tab As String = Request.QueryString("TAB")
        Dim AUID As String = Request.QueryString("AUID")
        Dim cls As New ClsPub
        Dim dt As DataTable = Nothing
        cnn = cls.cnQuatatix

        Select Case Tab.ToLower
            Case "personphoto"
                '个人建档表照片
                Dim rg As New Cls_GetRtfFile
                rg.CID = CID
                rg.TableName = Tab
                dt = rg.GetRtfFile(cnn)
            Case "daybookfile"
                '个人日记
                Dim dbf As New Cls_GetDayBookFile
                dbf.CID = CID
                dbf.DayBookID = Request.QueryString("DBID")
                dt = dbf.GetDayBookFile(cnn)
            ' Any other table name is read through the same reader as personphoto. Tab is then set
            ' to "rtf" so the checks below treat it as a generic table. An empty TAB leaves dt as
            ' Nothing.
            Case Else
                If Tab.Length > 0 Then
                    Dim grf As New Cls_GetRtfFile
                    grf.CID = CID
                    grf.TableName = Tab
                    dt = grf.GetRtfFile(cnn)
                End If
                Tab = "rtf"
        End Select
        Dim bytItem As Byte() = Nothing
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            ' A generic table's row is served only when its Suffix is ".htm". Otherwise the method
            ' returns before anything is written.
            If (Tab = "rtf" And dt.Rows(0)("Suffix").ToString.ToLower <> ".htm") Then
                Exit Sub
            Else
                ' A DBNull Content leaves bytItem as Nothing, so only an AUID banner can still be
                ' output.
                If Not IsDBNull(dt.Rows(0)("Content")) Then
                    bytItem = CType(dt.Rows(0)("Content"), Byte())

                End If
            End If
        End If
        ' Output is produced if there is content or an AUID. With an AUID but no content, only the
        ' proxy annotation banner is written.
        If bytItem Is Nothing = False Or AUID <> "" Then
            Response.ContentType = "text/html"
            If Tab = "personphoto" Then
                '如果 AUID 不为空。表示此人代审批批注。现在<br>后写入-->xx（AUID）代审批批准--> RCFJ.Words 内容。
                If AUID <> "" Then
                    Dim sb As New System.Text.StringBuilder("<font color=red size=2 style='TEXT-DECORATION: underline'>由 " & getCName(AUID) & " 代理批注：</font><br>")
                    If Not bytItem Is Nothing Then
                        ' This branch decodes with the system default encoding, while the other
                        ' branches use Cstring, which decodes as gb2312.
                        sb.Append(System.Text.Encoding.Default.GetString(bytItem))
                    End If
                    Response.Write(sb.ToString)
                Else
                    ' The stored bytes are sent as they are, with no decoding. This branch is
                    ' reached only when bytItem is set, because an empty AUID needs content to
                    ' pass the check above.
                    Response.BinaryWrite(CType(dt.Rows(0)("Content"), Byte()))
                End If
            Else
                '如果 AUID 不为空。表示此人代审批批注。现在<br>后写入-->xx（AUID）代审批批准--> RCFJ.Words 内容。
                If AUID <> "" Then
                    Dim sb As New System.Text.StringBuilder("<font color=red size=2 style='TEXT-DECORATION: underline'>由 " & getCName(AUID) & " 代理批注：</font><br>")
                    If Not bytItem Is Nothing Then
                        sb.Append(Cstring(bytItem))
                    End If
                    Response.Write(sb.ToString)
                Else
                    If Not bytItem Is Nothing Then

                        Response.Write(Cstring(bytItem))
                    End If
                End If
            End If
            ' Flushing first sends the written content. Response.End then stops the page so
            ' nothing else is added to the output.
            Response.Flush()
            Response.Clear()
            Response.End()
        End If
    End Sub

    ''' <summary>
    ''' The string AUID is implicitly converted to Integer, so a non-numeric value throws. A missing
    ''' table or no matching row returns the fixed fallback name.
    ''' </summary>
    Private Function getCName(ByVal AUID As Integer) As String
        Dim uc As New Cls_GetUsers
        uc.Mode = AUID
        Dim dt As DataTable = uc.GetUsers(cnn)
        If dt Is Nothing Then
            Return "匿名者"
        End If
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0).Item("CName")
        Else
            Return "匿名者"
        End If

    End Function
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub

    ''' <summary>
    ''' Decodes the whole array as gb2312. An empty array gives "" without calling the encoder.
    ''' </summary>
    Function Cstring(ByRef by() As Byte) As String
        If by.Length > 0 Then
            Dim cbuffered() As Char
            Dim c As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
            cbuffered = c.GetChars(by, 0, by.Length)
            Dim s As New String(cbuffered)
            Return s
        End If
        Return ""

    End Function

End Class
