Imports GARRAVEX.KQSystem
Imports ZaltaTro.ClTo_S
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class QKSystem_TimeInfo_Add
    Inherits System.Web.UI.Page

    Protected Sub Button1_ServerClick(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles Button1.ServerClick
        If Me.DataGrid1.Items.Count = 0 Then
            Call ReSetDateGrid()
        Else
            Call EditAndAdd()
            Response.Redirect("TimeInfo_Info.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "")
        End If
    End Sub
    Public Sub EditAndAdd()
        Dim PlanNo As Integer
        Dim WorkTimeInfo As New GARRAVEX.KQSystem.WorkTimeInfo
        Select Case Request.QueryString("Type")
            Case "Add"
                PlanNo = 0
            Case "Edit"
                PlanNo = CInt(Request.QueryString("Id"))
                WorkTimeInfo.WorkTimeInfoDeleteForPlanNO(PlanNo)
        End Select
        Dim ICount As Integer
        For Each ItemX As DataGridItem In Me.DataGrid1.Items
            If (ItemX.ItemType = ListItemType.Item Or ItemX.ItemType = ListItemType.AlternatingItem) And ItemX.ItemType <> ListItemType.EditItem Then

                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.IsCheck = CShort(Me.Select2.Value)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.KQType = CShort(Me.Select1.Value)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.WName = Me.WName.Value
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.StartY = CShort(Me.StartY.Text)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.EndY = CShort(Me.StartY.Text)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.PlanNo = PlanNo
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.Part = 0
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.UID = CInt(Request.QueryString("XUID"))
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.WorkDate = CDate(ItemX.Cells(0).Text)
                Dim oHour As System.Web.UI.HtmlControls.HtmlInputText
                Dim vHour As System.Web.UI.HtmlControls.HtmlInputText
                Dim planHour As System.Web.UI.HtmlControls.HtmlInputText
                Dim Check As HtmlInputCheckBox
                planHour = CType(ItemX.FindControl("planHour"), HtmlInputText)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.PlanHour = CSng(planHour.Value)
                oHour = CType(ItemX.FindControl("OHour"), HtmlInputText)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.OHour = CSng(oHour.Value)
                vHour = CType(ItemX.FindControl("VHour"), HtmlInputText)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.VHour = CSng(vHour.Value)
                WorkTimeInfo.Cls_SL_KQWorkTimeInfo.Whour = WorkTimeInfo.Cls_SL_KQWorkTimeInfo.PlanHour + _
                                                                        WorkTimeInfo.Cls_SL_KQWorkTimeInfo.OHour - WorkTimeInfo.Cls_SL_KQWorkTimeInfo.VHour
                For ICount = 1 To 4
                    Check = CType(ItemX.FindControl("XC1" & ICount), HtmlInputCheckBox)
                    If Check.Checked Then
                        WorkTimeInfo.Cls_SL_KQWorkTimeInfo.Part += 1
                        Dim ToDate1 As System.Web.UI.HtmlControls.HtmlInputText
                        Dim Todate2 As System.Web.UI.HtmlControls.HtmlInputText
                        Dim SD As Date
                        Dim ED As Date
                        ToDate1 = CType(ItemX.FindControl("XT1" & ICount & "a"), HtmlInputText)
                        Todate2 = CType(ItemX.FindControl("XT1" & ICount & "b"), HtmlInputText)
                        SD = CDate(ItemX.Cells(0).Text & " " & ToDate1.Value)
                        ED = CDate(ItemX.Cells(0).Text & " " & Todate2.Value)
                        Dim Put As System.Reflection.PropertyInfo = WorkTimeInfo.Cls_SL_KQWorkTimeInfo.GetType().GetProperty("StartTime" & WorkTimeInfo.Cls_SL_KQWorkTimeInfo.Part)
                        Put.SetValue(WorkTimeInfo.Cls_SL_KQWorkTimeInfo, SD, Nothing)
                        Dim Put2 As System.Reflection.PropertyInfo = WorkTimeInfo.Cls_SL_KQWorkTimeInfo.GetType().GetProperty("EndTime" & WorkTimeInfo.Cls_SL_KQWorkTimeInfo.Part)
                        Put2.SetValue(WorkTimeInfo.Cls_SL_KQWorkTimeInfo, ED, Nothing)
                    End If
                Next ICount
                Dim dt As DataTable = WorkTimeInfo.WorkTimeInfoAdd()
                If PlanNo = 0 Then
                    PlanNo = CInt(dt.Rows(0)("PlanNo"))
                End If
            End If
        Next
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Page.IsPostBack Then

        Else
            Call PageLoad()
        End If
    End Sub

    Protected Sub Button2_ServerClick(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles Button2.ServerClick
        Response.Redirect("TimeInfo_Info.aspx?XUID=" & Request.QueryString("XUID") & "&Date=" & Request.QueryString("Date") & "")
    End Sub

    Public Sub ReSetDateGrid()
        Dim dt As DataTable = BindUserDt()

        Dim EnDate As Date = CDate(Me.EndDate.Value)
        Dim SDate As Date = CDate(Me.StartDate.Value)
        Dim xDay As Int16 = (EnDate - SDate).Days
        Dim xSDate As Date = CDate(SDate.ToShortDateString)
        For iDay As Int16 = 0 To xDay
            Dim DateX As Date
            DateX = xSDate.AddDays(iDay)
            Dim dr As DataRow = dt.NewRow()
            Dim ds As New GARRAVEX.KQSystem.DataInfo
            Dim dtX As DataTable = ds.DataInfoGetType(CInt(Request.QueryString("XUID")), DateX)
            Dim booX As Boolean = False
            If Not (dtX Is Nothing) Then
                If dtX.Rows.Count > 0 Then
                    booX = True
                End If
            End If
            If booX Then
                dr("WorkDate") = CDate(dtX.Rows(0)("WorkDate")).ToShortDateString
                dr("StartTime1") = GetRowDateTime(dtX.Rows(0)("StartTime1"))
                dr("EndTime1") = GetRowDateTime(dtX.Rows(0)("EndTime1"))

                dr("StartTime2") = GetRowDateTime(dtX.Rows(0)("StartTime2"))
                dr("EndTime2") = GetRowDateTime(dtX.Rows(0)("EndTime2"))

                dr("StartTime3") = GetRowDateTime(dtX.Rows(0)("StartTime3"))
                dr("EndTime3") = GetRowDateTime(dtX.Rows(0)("EndTime3"))

                dr("StartTime4") = GetRowDateTime(dtX.Rows(0)("StartTime4"))
                dr("EndTime4") = GetRowDateTime(dtX.Rows(0)("EndTime4"))
                dr("Part") = CInt(dtX.Rows(0)("Part"))
                dr("PlanHour") = GetDbSingel(dtX.Rows(0)("PlanHour"))
                dr("OHour") = GetDbSingel(dtX.Rows(0)("OHour"))
                dr("VHour") = GetDbSingel(dtX.Rows(0)("VHour"))
            Else
                dr("WorkDate") = DateX.ToShortDateString
                dr("Part") = 0
                dr("PlanHour") = 0
                dr("OHour") = 0
                dr("VHour") = 0
            End If
            dt.Rows.Add(dr)

        Next
        Me.DataGrid1.DataSource = dt
        Me.DataGrid1.DataBind()

    End Sub
    Public Function GetDbSingel(ByVal DbData As Object) As Single
        If IsDBNull(DbData) Then
            GetDbSingel = 0
            Exit Function
        End If
        Try
            GetDbSingel = Convert.ToSingle(DbData)
        Catch ex As Exception

            GetDbSingel = 0
        End Try
    End Function

    Public Function GetRowDateTime(ByVal Row As Object) As Date
        If Row Is Nothing Then
            Return CDate("1900-1-1")
        Else

            If IsDBNull(Row) Then
                Return CDate("1900-1-1")
            Else
                If Row.ToString = "" Then
                    Return CDate("1900-1-1")
                End If
            End If
            Try
                Return CDate(Row.ToString)
            Catch ex As Exception
                Return CDate("1900-1-1")
            End Try

        End If
    End Function

    Public Sub PageLoad()
        Call BingUserMeg()
        Call BingJiaSelect()
        Select Case Request.QueryString("Type")
            Case "Add"
                Me.StartDate.Value = Request.QueryString("Date")
                Me.EndDate.Value = Request.QueryString("Date")
            Case "Edit"
                Call EditPageLoad()
        End Select
    End Sub

    Public Sub EditPageLoad()
        Dim dt As DataTable = GetaPlanOfTimeInfo(CInt(Request.QueryString("Id")))
        Me.WName.Value = dt.Rows(0)("Wname").ToString
        Me.StartDate.Value = CDate(dt.Rows(0)("WorkDate")).ToShortDateString
        Me.EndDate.Value = CDate(dt.Rows(dt.Rows.Count - 1)("WorkDate")).ToShortDateString
        Me.Select1.Value = dt.Rows(0)("KQType").ToString
        Me.Select2.Value = dt.Rows(0)("IsCheck").ToString
        Me.StartY.Text = dt.Rows(0)("StartY").ToString
        Dim dt1 As DataTable = BindUserDt()
        For Each dr1 As DataRow In dt.Rows
            Dim dr As DataRow = dt1.NewRow()

            dr("WorkDate") = GetRowDateTime(dr1("WorkDate")).ToShortDateString
            dr("StartTime1") = GetRowDateTime(dr1("StartTime1"))
            dr("EndTime1") = GetRowDateTime(dr1("EndTime1"))

            dr("StartTime2") = GetRowDateTime(dr1("StartTime2"))
            dr("EndTime2") = GetRowDateTime(dr1("EndTime2"))

            dr("StartTime3") = GetRowDateTime(dr1("StartTime3"))
            dr("EndTime3") = GetRowDateTime(dr1("EndTime3"))

            dr("StartTime4") = GetRowDateTime(dr1("StartTime4"))
            dr("EndTime4") = GetRowDateTime(dr1("EndTime4"))
            dr("Part") = CInt(dr1("Part"))
            dr("PlanHour") = Convert.ToSingle(dr1("PlanHour"))
            dr("OHour") = Convert.ToSingle(dr1("OHour"))
            dr("VHour") = Convert.ToSingle(dr1("VHour"))
            dt1.Rows.Add(dr)
        Next
        Me.DataGrid1.DataSource = dt1
        Me.DataGrid1.DataBind()
    End Sub

    Public Function GetaPlanOfTimeInfo(ByVal PlanId As Integer) As DataTable
        Dim WorkTimeInfo As New GARRAVEX.KQSystem.WorkTimeInfo
        Return WorkTimeInfo.WorkTimeInfoGetForPlanNo(PlanId)
    End Function

    Public Sub BingUserMeg()
        Dim UserMeg As New GARRAVEX.UserConn.UserFunction
        If Request.QueryString("XUID") <> "0" Then
            Me.UserMeg.Text = UserMeg.CTo_CName(CInt(Request.QueryString("XUID")))
        Else
            Me.UserMeg.Text = "全体员工"
        End If
    End Sub

    Public Sub BingJiaSelect()
        Dim UserMeg As New GARRAVEX.UserConn.UserFunction
        Dim JiaOt As ZaltaTro.ClTo_S.Cls_SL_KQGetJia
        Dim cnn As SqlClient.SqlConnection
        Dim dt As DataTable
        cnn = UserMeg.GetSqlDBconn
        JiaOt = New ZaltaTro.ClTo_S.Cls_SL_KQGetJia
        JiaOt.Category = 50
        dt = JiaOt.SL_KQGetJia(cnn)
        cnn.Close()
        Me.Select1.Items.Clear()
        Me.Select1.DataSource = dt


        Me.Select1.DataTextField = "JiaName"
        Me.Select1.DataValueField = "Jia"
        Me.Select1.DataBind()
    End Sub
    Public Function BindUserDt() As DataTable

        Dim dt As New DataTable("MyDataTable")

        Dim Worked As DataColumn = New DataColumn( _
            "WorkDate", _
            System.Type.GetType("System.String"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(Worked)

        Dim StartTime1 As DataColumn = New DataColumn( _
    "StartTime1", _
    System.Type.GetType("System.DateTime"), _
    "", _
    MappingType.Element)
        dt.Columns.Add(StartTime1)

        Dim EndTime1 As DataColumn = New DataColumn( _
            "EndTime1", _
            System.Type.GetType("System.DateTime"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(EndTime1)
        Dim StartTime2 As DataColumn = New DataColumn( _
            "StartTime2", _
            System.Type.GetType("System.DateTime"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(StartTime2)

        Dim EndTime2 As DataColumn = New DataColumn( _
            "EndTime2", _
            System.Type.GetType("System.DateTime"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(EndTime2)
        Dim StartTime3 As DataColumn = New DataColumn( _
            "StartTime3", _
            System.Type.GetType("System.DateTime"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(StartTime3)

        Dim EndTime3 As DataColumn = New DataColumn( _
            "EndTime3", _
            System.Type.GetType("System.DateTime"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(EndTime3)

        Dim StartTime4 As DataColumn = New DataColumn( _
            "StartTime4", _
            System.Type.GetType("System.DateTime"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(StartTime4)

        Dim EndTime4 As DataColumn = New DataColumn( _
            "EndTime4", _
            System.Type.GetType("System.DateTime"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(EndTime4)
        Dim Planhour As DataColumn = New DataColumn( _
           "Planhour", _
          System.Type.GetType("System.Single"), _
          "", _
          MappingType.Element)
        dt.Columns.Add(Planhour)

        Dim Vhour As DataColumn = New DataColumn( _
           "Vhour", _
          System.Type.GetType("System.Single"), _
          "", _
          MappingType.Element)
        dt.Columns.Add(Vhour)

        Dim Ohour As DataColumn = New DataColumn( _
           "Ohour", _
          System.Type.GetType("System.Single"), _
          "", _
          MappingType.Element)
        dt.Columns.Add(Ohour)

        Dim Part As DataColumn = New DataColumn( _
            "Part", _
            System.Type.GetType("System.Int32"), _
            "", _
            MappingType.Element)
        dt.Columns.Add(Part)
        Return dt
    End Function

    Protected Sub Button3_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.ServerClick
        Call ReSetDateGrid()
    End Sub


    Protected Sub DataGrid1_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) And e.Item.ItemType <> ListItemType.EditItem Then
            Dim Check As HtmlInputCheckBox
            Dim FromDate As System.Web.UI.HtmlControls.HtmlInputText
            Dim ToDate As System.Web.UI.HtmlControls.HtmlInputText
            Dim oHour As System.Web.UI.HtmlControls.HtmlInputText
            Dim vHour As System.Web.UI.HtmlControls.HtmlInputText
            Dim planHour As System.Web.UI.HtmlControls.HtmlInputText
            vHour = CType(e.Item.FindControl("VHour"), HtmlInputText)
            vHour.Value = CStr(e.Item.DataItem("VHour"))
            oHour = CType(e.Item.FindControl("OHour"), HtmlInputText)
            oHour.Value = CStr(e.Item.DataItem("OHour"))
            planHour = CType(e.Item.FindControl("planHour"), HtmlInputText)
            planHour.Value = CStr(e.Item.DataItem("planHour"))
            For I As Integer = 1 To e.Item.DataItem("Part")
                Check = CType(e.Item.FindControl("XC1" & I), HtmlInputCheckBox)
                Check.Checked = True
                FromDate = CType(e.Item.FindControl("XT1" & I & "a"), HtmlInputText)
                FromDate.Value = CDate(e.Item.DataItem("StartTime" & I)).ToShortTimeString
                ToDate = CType(e.Item.FindControl("XT1" & I & "b"), HtmlInputText)
                ToDate.Value = CDate(e.Item.DataItem("EndTime" & I)).ToShortTimeString
            Next
        End If
    End Sub
End Class
