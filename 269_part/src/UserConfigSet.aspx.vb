Imports System.Web
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports ZaltaTro.ClTo_U.cls_UpdateQuatatix_Sys
Imports _mireMexSMS

Partial Class MisFrame_UserConfigSet
    Inherits System.Web.UI.Page
    Public clPub As New ClsPub
    Public dbcon As SqlClient.SqlConnection
    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim userConfig As New GARRAVEXLibrary.UserConfig
        userConfig.CategoryManager = CBool(Request("Manager"))
        If CategoryManagerWidth.Value <> "" Then
            userConfig.CategoryManagerWidth = CInt(CategoryManagerWidth.Value)
        End If

        userConfig.CategoryPic = CBool(Request("Pic"))
        ClsPub.DolikeTag = System.Convert.ToBoolean(RadioButtonList4.SelectedValue)
        userConfig.DolikeTag = System.Convert.ToBoolean(RadioButtonList4.SelectedValue)
        userConfig.OpenFile = CBool(Request("Open"))
        userConfig.Line = System.Convert.ToBoolean(Request("Line"))
        userConfig.MisBar = System.Convert.ToBoolean(Request("MisBar"))
        If FileMax.Value <> "" Then
            userConfig.FileMax = CInt(FileMax.Value)
        End If
        If FileMix.Value <> "" Then
            userConfig.FileMix = CInt(FileMix.Value)
        End If


        Dim sUps As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
        dbcon = clPub.cnQuatatix

        sUps.InfoName = "ArchiveTitle"
        sUps.InfoValue = RadioButtonList3.SelectedValue
        sUps.UpdateQuatatix_Sys(dbcon)
        sUps.InfoName = "SearchInterVal"
        sUps.InfoValue = SearchIntervalType.Value + "-" + SearchIntervalValue.Value
        sUps.UpdateQuatatix_Sys(dbcon)
        If Not dbcon Is Nothing Then dbcon.Close()
        Response.Write("<script>")
        Response.Write("try{")
        Response.Write("window.dialogArguments.parent.htop.flexl('" & Request("Manager") & "');")
        Response.Write("window.dialogArguments.parent.htop.flexr('" & Request("Pic") & "');")
        If Request("Open").CompareTo(userConfig.OpenFile.ToString) <> 0 _
            Or CInt(FileMax.Value).CompareTo(userConfig.FileMax) <> 0 _
            Or CInt(FileMix.Value).CompareTo(userConfig.FileMix) <> 0 Then
            Response.Write("window.dialogArguments.parent.right.location.reload();")
        End If
        Response.Write("}catch(E){}")
        Response.Write("window.close();")
        Response.Write("</script>")
    End Sub
    Sub ClientPageClear()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub KillProcess(ByVal processName As String)

        Try

            Dim myProcesses() As Process = Process.GetProcessesByName(processName)

            Dim myProcess As Process
            For Each myProcess In myProcesses
                If Not myProcess.CloseMainWindow() = True Then
                    myProcess.Kill()
                End If
            Next

        Catch ex As Exception
            Response.Write(ex.Message.ToString)
        End Try

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Dim doc = New XmlDocument()
        Dim element As XmlElement
        Try

            '加载Xml文档
            doc.Load(Server.MapPath("web.config"))
            '取得应用程序设置节点
            Dim nodes As XmlNodeList = doc.SelectSingleNode("configuration/appSettings").ChildNodes
            '循环设置每个节点字段
            For Each node As XmlNode In nodes
                element = CType(node, XmlElement)
                If element.GetAttribute("key") = "RefreshAble" Then
                    If element.GetAttribute("value") = "0" Then
                        element.SetAttribute("value", "1")
                    Else
                        element.SetAttribute("value", "0")
                    End If
                End If
            Next

            doc.Save(Server.MapPath("web.config"))
        Catch
        End Try

    End Sub

    Protected Sub LinkButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        Dim sUps As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
        dbcon = clPub.cnQuatatix
        sUps.InfoName = "AutoSaveFileVer"
        sUps.InfoValue = RadioButtonList2.SelectedValue
        sUps.UpdateQuatatix_Sys(dbcon)
        If Not dbcon Is Nothing Then dbcon.Close()
    End Sub

    Protected Sub LinkButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton6.Click
        Dim sUps As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
        dbcon = clPub.cnQuatatix
        sUps.InfoName = "gLPETotal"
        sUps.InfoValue = RadioButtonList5.SelectedValue
        sUps.UpdateQuatatix_Sys(dbcon)
        If Not dbcon Is Nothing Then dbcon.Close()
    End Sub

    Sub sDbInfoS(ByVal InfoName As String, ByVal Value As String)
        '-写入SLOA_SYS表信息

        Dim userConn = New GARRAVEX.UserConn.UserConn
        Dim dbconTo As SqlClient.SqlConnection = userConn.GetSqlDBconn()
        Dim sUps As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
        sUps.InfoName = InfoName
        sUps.InfoValue = Value
        sUps.OperationUid = userConn.UserUID
        sUps.Password = userConn.UserPsw
        sUps.RightCode = 4096
        sUps.UpdateQuatatix_Sys(dbconTo)
        dbconTo.Close()

    End Sub

    Protected Sub LbFileInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbFileInfo.Click
        If CkFileInfo.Checked = True Then
            If sysFilePath.Text = "" Then
                Response.Write("<Script>alert('输入路径不能空!')</Script>")
            Else
                Dim newFolder As New IO.DirectoryInfo(sysFilePath.Text)
                Try
                    If sysFilePath.Text.IndexOf(":\") > -1 Then
                        newFolder.Create()
                        If newFolder.Exists Then
                            sDbInfoS("FileSysDir", newFolder.FullName)
                            sDbInfoS("FileSysSW", "ON")
                            sysFilePath.ReadOnly = False
                            sysFilePath.Style.Add("color", "")
                            sysFilePath.Text = newFolder.FullName
                            HttpContext.Current.Session.Item("m_sDfSW") = "ON"
                        Else
                            Response.Write("<Script>alert('服务器上不能创建该目录,请确定是否输入正确!')</Script>")
                        End If
                    Else
                        Response.Write("<Script>alert('服务器上不能创建该目录,请确定是否输入正确!')</Script>")
                    End If
                Catch ex As Exception
                    Response.Write("<Script>alert('服务器上目录不存在或创建失败!')</Script>")
                End Try
            End If
        Else
            sDbInfoS("FileSysSW", "OFF")
            sysFilePath.ReadOnly = True
            sysFilePath.Style.Add("color", "silver")
            HttpContext.Current.Session.Item("m_sDfSW") = "OFF"
        End If
    End Sub

    Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            ClientPageClear()
            LinkButton1.Attributes.Add("onclick", "javascript: return confirm('你确定要更新启动3hmisWeb吗？');")

            Dim userConfig As New GARRAVEXLibrary.UserConfig
            Dim IsSysAdmin = New ZaltaTro.ClTo_I.Cls_IsSysAdmin
            '系统设置界面
            If Not userConfig.CategoryManager Then
                CategoryManagerON.Checked = False
                CategoryManagerOFF.Checked = True
            End If
            If Not userConfig.CategoryPic Then
                CategoryPicON.Checked = False
                CategoryPicOFF.Checked = True
            End If
            If Not userConfig.OpenFile Then
                ClickOpenFile.Checked = False
                Openproperty.Checked = True
            Else
                ClickOpenFile.Checked = True
                Openproperty.Checked = False
            End If
            If userConfig.Line Then
                newline.Checked = True
            Else
                oldline.Checked = True
            End If
            If userConfig.GetValue("MisBar", False) Then
                ShowBar.Checked = True
            Else
                NoShowBar.Checked = True
            End If

            CategoryManagerWidth.Value = userConfig.CategoryManagerWidth
            FileMax.Value = userConfig.FileMax
            FileMix.Value = userConfig.FileMix
            div0.Attributes.Item("class") = "show"
            td0.Attributes.Item("class") = "selected"
            '--归档排序
            dbcon = clPub.cnQuatatix

            Dim sSortV As String

            sSortV = ClsPub.getSysP(dbcon, "ArchiveTitle")
            If sSortV = "No" Then
                RadioButtonList3.SelectedIndex = 0
            ElseIf sSortV = "Sub" Then
                RadioButtonList3.SelectedIndex = 1
            Else
                RadioButtonList3.SelectedIndex = 0
            End If

            Dim sLike = ClsPub.DolikeTag
            If sLike Then
                RadioButtonList4.SelectedIndex = 0
            Else
                RadioButtonList4.SelectedIndex = 1
            End If
            RadioButtonList4.SelectedValue = sLike


            Dim searchInfo = ClsPub.getSysP(dbcon, "SearchInterVal")
            '--系统搜索时间区
            If searchInfo <> String.Empty Then
                Dim typeIndex = searchInfo.Split("-")(0)
                Dim dateNum = searchInfo.Split("-")(1)
                SearchIntervalType.SelectedIndex = typeIndex
                SearchIntervalValue.Value = dateNum
            End If

            If IsSysAdmin.IsSysAdmin(dbcon) <> 1 Then
                Dim count = TabPage.Rows(0).Cells.Count \ 2
                For i = 1 To count - 1


                    Dim divTab As HtmlGenericControl = CType(Page.FindControl("div" & i), HtmlGenericControl)
                    Dim tdTab As HtmlTableCell = CType(Page.FindControl("td" & i), HtmlTableCell)
                    divTab.Visible = False
                    tdTab.Visible = False
                Next
            Else
                Dim fileInfoSet = gDbInfo("FileSysSW")
                If fileInfoSet Then
                    CkFileInfo.Checked = True
                Else
                    sysFilePath.ReadOnly = True
                    sysFilePath.Style.Add("color", "silver")
                End If
                Dim dbcmd = New GARRAVEX.System.GetQuatatix_Sys
                sysFilePath.Text = dbcmd.GetSysPara("FileSysDir")
            End If
        Else

            Dim index = CType(pageindex.Value, Integer)
            If index >= 0 Then
                Dim count = TabPage.Rows(0).Cells.Count \ 2
                For i = 0 To count - 1
                    Dim divTab As HtmlGenericControl = CType(Page.FindControl("div" & i), HtmlGenericControl)
                    Dim tdTab As HtmlTableCell = CType(Page.FindControl("td" & i), HtmlTableCell)
                    divTab.Attributes.Item("class") = "hide"
                    tdTab.Attributes.Item("class") = "mousehand"
                Next

                Dim divCur As HtmlGenericControl = CType(Page.FindControl("div" & index), HtmlGenericControl)
                Dim tdCur As HtmlTableCell = CType(Page.FindControl("td" & index), HtmlTableCell)
                divCur.Attributes.Item("class") = "show"
                tdCur.Attributes.Item("class") = "selected"

                '归档属性
                dbcon = clPub.cnQuatatix
                Dim sAutoSave As String = ClsPub.getSysP(dbcon, "AutoSaveFileVer")
                If sAutoSave = "Yes" Then
                    RadioButtonList2.SelectedIndex = 0
                ElseIf sAutoSave = "No" Then
                    RadioButtonList2.SelectedIndex = 1
                End If

                Dim IsAllPageView As String = ClsPub.getSysP(dbcon, "gLPETotal")
                If IsAllPageView = "ON" Then
                    RadioButtonList5.SelectedIndex = 0
                ElseIf IsAllPageView = "OFF" Then
                    RadioButtonList5.SelectedIndex = 1
                End If

                Dim ssetC As Boolean = gDbInfo("MisAllCtrl")
                Dim ssetMb As Boolean = gDbInfo("MisInfoBox")
                Dim ssetMb2 As Boolean = gDbInfo("MisMailBox")
                Dim ssetFm As Boolean = gDbInfo("MisForum")
                Dim ssetSc As Boolean = gDbInfo("MisCheckWork")
                Dim ssetDs As Boolean = gDbInfo("MisCommune")
                Dim ssetCm As Boolean = gDbInfo("MisClientManage")
                Dim ssetDocEdit As Boolean = gDbInfo("MisArcEdit")

                '信息查询权限
                Dim Isearch As Boolean = gDbInfo("MisInfoSearch")
                CheckBoxList1.Items(6).Selected = Isearch

                If ssetDocEdit Then
                    CheckBoxList1.Items(7).Selected = True
                Else
                    CheckBoxList1.Items(7).Selected = False
                End If


                CheckBoxList1.Items(0).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")

                If ssetC Then CheckBoxList1.Items(0).Selected = True Else CheckBoxList1.Items(0).Selected = False

                CheckBoxList1.Items(1).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                If ssetMb = True Then CheckBoxList1.Items(1).Selected = True Else CheckBoxList1.Items(1).Selected = False

                If ClsPub.sUserVer.ToUpper = "MYINFOBOX" Then
                    CheckBoxList1.Items.RemoveAt(2)
                    CheckBoxList1.Items(2).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                    If ssetFm = True Then CheckBoxList1.Items(2).Selected = True Else CheckBoxList1.Items(2).Selected = False

                    CheckBoxList1.Items(3).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                    If ssetSc = True Then CheckBoxList1.Items(3).Selected = True Else CheckBoxList1.Items(3).Selected = False

                    CheckBoxList1.Items(4).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                    If ssetCm = True Then CheckBoxList1.Items(4).Selected = True Else CheckBoxList1.Items(4).Selected = False


                    If ssetDs Then
                        CheckBoxList1.Items(8).Selected = True
                    Else
                        CheckBoxList1.Items(8).Selected = False
                    End If
                ElseIf ClsPub.sUserVer.ToUpper = "NETWEB" Then
                    CheckBoxList1.Items(2).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                    If ssetMb2 Then CheckBoxList1.Items(2).Selected = True Else CheckBoxList1.Items(2).Selected = False

                    CheckBoxList1.Items(3).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                    If ssetFm Then CheckBoxList1.Items(3).Selected = True Else CheckBoxList1.Items(3).Selected = False

                    CheckBoxList1.Items(4).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                    If ssetSc Then CheckBoxList1.Items(4).Selected = True Else CheckBoxList1.Items(4).Selected = False

                    CheckBoxList1.Items(5).Attributes.Add("onclick", "linkclick('" & CheckBoxList1.UniqueID & "')")
                    If ssetCm Then CheckBoxList1.Items(5).Selected = True Else CheckBoxList1.Items(5).Selected = False

                    If ssetDs Then
                        CheckBoxList1.Items(8).Selected = True
                    Else
                        CheckBoxList1.Items(8).Selected = False
                    End If
                End If

                '短信平台状态
                If index = 1 Then
                    Select Case _mireMexSMS.SMS.ICode
                        Case -1
                            If _mireMexSMS.SMS.switchSMS Then
                                Label1.Text = "<font color=""0000ff"">开启</font>"
                                RadioButtonList1.Items(0).Selected = True
                            Else
                                Label1.Text = "<font color=""0000ff"">关闭</font>"
                                RadioButtonList1.Items(1).Selected = True
                            End If
                        Case Else
                            If _mireMexSMS.SMS.statusInfo <> String.Empty Then
                                Label1.Text = "<font color=""0000ff"">关闭(" + _mireMexSMS.SMS.statusInfo.Substring(0, _mireMexSMS.SMS.statusInfo.IndexOf(":")) + ")</font>"
                                RadioButtonList1.Items(1).Selected = True
                            Else
                                Label1.Text = "<font color=""0000ff"">关闭</font>"
                                RadioButtonList1.Items(1).Selected = True
                            End If
                    End Select
                    pageindex.Value = -1
                End If
            End If
        End If
        CkFileInfo.Attributes.Add("onclick", "javascript:sysFilePath.readOnly=!this.checked;sysFilePath.style.color=this.checked?'':'silver'")
        If Not dbcon Is Nothing Then dbcon.Close()
    End Sub

    Public Sub LinkButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton2.Click
        Select Case _mireMexSMS.SMS.ICode
            Case -1
                If RadioButtonList1.SelectedValue = "ON" Then
                    _mireMexSMS.SMS.switchSMS = True
                    ClsPub.sIniInfo("SMS", "SMSswithch", "ON")
                    Response.Write("<script>alert('短信平台已正常开启。')</script>")
                    Label1.Text = "<font color=""0000ff"">开启</font>"
                    RadioButtonList1.Items(0).Selected = True
                Else
                    _mireMexSMS.SMS.switchSMS = False
                    ClsPub.sIniInfo("SMS", "SMSswithch", "OFF")
                    Response.Write("<script>alert('短信平台已设置为关闭。')</script>")
                    Label1.Text = "<font color=""0000ff"">关闭</font>"
                    RadioButtonList1.Items(1).Selected = True
                End If
            Case Else
                If RadioButtonList1.SelectedValue = "ON" Then
                    Response.Write("<script>alert('无法开启短信平台,请检查相关设备与配置。')</script>")
                    Label1.Text = "<font color=""0000ff"">关闭</font>"
                    RadioButtonList1.Items(1).Selected = True
                Else
                    _mireMexSMS.SMS.switchSMS = False
                    ClsPub.sIniInfo("SMS", "SMSswithch", "OFF")
                    Response.Write("<script>alert('短信平台已设置为关闭。')</script>")
                    Label1.Text = "<font color=""0000ff"">关闭</font>"
                    RadioButtonList1.Items(1).Selected = True
                End If
        End Select
    End Sub

    Public Sub LinkButton3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton3.Click
        Select Case _mireMexSMS.SMS.ICode
            Case -1
                ClsPub.sIniInfo("SMS", "SMSswitch", "ON")
                Label2.Text = ":&nbsp;&nbsp;<font color=""#0000ff"">经测试,短信平台设备运行正常。</font>"
            Case Else
                Select Case _mireMexSMS.SMS.Instance.StartConnect()
                    Case -1
                        Label2.Text = ":&nbsp;&nbsp;<font color=""#0000ff"">经测试,短信平台设备运行正常。</font>"
                    Case Else
                        ClsPub.sIniInfo("SMS", "SMSswitch", "OFF")
                        Label2.Text = ":&nbsp;&nbsp;<font color=""#0000ff"">测试失败,请检查相关设备与配置。</font>"
                End Select
        End Select
    End Sub

    Public Sub LinkButton5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton5.Click
        dbcon = clPub.cnQuatatix
        Dim ssetC As Boolean = False 				'--任务工作表授权
        Dim ssetMb As Boolean = False				'--消息盒子授权
        Dim ssetDs As Boolean = False

        ssetC = CheckBoxList1.Items(0).Selected
        ssetMb = CheckBoxList1.Items(1).Selected
        sDbInfo("MisAllCtrl", ssetC.ToString)
        sDbInfo("MisInfoBox", ssetMb.ToString)

        '内网
        Dim ssetMb2Set As Boolean = False     '内网
        Dim ssetFmSet As Boolean = False
        Dim ssetScSet As Boolean = False
        Dim ssetCmSet As Boolean = False
        If ClsPub.sUserVer.ToUpper = "NETWEB" Then
            ssetMb2Set = CheckBoxList1.Items(2).Selected     '内网
            ssetFmSet = CheckBoxList1.Items(3).Selected
            ssetScSet = CheckBoxList1.Items(4).Selected
            ssetCmSet = CheckBoxList1.Items(5).Selected
            ssetDs = CheckBoxList1.Items(8).Selected
        ElseIf ClsPub.sUserVer.ToUpper = "MYINFOBOX" Then
            ssetFmSet = CheckBoxList1.Items(2).Selected
            ssetScSet = CheckBoxList1.Items(3).Selected
            ssetCmSet = CheckBoxList1.Items(4).Selected
            ssetDs = CheckBoxList1.Items(8).Selected
        End If

        sDbInfo("MisMailBox", ssetMb2Set.ToString)
        sDbInfo("MisForum", ssetFmSet.ToString)
        sDbInfo("MisCheckWork", ssetScSet.ToString)
        sDbInfo("MisClientManage", ssetCmSet.ToString)
        sDbInfo("MisCommune", ssetDs.ToString)

        Dim Isearch As Boolean = False
        Isearch = CheckBoxList1.Items(6).Selected
        sDbInfo("MisInfoSearch", Isearch.ToString)


        Dim ssetDocEdit As Boolean = False   '--文档编辑
        ssetDocEdit = CheckBoxList1.Items(7).Selected
        sDbInfo("MisArcEdit", ssetDocEdit.ToString)

        Response.Write("<script>dialogArguments.location.reload();window.close();</script>")
    End Sub


    Sub sDbInfo(ByVal InfoName As String, ByVal Value As String)
        '-写入SLOA_SYS表信息

        Dim userConn = New GARRAVEX.UserConn.UserConn
        Dim dbconTo As SqlClient.SqlConnection = userConn.GetSqlDBconn()
        Dim sUps As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
        sUps.InfoName = InfoName
        sUps.InfoValue = Value
        sUps.OperationUid = userConn.UserUID
        sUps.Password = userConn.UserPsw
        sUps.RightCode = 4096
        sUps.UpdateQuatatix_Sys(dbconTo)
        dbconTo.Close()

    End Sub

    Function gDbInfo(ByVal InfoName As String) As Boolean

        Dim dbcmd = New GARRAVEX.System.GetQuatatix_Sys
        Dim paraValue As String = dbcmd.GetSysPara(InfoName)
        Select Case paraValue.ToUpper
            Case "", "0", "OFF", "FALSE"
                gDbInfo = False
            Case "1", "ON", "TRUE"
                gDbInfo = True
            Case Else
                gDbInfo = False
        End Select

    End Function

End Class
