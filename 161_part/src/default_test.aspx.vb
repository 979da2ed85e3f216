' Writes one sample conversion of 124.6 hours into days, hours and minutes, where a day counts as
' 7.5 hours.
Partial Public Class ProcessMail_Default_Test
    Inherits System.Web.UI.Page

    Protected Sub form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles form1.Load
        Response.Write(ToTimeString(124.6, 7.5))
    End Sub


    Public Function ToTimeString(ByVal TimeHour As Double, ByVal DWHour As Double) As String
        ' Assigning to Integer rounds to whole minutes, so 124.6 becomes 7476 and 7.5 becomes 450.
        Dim dTotalMinutes As Integer = TimeHour * 60 '时量小时数
        Dim dDWMinutes As Integer = DWHour * 60 '时量单位是多少小时，如8小时
        Dim sTimeString As String = String.Empty

        '时量值不小于时量单位的时候计算日
        If dTotalMinutes >= dDWMinutes Then
            sTimeString &= dTotalMinutes \ dDWMinutes & "日"
        End If

        '获取除去日的小时数，并计算小时
        Dim dHoure As Integer = dTotalMinutes Mod dDWMinutes
        ' The days are taken out first: 7476 Mod 450 leaves 276 minutes, which gives 4 hours.
        If dHoure >= 60 Then
            sTimeString &= dHoure \ 60 & "小时"
        End If

        Dim dMinute = dHoure Mod 60
        ' 276 Mod 60 leaves 36, giving "16日4小时36分钟". A total of zero minutes returns an empty
        ' string.
        If dMinute > 0 Then
            sTimeString += dMinute & "分钟"
        End If
        Return sTimeString
    End Function
End Class
