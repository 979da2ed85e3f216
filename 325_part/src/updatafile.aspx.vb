Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.IO
Imports System.Data.SqlClient
Imports GARRAVEX.Catalog
Imports GARRAVEX.UserConn
Imports Ajax
Imports GARRAVEXLibrary
Imports UpLoad_IHttpModule

''' <summary>
''' Upload page: it tags each visit with an upload id, reports transfer progress to client script
''' through Ajax calls, and saves the posted files into the folder given by the CID query value.
''' </summary>
Public Class updatafile

    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Holds the upload id taken from the request; Page_Load makes sure it is always present, so
    ''' client script can pass it to Getprogess.
    ''' </summary>
    Public UploadID As String
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '设置上传文件存放地址
        Dim PubFun As GARRAVEX_Public = New GARRAVEX_Public
        Path.Text = PubFun.P_GetPath(Request.QueryString("CID"))
        Utility.RegisterTypeForAjax(GetType(updatafile))

        UploadID = Request("UploadID")
        If UploadID Is Nothing Then
            ' With no id yet, the page reloads itself with a fresh GUID and the same CID; passing
            ' True ends this response, so nothing below runs on that visit.
            Response.Redirect("~/File/updatafile.aspx?CID=" & Request.QueryString("CID") & "&UploadID=" & System.Guid.NewGuid.ToString(), True)
        End If

        ' The postback reference comes first in the handler, so the submit is started before the
        ' button is disabled and relabelled.
        Button2.Attributes.Add("onclick", ClientScript.GetPostBackEventReference(Button2, "Click") & ";this.disabled=true; this.value='提交中...';startprogress();")
    End Sub
    ''' <summary>
    ''' Strict less-than thresholds: 500 gives "500 Byte", 1024 gives "1.00 KB", 1536 gives "1.50
    ''' KB", and 3145728 gives "3.00 MB".
    ''' </summary>
    Public Function SizeToString(ByVal Size As Double) As String '转换文件大小格式
        If (Size < 1024) Then
            Return Size.ToString + " Byte"
        End If
        If (Size < 1024 * 1024) Then
            Size /= 1024
            Return Size.ToString("0.00") + " KB"
        End If
        Size /= 1024 * 1024
        Return Size.ToString("0.00") + " MB"
    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function Getprogess(ByVal upid As String) As String() '获取上传状态
        Dim Progress As Progress
        Progress = HttpUploadModule.GetProgress(upid, HttpContext.Current.Application)
        Dim strinfo() As String = New String() {"Ready"}
        If Not Progress Is Nothing Then
            Select Case Progress.State
                Case UploadState.ReceivingData
                    Dim strlength As String = SizeToString(Progress.ContentLength)
                    Dim strRea As String = SizeToString(Progress.BytesRead)
                    Dim UsedTime As TimeSpan = DateTime.Now - Progress.Start
                    ' Average speed since the start, e.g. 2048 bytes read in 2 seconds gives "2.00
                    ' KB/s".
                    Dim StrSpeed As String = SizeToString(Progress.BytesRead / UsedTime.TotalSeconds) + "/s"
                    ' The "0%" format multiplies the ratio by 100, e.g. 512 of 2048 bytes gives
                    ' "25%".
                    Dim StrPer As String = (Progress.BytesRead / Progress.ContentLength).ToString("0%")
                    strinfo = New String() {"ReceivingData", strlength.ToString, strRea.ToString, StrSpeed, UsedTime.TotalSeconds.ToString("0.0") + "s", StrPer}
                Case UploadState.Complete
                    strinfo = New String() {"completed"}
                Case Else
                    strinfo = New String() {"error"}
            End Select
        End If
        Return strinfo
    End Function
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim NewMycon As GARRAVEX.UserConn.UserConn = New GARRAVEX.UserConn.UserConn

        Dim Mycon As SqlConnection = NewMycon.GetSqlDBconn
        For Files As Integer = 0 To Request.Files.Count - 1
            ' File inputs left empty post a blank file name and are skipped.
            If Not (Request.Files(Files).FileName = "") Then
                Dim Filename As String = System.IO.Path.GetFileNameWithoutExtension(Request.Files(Files).FileName)
                Dim Sufix As String = System.IO.Path.GetExtension(Request.Files(Files).FileName)
                Dim PubFile As New GARRAVEX.Catalog.AddFile
                PubFile.Cat_ToFolderID = Request.QueryString("CID")
                PubFile.Cat_Subject = Filename
                PubFile.Catalog.FileDate = Now.ToString
                PubFile.Catalog.Size = Request.Files(Files).ContentLength
                PubFile.Catalog.Suffix = Sufix
                PubFile.NewFile_Stream(Request.Files(Files).InputStream)
            End If
        Next
        Mycon.Close()
        ' Tells the parent frame to refresh: it sets AddFlag and submits the right window's form;
        ' if that throws, it submits the parent's own form instead.
        Response.Write("<script>try{parent.GetRightWindow().document.all('AddFlag').value=1;" & vbLf & vbCr)
        Response.Write("parent.GetRightWindow().document.forms[0].submit();}catch(e){parent.document.forms[0].submit();}</script>")
        Response.Write("<script>parent.closeWin();</script>")
        ' Ends the response so the page markup is not sent after the script.
        Response.End()
    End Sub
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetIco(ByVal Suffix As String) As String
        Dim NewSldWs As New GARRAVEXLibrary.GARRAVEX_GetCreat
        Return NewSldWs.GetSufImgPath(Suffix, 0, 0, 0, "", "16", False)
    End Function
End Class
