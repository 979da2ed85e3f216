Imports Ajax
Imports System.Web

Public Class AjaxProgress
    Public Function SizeToString(ByVal Size As Double) As String
        ' Sizes under 1024 are printed as the raw number with no rounding, under 1024*1024 as KB
        ' and otherwise as MB, both with two decimals; for example 1536 gives "1.50 KB".
        If Size < 1024 Then
            Return Size.ToString + " Byte"
        ElseIf Size < (1024 * 1024) Then
            Size = Size / 1024.0
            Return Size.ToString("0.00") + " KB"
        Else
            Size = Size / (1024.0 * 1024.0)
            Return Size.ToString("0.00") + " MB"
        End If
    End Function
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> _
    Public Function Getprogess(ByVal upid As String) As String()
        ' The returned array is "Ready" when no progress entry exists for upid, six items while
        ' data is being received (state, total size, bytes read, rate, elapsed seconds, percent),
        ' and otherwise "completed" or "error".
        Dim p2 As UpLoad_IHttpModule.Progress = UpLoad_IHttpModule.HttpUploadModule.GetProgress(upid, HttpContext.Current.Application)
        Dim ps, pz, pd, px As String
        Dim ts As TimeSpan
        Dim s As String() = New String() {"Ready"}
        If Not p2 Is Nothing Then
            If p2.State = UpLoad_IHttpModule.UploadState.ReceivingData Then
                pz = SizeToString(p2.ContentLength)
                pd = SizeToString(p2.BytesRead)
                ts = Now - p2.Start
                ' The rate is bytes read divided by elapsed seconds; for example 2097152 bytes
                ' after 4 s gives "512.00 KB/s".
                px = SizeToString(p2.BytesRead / ts.TotalSeconds) + "/s"
                ' The "0%" format multiplies by 100, so a ratio of 0.5 prints as "50%".
                ps = (p2.BytesRead / p2.ContentLength).ToString("0%")

                s = New String() {"ReceivingData", pz, pd, px, ts.TotalSeconds.ToString("0.0") + "s", ps}
            ElseIf p2.State = UpLoad_IHttpModule.UploadState.Complete Then
                s = New String() {"completed"}
            Else
                s = New String() {"error"}
            End If
        End If
        Return s
    End Function
End Class
