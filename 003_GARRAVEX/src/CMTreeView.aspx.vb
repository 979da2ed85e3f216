Imports Ajax
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ZaltaTro.ClTo_D
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_S
Imports ZaltaTro.ClToMod
Imports GARRAVEXLibrary
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Methods marked AjaxMethod can be called from the page's client script through the Ajax library,
''' with read-write session state. Each one opens its own SqlConnection from GARRAVEX_Public or
''' GARRAVEX_UserConn, passes that object's UserUID and UserPsw to the ZaltaTro command classes, and
''' closes the connection before it returns.
''' </summary>
Public Class CMTreeView
    ' What a click on a node does when the page gives no JavaScript of its own (MisTreeView.DefaultClick).
    Public Enum CatClickArg
        Normal = 0
        OpenCardByNormal = 1
    End Enum
#Region "删除类目"
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)>
    Public Function DeleCat(ByVal Id As Long) As String
        Dim p As New Cls_DeleteCatalog
        Dim DBCB As New GARRAVEX_Public
        Dim Dtb As DataTable
        Dim stime As Long
        Dim Dtb1 As DataTable
        Dim Gp As New Cls_GetSysPara
        Gp.OperationUid = DBCB.UserUID
        Gp.Password = DBCB.UserPsw
        Gp.SysPara = "mireMexCMid"
        ' The system parameter is read on a connection of its own, and that connection is closed
        ' before the right check opens a second one.
        Dim GpConn As SqlClient.SqlConnection = DBCB.U_GetSqlDBconn()
        Dim CMid As Long = CLng(Gp.GetSysPara(GpConn))
        GpConn.Close()
        If CMid = Id Then
            Return "-2"
        End If
        ' PID is read before the deletion because the row is gone afterwards. Rows(0) throws when
        ' Id names no catalog, so an unknown Id raises an exception instead of returning a code.
        Dtb1 = DBCB.P_GetCatalog(Id)
        stime = Dtb1.Rows(0)("PID")
        Dim SqlConn As SqlClient.SqlConnection = DBCB.U_GetSqlDBconn()
        Dim Rt As New Cls_GetRight
        Rt.ID = Id
        Rt.OperationUid = DBCB.UserUID
        Rt.Password = DBCB.UserPsw
        ' GetRight fills CanWrite for the operating user on catalog Id. The connection is closed
        ' on both exits below.
        Rt.GetRight(SqlConn)
        If Not Rt.CanWrite Then
            SqlConn.Close()
            Return "-1"
        End If
        p.CID = Id
        Dtb = p.DeleteCatalog(SqlConn)
        SqlConn.Close()
        ' Only a Nothing table counts as failure; any returned table, even an empty one, counts as
        ' success.
        If Dtb Is Nothing Then
            Return "-1"
        End If
        Return stime.ToString
    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)>
    Public Function DelCat(ByVal Id As Long) As Long
        Dim p As New Cls_DeleteCatalog
        Dim DBCB As New GARRAVEX_Public
        Dim Dtb As DataTable
        Dim stime As Long
        Dim Dtb1 As DataTable
        Dtb1 = DBCB.P_GetCatalog(Id)
        stime = Dtb1.Rows(0)("PID")
        Dim SqlConn As SqlClient.SqlConnection = DBCB.U_GetSqlDBconn()
        Dim Rt As New Cls_GetRight
        Rt.ID = Id
        Rt.OperationUid = DBCB.UserUID
        Rt.Password = DBCB.UserPsw
        Rt.GetRight(SqlConn)
        If Not Rt.CanWrite Then
            SqlConn.Close()
            Return -1
        End If
        p.CID = Id
        Dtb = p.DeleteCatalog(SqlConn)
        SqlConn.Close()
        If Dtb Is Nothing Then
            Return -1
        End If
        Return stime
    End Function
#End Region
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)>
    Public Function SetRight(ByVal Id As Long) As Boolean
        Dim UserConn As New GARRAVEXLibrary.GARRAVEX_UserConn()
        Dim SqlConn As SqlClient.SqlConnection = UserConn.U_GetSqlDBconn()
        Dim pGRt As New Cls_GetRight
        pGRt.ID = Id
        pGRt.OperationUid = UserConn.UserUID
        pGRt.Password = UserConn.UserPsw
        pGRt.GetRight(SqlConn)
        SqlConn.Close()
        If pGRt.CanWrite Then
            Return True
        End If
        Return False

    End Function

    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)>
    Public Function GetTopId() As Long

        Dim DbCon As New GARRAVEXLibrary.GARRAVEX_Public
        Dim SqlConn As SqlClient.SqlConnection = DbCon.U_GetSqlDBconn()

        Dim p As New Cls_GetSysPara
        p.OperationUid = DbCon.UserUID
        p.Password = DbCon.UserPsw
        p.SysPara = "mireMexCMid"
        Dim TopId As Long = p.GetSysPara(SqlConn)
        SqlConn.Close()
        Return TopId
    End Function
End Class

Namespace UpLoad_IHttpModule
''' <summary>
''' This HttpModule opens the current Request Stream and replaces
''' it with a copy of itself but with a user customized buffer size.
''' </summary>
Public Class HttpUploadModule

    Implements System.Web.IHttpModule

    ''' <summary>
    ''' Holds no resources, so there is nothing to release.
    ''' </summary>
    Public Sub Dispose() Implements System.Web.IHttpModule.Dispose
    End Sub

    ''' <summary>
    ''' BeginRequest does the buffering and the progress tracking. EndRequest and Error only update
    ''' or drop the progress entry for the UploadID in the query string.
    ''' </summary>
    Public Sub Init(ByVal application As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        AddHandler application.BeginRequest, AddressOf Me.Application_BeginRequest
        AddHandler application.EndRequest, AddressOf Me.Application_EndRequest
        AddHandler application.Error, AddressOf Me.Application_Error
    End Sub

    ''' <summary>
    ''' Handles a multipart request for a page enabled in MelrarenUpload.config. It reads the whole
    ''' body in 8192-byte chunks and stores a Progress object in application state after each chunk.
    ''' It then hands the collected bytes back to the worker request as preloaded content, so later
    ''' readers of the request get the body as usual.
    ''' </summary>
    Private Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        Dim total As Integer
        Dim count As Integer
        Dim readed As Integer
        Dim workerRequest As System.Web.HttpWorkerRequest
        Dim request As System.Web.HttpContext
        Dim totalLength As Long
        Dim processor As Progress
        Dim uploadId As String
        Dim bufferedContent() As Byte
        Dim filedata() As Byte
        Dim app As Web.HttpApplication
        Dim encoding As System.Text.Encoding
        app = TryCast(sender, System.Web.HttpApplication)
        workerRequest = GetWorkerRequest()
        encoding = app.Context.Request.ContentEncoding
        request = app.Context



        ' The config folder is the application's physical path without its trailing separator, and
        ' the key is the page's file name; for example, /admin/Upload.aspx looks up key
        ' Upload.aspx. A value other than "true", a missing key or a missing file leaves the
        ' request untouched.
        If ReadXMLConfig(System.IO.Path.GetDirectoryName(request.Request.PhysicalApplicationPath), System.IO.Path.GetFileName(request.Request.CurrentExecutionFilePath)).ToLower <> "true" Then
            Return
        End If
        total = 0

        ' Chunk size for each ReadEntityBody call.
        count = 8192

        '文件大于1M时,才创建临时文件
        If Not workerRequest Is Nothing Then
            If Me.IsUploadRequest(app.Request) Then
                If workerRequest.HasEntityBody() Then
                    ' Without an UploadID in the query string, a new Guid is used. EndRequest,
                    ' Error and RemoveFrom read only the query string, so they never reach an
                    ' entry stored under a generated ID.
                    If app.Context.Request.QueryString("UploadID") Is Nothing Then
                        uploadId = Guid.NewGuid().ToString()
                    Else
                        uploadId = app.Context.Request.QueryString("UploadID")
                    End If


                    ' Long.Parse throws when the Content-Length header is missing or not numeric.
                    totalLength = Long.Parse(workerRequest.GetKnownRequestHeader(System.Web.HttpWorkerRequest.HeaderContentLength))

                    'add the session
                    processor = New Progress(totalLength, uploadId)
                    ' The entry is stored before any bytes are read, so application state shows
                    ' ReceivingData from the start.
                    processor.SetState(UploadState.ReceivingData)
                    SetProgress(uploadId, processor, app.Application)

                    ReDim filedata(-1)

                    'Sub Fun下生声明默认,可防止不必要的 NullReferenceException
                    Dim strFilePath As String = System.String.Empty
                    Dim stream2 As System.IO.FileStream = Nothing

                    ' Bodies over 1,048,576 bytes go to a temporary file under FileTemp in the
                    ' application folder. Smaller bodies go straight into filedata.
                    If totalLength > 1024 * 1024 Then
                        strFilePath = workerRequest.GetAppPathTranslated & "/FileTemp/" & Guid.NewGuid().ToString()
                        stream2 = New System.IO.FileStream(strFilePath, System.IO.FileMode.Create)
                    Else
                        ' The array holds exactly Content-Length bytes; for example, 5000 gives
                        ' indices 0 to 4999.
                        ReDim filedata(totalLength - 1)
                    End If


                    ' The bytes IIS already read along with the headers come first, at offset 0. A
                    ' Nothing result becomes an empty array so that the copy and the total below
                    ' still work.
                    bufferedContent = workerRequest.GetPreloadedEntityBody()
                    If bufferedContent Is Nothing Then
                        ReDim bufferedContent(-1)
                    End If

                    If strFilePath = System.String.Empty Then
                        ' BlockCopy throws if the preloaded part is longer than filedata, that is,
                        ' longer than Content-Length.
                        Buffer.BlockCopy(bufferedContent, 0, filedata, total, bufferedContent.Length)
                    Else
                        'To FileTemp
                        stream2.Write(bufferedContent, 0, bufferedContent.Length)
                    End If

                    ' total now includes the preloaded part, and it drives both the loop and the
                    ' reported progress.
                    total = bufferedContent.Length


                    'Not use object "workerRequest.TotalBytes" to compare
                    'When UploadMoreFile.aspx with 8 see errors, instent BufferTotal
                    processor.SetBytesRead(total)
                    SetProgress(uploadId, processor, app.Application)


                    'check to see if the client is still connected if we are told to
                    'quit, then get the heck outta here.
                    Do While workerRequest.IsClientConnected() _
                        AndAlso Not workerRequest.IsEntireEntityBodyIsPreloaded _
                            AndAlso Total < TotalLength


                        ' Each pass reads at most count bytes. The loop stops when the client
                        ' disconnects, when the worker reports the whole body as preloaded, or
                        ' when total reaches Content-Length.
                        ReDim bufferedContent(count - 1)
                        'define the size of the last chunk to read.
                        If total + count > totalLength Then
                            ' The last chunk is cut to what remains, so the read never goes past
                            ' Content-Length. Example: Content-Length 20000 with 16384 bytes
                            ' already read gives count 3616.
                            count = CInt(totalLength - total)
                            ReDim bufferedContent(count - 1)
                        End If

                        'read in a chunk of the filedata
                        readed = workerRequest.ReadEntityBody(bufferedContent, count)

                        If strFilePath = System.String.Empty Then
                            ' readed, not count, is copied, because ReadEntityBody may return
                            ' fewer bytes than requested.
                            Buffer.BlockCopy(bufferedContent, 0, filedata, total, readed)
                        Else
                            'To FileTemp
                            stream2.Write(bufferedContent, 0, readed)
                        End If


                        ' If the client disconnects early, total stays below Content-Length and
                        ' the unread tail of an in-memory filedata stays zero.
                        total = total + readed

                        'Not use object "workerRequest.TotalBytes" to compare
                        'When UploadMoreFile.aspx with 8 see errors, instent BufferTotal
                        processor.SetBytesRead(total)
                        SetProgress(uploadId, processor, app.Application)

                    Loop

                    ' The temporary file is read back whole into filedata, so large bodies also
                    ' end up fully in memory. CInt limits the size to the Integer range, and the
                    ' file is deleted once it has been read.
                    If strFilePath <> System.String.Empty Then
                        'add the change the filedata
                        ReDim filedata(CInt(stream2.Length - 1))
                        stream2.Flush()
                        ' The position is at the end after writing, so it must go back to the
                        ' start before the read.
                        stream2.Seek(0, IO.SeekOrigin.Begin)
                        stream2.Read(filedata, 0, CInt(stream2.Length))
                        stream2.Close()
                        System.IO.File.Delete(strFilePath)
                    End If


                    ' Must run before the page reads the form, because it replaces what the worker
                    ' request returns as the body.
                    Me.InjectTextParts(workerRequest, filedata)

                    ' Stores the final byte count and the Complete state under the same key.
                    processor.SetBytesRead(total)
                    processor.SetState(UploadState.Complete)
                    SetProgress(uploadId, processor, app.Application)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs for every multipart request, whether or not BeginRequest buffered it. It marks the
    ''' entry for the query-string UploadID as Complete and then removes it from application state.
    ''' </summary>
    Private Sub Application_EndRequest(ByVal sender As Object, ByVal e As EventArgs)
        Dim app As Web.HttpApplication
        app = TryCast(sender, System.Web.HttpApplication)

        If Me.IsUploadRequest(app.Request) Then
            Me.SetUploadState(app, UploadState.Complete)
            Me.RemoveFrom(app)
        End If
    End Sub

    ''' <summary>
    ''' Marks the entry as Error and leaves it in application state.
    ''' </summary>
    Private Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        Dim app As Web.HttpApplication
        app = TryCast(sender, System.Web.HttpApplication)

        If Me.IsUploadRequest(app.Request) Then
            Me.SetUploadState(app, UploadState.Error)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the query string has no UploadID or no entry exists for it.
    ''' </summary>
    Private Sub SetUploadState(ByVal app As System.Web.HttpApplication, ByVal state As UploadState)
        Dim uploadId As String
        Dim processor As Progress
        uploadId = app.Request.QueryString("UploadID")
        If Not uploadId Is Nothing AndAlso uploadId.Length > 0 Then
            processor = GetProgress(uploadId, app.Application)
            If Not processor Is Nothing Then
                processor.SetState(state)
                Me.SetProgress(uploadId, processor, app.Application)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lock and UnLock keep this write from overlapping writes by other requests. The key is
    ''' "CyvavikUpload_" plus the ID, the same key GetProgress and RemoveFrom use. An empty ID or a
    ''' Nothing progress is ignored.
    ''' </summary>
    Private Sub SetProgress(ByVal uploadId As String, ByVal progress As Progress, ByVal application As Web.HttpApplicationState)
        If Not uploadId Is Nothing AndAlso uploadId <> String.Empty AndAlso Not progress Is Nothing Then
            application.Lock()
            application.Item("CyvavikUpload_" & uploadId) = progress
            application.UnLock()
        End If
    End Sub

  ''' <summary>
  ''' Removes the entry, so application state no longer holds the Progress for this ID.
  ''' </summary>
  Private Sub RemoveFrom(ByVal app As System.Web.HttpApplication)
    Dim uploadId As String
    Dim application As System.Web.HttpApplicationState
    uploadId = app.Request.QueryString("UploadID")
    application = app.Application
    If Not uploadId Is Nothing AndAlso uploadId.Length > 0 Then
      application.Remove("CyvavikUpload_" & uploadId)
    End If
  End Sub

  ''' <summary>
  ''' Shared, so it needs no module instance. Returns Nothing when no entry exists or the entry is
  ''' not a Progress.
  ''' </summary>
  Public Shared Function GetProgress(ByVal uploadId As String, ByVal application As Web.HttpApplicationState) As Progress
    Return TryCast(application.Item("CyvavikUpload_" & uploadId), Progress)
  End Function

  ''' <summary>
  ''' HttpContext implements IServiceProvider and hands out the HttpWorkerRequest of the current
  ''' request.
  ''' </summary>
  Private Function GetWorkerRequest() As System.Web.HttpWorkerRequest
    Dim provider As System.IServiceProvider
    provider = HttpContext.Current()
    Return provider.GetService(GetType(Web.HttpWorkerRequest))
  End Function

  ''' <summary>
  ''' Uses reflection to overwrite private fields of the ISAPIWorkerRequest base class. Afterwards
  ''' the body reads as fully preloaded, with textParts as the content and its length as both the
  ''' available and the total length.
  ''' </summary>
  Private Sub InjectTextParts(ByVal request As System.Web.HttpWorkerRequest, ByVal textParts() As Byte)
    Dim flags As System.Reflection.BindingFlags
    Dim requestType As System.Type
    flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
    requestType = request.GetType().BaseType
    ' The search starts at the base type of the runtime type and climbs until it reaches
    ' ISAPIWorkerRequest, compared case-insensitively. If the worker request does not derive from
    ' that class, requestType ends as Nothing and no field is set.
    Do Until requestType Is Nothing OrElse (requestType.FullName.ToLower = "System.Web.Hosting.ISAPIWorkerRequest".ToLower())
      requestType = requestType.BaseType
    Loop
    If Not requestType Is Nothing Then
      requestType.GetField("_contentAvailLength", flags).SetValue(request, textParts.Length)
      requestType.GetField("_contentTotalLength", flags).SetValue(request, textParts.Length)
      requestType.GetField("_preloadedContent", flags).SetValue(request, textParts)
      requestType.GetField("_preloadedContentRead", flags).SetValue(request, True)
    End If
  End Sub

  ''' <summary>
  ''' Returns True only when s2 occurs at index 0 of s1.
  ''' </summary>
  Private Shared Function StringStartsWithAnotherIgnoreCase(ByVal s1 As String, ByVal s2 As String) As Boolean
    If s1.IndexOf(s2) = 0 Then
      Return True
    Else
      Return False
    End If
  End Function

  Private Function IsUploadRequest(ByVal request As System.Web.HttpRequest) As Boolean
    ' A value such as "multipart/form-data; boundary=..." matches, because only the start of the
    ' string is tested.
    Return StringStartsWithAnotherIgnoreCase(request.ContentType, "multipart/form-data")
  End Function
  ''' <summary>
  ''' Looks in MelrarenUpload.config under strFilePath, in an appsettings element below the root,
  ''' for the entry whose key attribute equals sKey, ignoring case, and returns its value attribute.
  ''' It returns "" when the file is missing or nothing matches. If loading or walking the XML
  ''' throws, the Catch swallows the error and the method returns whatever was found so far.
  ''' </summary>
  Private Function ReadXMLConfig(ByVal strFilePath As String, ByVal sKey As String) As String
	'********************************************************************************
    '调用方式：ReadXMLConfig(System.IO.Path.GetDirectoryName(request.Request.PhysicalApplicationPath), System.IO.Path.GetFileName(request.Request.CurrentExecutionFilePath))
    '获取:
    '项目根目录(System.IO.Path.GetDirectoryName(request.Request.PhysicalApplicationPath)) 
    '页面路径(System.IO.Path.GetFileName(request.Request.CurrentExecutionFilePath)) 
    '********************************************************************************
    Dim XConfig As String = "MelrarenUpload.config" '配置文件名称
    Dim XResult As String = "" '设置默认返回结果为空
    If System.IO.File.Exists(System.IO.Path.Combine(strFilePath, XConfig)) = False Then Return XResult

    Dim xmlDoc As New System.Xml.XmlDocument
    Try
      Dim nodelist As System.Xml.XmlNodeList = Nothing
      Dim elem As System.Xml.XmlElement
      Dim juedensNodelist As System.Xml.XmlNodeList = Nothing
      Dim juedensElem As System.Xml.XmlElement

      xmlDoc.Load(System.IO.Path.Combine(strFilePath, XConfig))
      nodelist = xmlDoc.DocumentElement.ChildNodes

      ' Each child is cast to XmlElement, so a comment or text node among the children throws and
      ' ends the search with what was found so far.
      For Each elem In nodelist
        If elem.Name.ToLower = "appsettings" Then
          juedensNodelist = elem.ChildNodes
          If juedensNodelist.Count > 0 Then
            For Each juedensElem In juedensNodelist
              ' Exit For leaves only the inner loop, so a match in a later appsettings element
              ' overwrites XResult. An entry without a key attribute throws and ends the search.
              If juedensElem.Attributes.Item("key").InnerXml.ToLower = sKey.ToLower Then
                XResult = juedensElem.Attributes("value").Value
                Exit For
              End If
            Next
          End If
        End If
      Next elem

    Catch
      '不处理
    End Try
    Return XResult
  End Function
End Class

End Namespace
