' Serves an image-upload dialog page. Page_Load makes sure every request carries an UploadID,
' redirecting with a new GUID when it is missing. While a post is in progress, client script can
' poll Getprogess for that ID, which reads the upload module's progress record from application
' state. Button2_Click saves the posted image under ~/FileTemp and writes script that hands the
' image URL to the parent window and closes the dialog.
Imports System.IO
Imports System.Web.HttpContext
Imports System.Drawing

Public Class HtmlEdit_UpLoadImg
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''Head1 控件。
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''File1 控件。
    '''</summary>
    Protected WithEvents File1 As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''Button2 控件。
    '''</summary>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''UpDateWin 控件。
    '''</summary>
    Protected WithEvents UpDateWin As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''MesBox 控件。
    '''</summary>
    Protected WithEvents MesBox As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 控件。
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Read from the request on each load; Page_Load redirects whenever it is absent.
    ''' </summary>
    Public UploadID As String

    '''<summary>
    '''返回强类型 Page.Profile 属性。
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''返回强类型 Page.Application 属性。
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    '桔茦峈植祘俶啖ㄛ巕囀賦旰俶腴砐桶
    Public Function SizeToString(ByVal Size As Double) As String
        ' Sizes under 1024 are shown unformatted, e.g. 512 gives "512 Byte"; 1536 becomes
        ' 1536/1024 = 1.5, shown as "1.50 KB".
        If (Size < 1024) Then
            Return Size.ToString + " Byte"
        ElseIf (Size < (1024 * 1024)) Then
            Size = Size / 1024
            Return Size.ToString("0.00") + " KB"
        Else
            Size = Size / 1048576
            Return Size.ToString("0.00") + " MB"
        End If
    End Function

    '陔崝祘俶脂腕講跳甜徹硉遺
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Getprogess(ByVal upid As String) As String()
        Dim p As UpLoad_IHttpModule.Progress
        Dim Progess As String()
        ' Returned unchanged when the module has no progress record for upid.
        Progess = New String() {"Ready"}
        p = UpLoad_IHttpModule.HttpUploadModule.GetProgress(upid, Current.Application)
        If Not (p Is Nothing) Then
            Select Case p.State
                Case UpLoad_IHttpModule.UploadState.ReceivingData
                    Dim size, ByteRead, Speed, UseTime As String
                    Dim Complete As String
                    Dim second As TimeSpan
                    size = SizeToString(p.ContentLength)
                    ByteRead = SizeToString(p.BytesRead)
                    second = (Now() - p.Start)
                    ' Average speed over the whole upload so far: bytes read divided by seconds
                    ' since p.Start.
                    Speed = SizeToString(p.BytesRead / second.TotalSeconds) + "/s"
                    UseTime = second.TotalSeconds.ToString("0.0") + "s"
                    ' Fraction of the declared length received, e.g. 512000 of 1024000 gives 0.5,
                    ' shown as "50%".
                    Complete = ((p.BytesRead / p.ContentLength).ToString("0%"))
                    ' The caller reads this array by position: state, total size, bytes read,
                    ' speed, elapsed time, percent.
                    Progess = New String() {"ReceivingData", size, ByteRead, Speed, UseTime, Complete}
                Case UpLoad_IHttpModule.UploadState.Complete
                    Progess = New String() {"completed"}
                ' Any state other than receiving or complete is reported to the caller as "error".
                Case Else
                    Progess = New String() {"error"}
            End Select
        End If
        Return Progess
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this page type so client script can call its Ajax methods, such as Getprogess.
        Ajax.Utility.RegisterTypeForAjax(GetType(HtmlEdit_UpLoadImg))
        UploadID = Request("UploadID")
        If (UploadID Is Nothing) Then
            ' Keeps the incoming Id and adds a fresh UploadID; passing True ends the response, so
            ' nothing else runs for this request.
            Me.Response.Redirect("~/HtmlEdit/UpLoadImg.aspx?Id=" + Request.QueryString.Get("Id") + "&UploadID=" + Guid.NewGuid.ToString, True)
        End If
    End Sub

    Protected Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' No file chosen, so nothing is saved and no script is written.
        If File1.PostedFile.FileName = "" Then
            Exit Sub
        End If
        Dim oImage As Image
        oImage = Bitmap.FromStream(File1.PostedFile.InputStream)
        Dim Img As New Ixreren.UserFace
        Dim ImgName, fullPath, picFaceUrl As String
        ' The tick count gives the file name, and ".jpg" is added whatever the posted format was.
        ImgName = System.DateTime.Now.Ticks.ToString + ".jpg"
        fullPath = System.IO.Path.Combine(Server.MapPath("~/FileTemp"), ImgName)
        picFaceUrl = "../FileTemp/" + ImgName
        '饜曼頭窖祘尨距贐oImage,俳倰oImage.Width/m,俳倰oImage.Height/m旌奀腴賤旰/min/max衄腴賤旰⤜繚
        Img.GetThumbImg(oImage, oImage.Width, oImage.Height, fullPath)
        ' Released only after GetThumbImg has used it.
        oImage.Dispose()
        ' This opens the script block and the next line closes it, so the two appends must stay in
        ' this order; try/catch keeps missing parent functions from raising script errors.
        Me.MesBox.InnerHtml += "<script>try{parent.GetdialogArguments().format(""InsertImage"", """ + picFaceUrl + """);}catch(e){}"
        Me.MesBox.InnerHtml += "try{parent.closeWin();}catch(e){}</script>"
    End Sub
End Class
