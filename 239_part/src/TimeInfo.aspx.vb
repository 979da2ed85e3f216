Imports System.Web.UI.HtmlControls
Imports GARRAVEX.KQSystem
Imports ZaltaTro.ClTo_S.Cls_SL_KQWorkTimeInfo
Imports ZaltaTro.ClTo_S.Cls_SL_KQWorkTInfo

Partial Public Class QKSystem_TimeInfo
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Adds or edits one work-time record and then returns to LeaveInfo.aspx. On first load, Add
    ''' puts the query-string Date into the form. Edit instead loads the record by Id and ticks one
    ''' checkbox row, with its start and end times, for each stored part. On save, the checked rows
    ''' become numbered StartTime/EndTime pairs, set by reflection. The record is then added or
    ''' updated according to Type. Both buttons redirect, passing XUID and Date back.
    ''' </summary>
    Protected Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString.Item("XUID") & "&Date=" & Request.QueryString.Item("Date") & "&Type=TimeInfo")
    End Sub

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim WT_Info As WorkTimeInfo = New WorkTimeInfo
        With WT_Info.Cls_SL_KQWorkTimeInfo
            .WName = WName.Value
            ' GetInt turns blank or non-numeric text into 0.
            .StartY = GetInt(StartY.Text)
            .EndY = GetInt(EndY.Text)
            .WorkDate = WorkDate.Value
            ' Part starts at 0 and counts checked rows; it also supplies the property-name suffix
            ' used below.
            .Part = 0
            .UID = Request.QueryString.Item("XUID")
        End With

        Dim j1 As Short
        Dim j2 As Short
        j1 = 1
        j2 = 1

        ' Scans rows XC11 to XC14; j1 stays 1 throughout.
        While j2 <= 4
            Dim CB_X1 As HtmlInputCheckBox = Page.FindControl("XC" & j1 & j2)
            If CB_X1.Checked = True Then
                ' Incrementing first makes checked rows fill StartTime1, StartTime2 and so on with
                ' no gaps. For example, if only XC12 and XC14 are checked, Part ends at 2: XC12's
                ' times go to pair 1 and XC14's to pair 2.
                WT_Info.Cls_SL_KQWorkTimeInfo.Part += 1
                Dim t_x1 As HtmlInputText = Page.FindControl("XT" & j1 & j2 & "a")
                ' The date and the time text are joined and implicitly converted to a DateTime; a
                ' date plus "08:30" gives that day at 08:30.
                Dim day1 As DateTime = WorkDate.Value & " " & t_x1.Value
                Dim p_s As System.Reflection.PropertyInfo = WT_Info.Cls_SL_KQWorkTimeInfo.GetType().GetProperty("StartTime" & WT_Info.Cls_SL_KQWorkTimeInfo.Part)
                p_s.SetValue(WT_Info.Cls_SL_KQWorkTimeInfo, day1, Nothing)

                Dim t_x2 As HtmlInputText = Page.FindControl("XT" & j1 & j2 & "b")
                Dim day2 As DateTime = WorkDate.Value & " " & t_x2.Value
                Dim p_e As System.Reflection.PropertyInfo = WT_Info.Cls_SL_KQWorkTimeInfo.GetType().GetProperty("EndTime" & WT_Info.Cls_SL_KQWorkTimeInfo.Part)
                p_e.SetValue(WT_Info.Cls_SL_KQWorkTimeInfo, day2, Nothing)
            End If
            j2 += 1
        End While


        ' Any other Type value saves nothing but still redirects.
        Select Case Request.QueryString("Type")
            Case "Add"
                WT_Info.WorkTimeInfoAdd()
            Case "Edit"
                WT_Info.WorkTimeInfoUpDate(Request.QueryString("Id"))
        End Select
        Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString.Item("XUID") & "&Date=" & Request.QueryString.Item("Date") & "&Type=TimeInfo")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skipping on postback keeps the user's edits from being overwritten before Button1 reads
        ' them.
        If Page.IsPostBack = True Then
            Exit Sub
        End If
        Select Case Request.QueryString("Type")
            Case "Add"
                WorkDate.Value = Request.QueryString("Date")
            Case "Edit"
                Dim WorkTInfo As WorkTimeInfo = New WorkTimeInfo
                Dim WT_Date As DataTable = WorkTInfo.WorkTimeInfoGetForId(Request.QueryString("Id"))

                ' A missing or empty result leaves the form blank.
                If WT_Date Is Nothing Then
                    Exit Sub
                End If
                If WT_Date.Rows.Count = 0 Then
                    Exit Sub
                End If


                WName.Value = WT_Date.Rows(0)("WName").ToString()
                WorkDate.Value = CDate(WT_Date.Rows(0)("WorkDate")).ToShortDateString()
                StartY.Text = WT_Date.Rows(0)("StartY").ToString()
                EndY.Text = WT_Date.Rows(0)("EndY").ToString()


                Dim j1 As Short
                Dim j2 As Short

                j1 = 1

                ' Rows 1 to Part are ticked, matching the gap-free numbering used on save, so the
                ' originally checked row positions are not restored.
                For j2 = 1 To CInt(WT_Date.Rows(0)("Part"))
                    Dim CB_X1 As HtmlInputCheckBox = Page.FindControl("XC" & j1 & j2)
                    CB_X1.Checked = True

                    Dim t_x1 As HtmlInputText = Page.FindControl("XT" & j1 & j2 & "a")
                    Dim day1 As DateTime = CDate(WT_Date.Rows(0)("StartTime" & j2))
                    t_x1.Value = day1.ToShortTimeString
                    Dim t_x2 As HtmlInputText = Page.FindControl("XT" & j1 & j2 & "b")
                    Dim day2 As DateTime = CDate(WT_Date.Rows(0)("EndTime" & j2))
                    t_x2.Value = day2.ToShortTimeString
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Blank text returns 0 at once; any other value that fails conversion is caught and also gives
    ''' 0, so "12" gives 12 and "abc" gives 0.
    ''' </summary>
    Public Function GetInt(ByVal obj As Object) As Integer
        If obj.ToString().Trim() = "" Then
            Return 0
        End If
        Try
            Return CType(obj, Integer)
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class
