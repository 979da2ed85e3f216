' Saves an uploaded e-mail attachment to a temporary folder and hands its details back to the
' parent window through generated script. Page_Load makes sure every request carries an UploadID,
' redirecting with a new GUID when it is missing. Getprogess is exposed as an Ajax method; it
' looks up the upload module's progress entry for an ID and formats the figures with SizeToString.
' Button2_Click stores the file and emits the script that reports it.
Imports System.IO

Partial Public Class TWInfoManagement_EMailAtt
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents File1 As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents UpDateWin As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MesBox As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Read from the request in Page_Load; the redirect there guarantees a value on later loads.
    ''' </summary>
    Public UploadID As String

    '''<summary>
    '''取得在方法內強型別化的 Profile 物件。
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''取得在頁面內強型別化的 ApplicationInstance 屬性。
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Turns angle brackets into JavaScript unicode escapes, so a value placed inside an inline
    ''' script block cannot close the tag. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeScriptTags(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("<", "\u003c").Replace(">", "\u003e")
    End Function

    ''' <summary>
    ''' Picks a unit by thresholds. 500 gives "500 Byte", 1536 gives "1.50 KB", and 3145728 gives
    ''' "3.00 MB".
    ''' </summary>
    Public Function SizeToString(ByVal Size As Double) As String
        If Size < 1024 Then
            Return Size.ToString() + " Byte"
        ElseIf Size < 1024 * 1024 Then
            Size = Size / 1024
            Return Size.ToString("0.00") + " KB"
        Else
            Size = Size / (1024 * 1024)
            Return Size.ToString("0.00") + " MB"
        End If
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Getprogess(ByVal upid As String) As String()
        Dim reVal As String()
        reVal = New String() {"Ready"}
        Dim lenth As String
        Dim sizerecevid As String
        Dim time As TimeSpan
        Dim move As String
        Dim progress As String
        Dim p As UpLoad_IHttpModule.Progress
        ' No entry for the ID leaves the "Ready" result.
        p = UpLoad_IHttpModule.HttpUploadModule.GetProgress(upid, HttpContext.Current.Application)
        If p Is Nothing Then
            Return reVal
        End If
        If p.State = UpLoad_IHttpModule.UploadState.ReceivingData Then
            lenth = SizeToString(p.ContentLength)
            sizerecevid = SizeToString(p.BytesRead)

            time = Now - p.Start
            ' For example, 2097152 bytes read over 4 seconds gives 524288 per second, which is
            ' "512.00 KB/s".
            move = SizeToString(p.BytesRead / time.TotalSeconds) + "/s"
            ' The "0%" format multiplies by 100, so 0.256 becomes "26%".
            progress = (p.BytesRead / p.ContentLength).ToString("0%")
            reVal = New String() {"ReceivingData", lenth, sizerecevid, move, time.TotalSeconds.ToString("0.0") + "s", progress}
        ElseIf p.State = UpLoad_IHttpModule.UploadState.Complete Then
            reVal = New String() {"completed"}
        Else
            reVal = New String() {"error"}
        End If
        Return reVal
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(TWInfoManagement_EMailAtt))
        UploadID = Request("UploadID")

        If UploadID Is Nothing Then
            ' Keeps the Id query value and ends the response at once.
            Response.Redirect("~/TWInfoManagement/EMailAtt.aspx?Id=" + Request.QueryString("Id") + "&UploadID=" + Guid.NewGuid.ToString(), True)
        End If


    End Sub

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' No file was chosen, so nothing is saved or reported.
        If File1.PostedFile.FileName = "" Then
            Return
        End If
        Dim FileName As String = IO.Path.GetFileName(File1.PostedFile.FileName)
        ' The tick count serves both as the stored file name and as the identifier passed to the
        ' parent. GetFileName strips any client-side folder.
        Dim tmpName As String = DateTime.Now.Ticks.ToString

        Dim path As String = IO.Path.Combine(Server.MapPath("~/FileTemp"), tmpName)
        File1.PostedFile.SaveAs(path)
        Dim attValue As New GARRAVEX.DbFun.ArrayValue("")
        attValue.Add("FileName", FileName)
        attValue.Add("Path", path)
        ' Backslashes are doubled first, so the escapes added afterwards are not doubled again.
        ' This makes the name safe inside a single-quoted script string.
        Dim jsFileName As String = EscapeScriptTags(FileName.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n"))
        ' Each parent call sits in try/catch, so a missing parent function raises no script error.
        MesBox.InnerHtml += "<script>try{parent.GetdialogArguments().AddAtt('" + tmpName + "','" + jsFileName + "','" + EscapeScriptTags(attValue.WiteTo) + "');}catch(e){}"
        MesBox.InnerHtml += "try{parent.closeWin();}catch(e){}</script>"

    End Sub

End Class
