Imports System.Data.SqlClient
Imports ZaltaTro
Imports GARRAVEX
Imports System.Web.UI

''' <summary>
''' Web form for adding or editing one leave record, chosen by the Type query value ("Add" or
''' "Edit") and tied to the employee given by XUID.
''' </summary>
Public Class QKSystem_LeaveInfo_add
    Inherits System.Web.UI.Page

    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim hourValue As Single
        ' An hours value that does not parse as a Single ends the handler without saving or
        ' redirecting, so the form stays on screen.
        If Not Single.TryParse(Hour1.Value, hourValue) Then Return
        Dim type As String
        type = Request.QueryString("Type")
        If type = "Add" Then
            Dim LeaveInfoAdd As New GARRAVEX.KQSystem.LeaveInfo
            LeaveInfoAdd.DbLeaveInfo.WName = WName.Value
            LeaveInfoAdd.DbLeaveInfo.Category = Select1.Value
            ' Each stored time is built by joining the date field and the time field with a single
            ' space, the same split that Page_Load produces when editing.
            LeaveInfoAdd.DbLeaveInfo.EndTime = EndDate.Value & " " & EndTime.Value
            LeaveInfoAdd.DbLeaveInfo.WHour = hourValue
            LeaveInfoAdd.DbLeaveInfo.StartTime = StartDate.Value & " " & StartTime.Value
            LeaveInfoAdd.DbLeaveInfo.UID = Request.QueryString("XUID")
            LeaveInfoAdd.DbLeaveInfo.Category = Select1.Value

            ' The combined start and end strings are also passed directly, alongside the values
            ' already set on DbLeaveInfo.
            LeaveInfoAdd.LeaveInfoAdd(StartDate.Value & " " & StartTime.Value, EndDate.Value & " " & EndTime.Value)
        ElseIf type = "Edit" Then


            Dim LeaveInfoEdit As New GARRAVEX.KQSystem.LeaveInfo
            LeaveInfoEdit.DbLeaveInfo.ID = Request.QueryString("Id")
            LeaveInfoEdit.DbLeaveInfo.WName = WName.Value
            LeaveInfoEdit.DbLeaveInfo.Category = Select1.Value
            LeaveInfoEdit.DbLeaveInfo.EndTime = EndDate.Value & " " & EndTime.Value
            LeaveInfoEdit.DbLeaveInfo.WHour = hourValue
            LeaveInfoEdit.DbLeaveInfo.StartTime = StartDate.Value & " " & StartTime.Value
            LeaveInfoEdit.DbLeaveInfo.UID = Request.QueryString("XUID")
            LeaveInfoEdit.DbLeaveInfo.Category = Select1.Value

            ' The record to update is identified by the Id query value, the same one Page_Load
            ' used to load it.
            LeaveInfoEdit.LeaveInfoUpDate(Request.QueryString("Id"))
        End If
        ' This redirect runs for any Type, including values that are neither Add nor Edit, and
        ' keeps the XUID and Date query values.
        Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "&Type=Leave")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Controls are filled only on the first request; a postback keeps what the user typed,
        ' which Button1 then reads.
        If Page.IsPostBack = True Then

        Else


            Dim UserFun As New GARRAVEX.UserConn.UserFunction
            ' An XUID of "0" shows a fixed all-employees label instead of a looked-up name.
            If Request.QueryString("XUID") <> "0" Then
                UserName.Value = UserFun.CTo_CName(Request.QueryString("XUID"))
            Else
                UserName.Value = "全体员工"
            End If
            Dim conn As SqlConnection = UserFun.GetSqlDBconn
            Dim GetJia As New ZaltaTro.ClTo_S.Cls_SL_KQGetJia
            GetJia.Category = 200
            Dim dt As DataTable = GetJia.SL_KQGetJia(conn)
            ' The connection is closed right after the leave-type table is fetched.
            conn.Close()
            Select1.Items.Clear()
            Select1.DataSource = dt
            Select1.DataTextField = "JiaName"
            ' The list shows JiaName but posts the Jia value, so the Category saved and the
            ' Category selected on edit are both Jia values.
            Select1.DataValueField = "Jia"
            Select1.DataBind()
            Dim type As String
            type = Request.QueryString("Type")
            If type = "Add" Then
                ' A new record starts and ends on the Date passed in the query string.
                StartDate.Value = Request.QueryString("Date")
                EndDate.Value = Request.QueryString("Date")
                StartDate2.Disabled = True
                StartTime2.Disabled = True
                EndDate2.Disabled = True
                EndTime2.Disabled = True
                Hour2.Disabled = True
                Select1.Disabled = False
            ElseIf type = "Edit" Then
                Dim LeaveInfoEdit As New GARRAVEX.KQSystem.LeaveInfo
                ' Rows(0) assumes the Id matches a row; an empty table raises an exception when
                ' its items are read.
                Dim dtedit As DataTable = LeaveInfoEdit.LeaveInfoGetForId(Request.QueryString("Id"))

                WName.Value = dtedit.Rows(0).Item("Wname").ToString
                ' ToShortDateString and ToShortTimeString format with the current culture,
                ' splitting the stored value into the separate date and time fields.
                StartDate.Value = CDate(dtedit.Rows(0).Item("StartTime")).ToShortDateString
                StartTime.Value = CDate(dtedit.Rows(0).Item("StartTime")).ToShortTimeString
                EndDate.Value = CDate(dtedit.Rows(0).Item("EndTime")).ToShortDateString
                EndTime.Value = CDate(dtedit.Rows(0).Item("EndTime")).ToShortTimeString

                ' The second set of fields receives the same stored values as the editable set.
                StartDate2.Value = CDate(dtedit.Rows(0).Item("StartTime")).ToShortDateString
                StartTime2.Value = CDate(dtedit.Rows(0).Item("StartTime")).ToShortTimeString
                EndDate2.Value = CDate(dtedit.Rows(0).Item("EndTime")).ToShortDateString
                EndTime2.Value = CDate(dtedit.Rows(0).Item("EndTime")).ToShortTimeString

                Hour1.Value = dtedit.Rows(0).Item("wHour").ToString
                Hour2.Value = dtedit.Rows(0).Item("wHour").ToString
                Select1.Value = dtedit.Rows(0).Item("Category").ToString

                StartDate.Disabled = False
                StartTime.Disabled = False
                EndDate.Disabled = False
                EndTime.Disabled = False
                Hour1.Disabled = False


                Select1.Disabled = False
            End If
        End If
    End Sub

    Protected Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        ' Leaves without saving and returns to the same list view that Button1 redirects to.
        Response.Redirect("LeaveInfo.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "&Type=Leave")
    End Sub
End Class
