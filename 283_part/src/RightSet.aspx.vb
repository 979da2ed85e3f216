Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Text

Partial Class UserManger_RightSet
    Inherits System.Web.UI.Page

    Protected dbcon As SqlConnection
    Protected uid, cid As Integer
    Public Usr_Id As String
    Public sv, db, svn, dbn As String

    Protected dt As DataTable = New DataTable
    Protected dv As DataView = New DataView
    Protected clpub As New ClsPub

    Public Shared listType As String

    Public usrc1id, usrc2id As String

    Public Shared selectedItems As New ArrayList

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(UserManger_RightSet))
        Try
            cid = Request.QueryString("cid")


            If Request.QueryString("sv") IsNot Nothing AndAlso Request.QueryString("db") IsNot Nothing AndAlso (Request.QueryString("sv").ToString <> "" And Request.QueryString("db").ToString <> "") Then
                ClsPub.SV = Request.QueryString("sv")
                ClsPub.DB = Request.QueryString("db")
            End If

            dbcon = clpub.cnQuatatix
            uid = clpub.getDBUID(dbcon, ClsPub.curName, ClsPub.Password)
            Session("cid") = cid
            Session("UID_TEMP") = uid
            lbl_Path.Text = clpub.getPath(dbcon, cid)
            '获取角色选框
            dt = clpub.getRole(dbcon, 0)
            dv = dt.DefaultView
            '绑定下拉框
            Role_Selb.DataSource = dv
            Role_Selb.DataTextField = "name"
            Role_Selb.DataValueField = "rightID"
            Role_Selb.DataBind()
            Dim li As New ListItem
            li.Text = "自定义"
            li.Value = ""
            Role_Selb.Items.Insert(0, li)
            '获取密级选框
            dt = clpub.getMj(dbcon)
            dv = dt.DefaultView
            SecC_Selb.DataSource = dv
            SecC_Selb.DataTextField = "name"
            SecC_Selb.DataValueField = "Mjid"
            SecC_Selb.DataBind()
            SecC_Selb.SelectedIndex = 4

            '获取列表已选中的用户
            UserTree1._UserDt = LoadSelUsr()
            UserTree1._OneSelect = True
            UserTree1._FindUser = True
            UserTree1._Onclick = "ClickItem(this);FocusItem(this)"

            UserGTree2._FindUser = True
            UserGTree2._OneSelect = False
            UserGTree2._mouseColor = False
            UserGTree2._Onclick = "ClickItem(obj);CleanChecked(true)"
        Catch
        Finally
            If dbcon IsNot Nothing Then
                dbcon.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 获取已选中的用户,和所选栏目所包含栏目的用户
    ''' </summary>
    ''' <remarks></remarks>
    Private Function LoadSelUsr() As DataTable
        Dim UsrSelDt As New DataTable
        Try
            dt = clpub.getCIDRight(dbcon, uid, ClsPub.Password, cid)

            dv = dt.DefaultView
            Dim oCls_GetUsers As New ZaltaTro.ClTo_G.Cls_GetUsers
            Dim UsrDt As DataTable = Nothing
            Dim UsrCName As String = ""

            '加载
            For Each item As DataRowView In dv

                UsrCName = clpub.TrimNullEmpty(item("CName"), "")
                oCls_GetUsers.Mode = 0
                oCls_GetUsers.Name = UsrCName
                UsrDt = oCls_GetUsers.GetUsers(dbcon)
                If UsrDt IsNot Nothing Then
                    UsrSelDt.Merge(UsrDt)
                End If
            Next
        Catch
        Finally
            dbcon.Close()
        End Try

        Return UsrSelDt
    End Function

    '修改授权
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> _
    Public Function getRight(ByVal UsrID As Integer) As String
        Dim t As String = ""

        Try

            uid = HttpContext.Current.Session("uid_temp")
            cid = HttpContext.Current.Session("cid")
            dbcon = clpub.cnQuatatix
            dt = clpub.getCIDRight(dbcon, uid, ClsPub.Password, cid)

            Dim dr() As DataRow = dt.Select("UID=" & UsrID)

            For i As Integer = 0 To dr.GetUpperBound(0)

                t = dr(i).Item("Rid") & "#" & dr(i).Item("MJid")
                '设定选中值
            Next
        Catch
        Finally
            dbcon.Close()
        End Try
        Return t
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function modRight(ByVal rightCode As Integer, ByVal secClass As Short, ByVal UsrId As Integer) As Integer

        Try
            dbcon = clpub.cnQuatatix
            uid = HttpContext.Current.Session("uid_temp")
            cid = HttpContext.Current.Session("cid")

            '操作标记
            ClsPub.ActionKey = "ModifyRight"

            Return clpub.addCIDright(dbcon, uid, ClsPub.Password, UsrId, rightCode, secClass, cid)

        Catch
        Finally
            dbcon.Close()
        End Try
    End Function
    '授权
    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Try
            uid = Session("uid_temp")
            cid = Session("cid")
            Dim rightValue As Integer = RightCode.Value
            Dim secClass As Integer = Request.Form("SecC_Selb")
            Dim sUsrId As String
            dbcon = clpub.cnQuatatix
            Dim str_USrid As String = Request.Form("ckb")
            Dim UsrIdArr() As String = str_USrid.Split(",")

            For Each sUsrId In UsrIdArr
                clpub.addCIDright(dbcon, uid, ClsPub.Password, sUsrId, rightValue, secClass, cid)
            Next

            '操作标记
            ClsPub.ActionKey = "ModifyRight"
            Response.Redirect(Request.RawUrl)
        Catch
        Finally
            If dbcon IsNot Nothing Then
                dbcon.Close()
            End If
        End Try

    End Sub
    '取消授权
    Private Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        Try
            uid = Session("uid_temp")
            cid = Session("cid")
            dbcon = clpub.cnQuatatix
            Dim UsrId As String = Request.Form("UsrId")
            clpub.delCIDright(dbcon, uid, ClsPub.Password, UsrId, cid)
            '操作标记
            ClsPub.ActionKey = "ModifyRight"
            Response.Redirect(Request.RawUrl)
            '更新选中用户列表
            LoadSelUsr()
        Catch
        Finally
            If dbcon IsNot Nothing Then
                dbcon.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' 按模糊名称查找用户
    ''' </summary>
    ''' <param name="Name">用户名称</param>
    ''' <param name="usrcid">容器ID</param>
    ''' <returns>HTML表格行字符串</returns>
    ''' <remarks></remarks>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> _
    Public Function Find_Click1(ByVal Name As String, ByVal usrcid As String) As String
        Dim stlist As New StringBuilder("")
        Dim Name1 As String '用户名称（全名）'姓名
        Dim coName As String '公司名称
        Dim idname As String '姓名和电话
        Dim phone As String '电话
        Dim uid As Integer '用户ID
        Dim IsMember As String '是否已在集合中

        Dim bmdr As String '部门、职务

        Try

            Dim oCls_GetUsers As New ZaltaTro.ClTo_G.Cls_GetUsers
            oCls_GetUsers.Name = Name
            If Name = "" Then
                oCls_GetUsers.Mode = 2
            Else
                oCls_GetUsers.Mode = 0
            End If

            dbcon = clpub.cnQuatatix
            Dim UsrDt As DataTable = oCls_GetUsers.GetUsers(dbcon)
            If UsrDt IsNot Nothing AndAlso UsrDt.Rows.Count > 0 Then
                Dim viw = New DataView(UsrDt, "", "GZDW,SZBM,CNAME ASC", DataViewRowState.CurrentRows)
                Name1 = ""


                Dim drc As String
                coName = ""
                bmdr = ""
                Dim i As Integer

                phone = ""
                uid = 0
                IsMember = ""
                For i = 0 To viw.Count - 1

                    Name1 = clpub.TrimNullEmpty(viw(i)("CNAME"), "")
                    coName = clpub.TrimNullEmpty(viw(i)("SZBM"), "")
                    bmdr = clpub.TrimNullEmpty(viw(i)("DRZW"), "")

                    phone = clpub.TrimNullEmpty(viw(i)("YDDH"), "")
                    uid = clpub.TrimNullEmpty(viw(i)("UID"), 0)

                    If viw(i)("IsMember") = 1 Then
                        Name1 = "<font color=""#0000ff""> " + Name1 + "</font>"
                        IsMember = "<img src='images/Author_OK2.gif'/>&nbsp;"

                    Else
                        IsMember = "<img src='images/Author_OK.gif'/>&nbsp;"
                    End If

                    If phone <> "" Then
                        idname = "<a href=""#"" onclick=""" + usrcid + "_ckb" + uid.ToString + ".click()""><div>" + Name1 + "</div><div>" + phone + "</div></a>"
                    Else
                        idname = "<a href=""#"" onclick=""" + usrcid + "_ckb" + uid.ToString + ".click()""><div>" + Name1 + "</div></a>"
                    End If

                    If bmdr <> "" Then
                        drc = "<div>" + coName + "</div><div>" + bmdr + "</div>"
                    Else
                        drc = coName
                    End If


                    If i Mod 2 = 0 Then '单数
                        stlist.Append("<tr><td>")
                    Else
                        stlist.Append("<tr><td bgcolor=""WhiteSmoke"">")
                    End If


                    stlist.Append("<table width=""100%"" cellpadding=""0"" cellspacing=""0"" onclick=""ClickItem(this);CleanChecked(true)"" onmouseover=""OverItem(this)"" onmouseout=""OutItem(this)"" uid=""" & uid & """ pid=""" & usrcid & """")

                    stlist.Append(" style=""BORDER-BOTTOM: #cccccc 1px solid"">")

                    '绘制CheckBox
                    stlist.Append("<tr><td width=""10"" height=""18"" align=""left"">")
                    stlist.Append("<input type=""checkbox"" name=""" + usrcid + "_ckb"" style=""filter:progid:DXImageTransform.Microsoft.gradient(startcolorstr=#FFFFFFFF,endcolorstr=#efefefef,")
                    stlist.Append("gradientType=0);width:23px;zoom:1"" onfocus=""blur()"" ")
                    stlist.Append("id=""" + usrcid + "_ckb" + uid.ToString + """ value=""" + uid.ToString + """></td>")

                    '是否已在集合中标识
                    stlist.Append("<td width=""16"">" + IsMember + "</td>")

                    '姓名和手机号码
                    stlist.Append("<td width=""49%"" style=""font-size:12px;"">" + idname + "</td>")

                    '公司部门职务
                    stlist.Append("<td width=""49%"" style=""font-size:12px;COLOR:#808080"">" + drc + "</td></tr>")

                    stlist.Append("</table></td></tr>")

                Next

                Return stlist.ToString

            Else
                stlist.Append("<tr><td></td></tr>")
                '没有数据
            End If
        Catch
        Finally
            dbcon.Close()
        End Try

        Return stlist.ToString

    End Function

    ''' <summary>
    ''' 按授权用户查找用户
    ''' </summary>
    ''' <param name="Usr">用户名称</param>
    ''' <param name="usrcid">容器"ID"</param>
    ''' <returns>HTML表格行字符串</returns>
    ''' <remarks></remarks>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)> _
    Public Function Find_Click2(ByVal Usr As String, ByVal usrcid As String) As String
        Dim stlist As New StringBuilder("")
        Dim Name1 As String '用户名称（全名）'姓名
        Dim coName As String '公司名称
        Dim idname As String '姓名和电话
        Dim phone As String '电话
        Dim uid, rid As Integer '用户ID
        Dim IsMember As String '是否已在集合中

        Dim bmdr As String '部门、职务

        Try


            dbcon = clpub.cnQuatatix

            cid = HttpContext.Current.Session("cid")
            dt = clpub.getCIDRight(dbcon, ClsPub.OperationUid, ClsPub.Password, cid)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                Dim dr As DataRow
                Dim dt1 As DataTable
                Dim drc As String


                Dim AccountName As String


                Dim dv = New DataView(dt, "CNAME like '" + Replace(Usr, "'", "''") + "%' or Name like '" + Replace(Usr, "'", "''") + "%'", "CNAME", DataViewRowState.CurrentRows)

                Name1 = ""
                IsMember = ""
                AccountName = ""
                coName = ""
                bmdr = ""

                phone = ""
                uid = 0
                rid = 0
                Dim i As Integer

                Dim oCls_GetUsers As New ZaltaTro.ClTo_G.Cls_GetUsers

                Dim dt11 As New DataTable
                dt11.Columns.Add(New DataColumn("CName", Type.GetType("System.String")))
                dt11.Columns.Add(New DataColumn("NAME", Type.GetType("System.String")))
                dt11.Columns.Add(New DataColumn("GZDW", Type.GetType("System.String")))
                dt11.Columns.Add(New DataColumn("RID", Type.GetType("System.Int32")))
                dt11.Columns.Add(New DataColumn("DRZW", Type.GetType("System.String")))
                dt11.Columns.Add(New DataColumn("SZBM", Type.GetType("System.String")))
                dt11.Columns.Add(New DataColumn("YDDH", Type.GetType("System.String")))
                dt11.Columns.Add(New DataColumn("UID", Type.GetType("System.Int32")))
                dt11.Columns.Add(New DataColumn("MEMTYPE", Type.GetType("System.Int32")))

                For Each oDataRowView As DataRowView In dv

                    dr = dt11.NewRow

                    Name1 = clpub.TrimNullEmpty(oDataRowView("CName"), "")
                    AccountName = clpub.TrimNullEmpty(oDataRowView("Name"), "")
                    rid = clpub.TrimNullEmpty(oDataRowView("RID"), 0)
                    uid = clpub.TrimNullEmpty(oDataRowView("UID"), 0)

                    dr("CNAME") = Name1
                    dr("NAME") = AccountName
                    dr("RID") = rid
                    dr("UID") = uid


                    oCls_GetUsers.Mode = 0
                    oCls_GetUsers.Name = Name1
                    dt1 = oCls_GetUsers.GetUsers(dbcon)

                    If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then

                        dr("SZBM") = clpub.TrimNullEmpty(dt1.Rows(0)("SZBM"), "")

                        dr("DRZW") = clpub.TrimNullEmpty(dt1.Rows(0)("DRZW"), "")
                        dr("GZDW") = clpub.TrimNullEmpty(dt1.Rows(0)("GZDW"), "")

                        dr("YDDH") = clpub.TrimNullEmpty(dt1.Rows(0)("YDDH"), "")
                        dr("MEMTYPE") = dt1.Rows(0)("IsMember")

                        If dt1.Rows(0)("IsMember") = 1 Then
                            Name1 = "<font color=""#0000ff""> " + Name1 + "</font>"

                            IsMember = "<img src='images/Author_OK2.gif'/>&nbsp;"
                            dr("CNAME") = Name1

                        Else
                            IsMember = "<img src='images/Author_OK.gif'/>&nbsp;"
                        End If

                    End If

                    dt11.Rows.Add(dr)

                Next

                Dim dv11 = New DataView(dt11, "", "GZDW,SZBM,CNAME Asc", DataViewRowState.CurrentRows)

                For i = 0 To dv11.Count - 1
                    Name1 = dv11(i)("CName")

                    coName = dv11(i)("SZBM")
                    bmdr = dv11(i)("DRZW")

                    phone = dv11(i)("YDDH")
                    uid = dv11(i)("UID")
                    rid = dv11(i)("RID")

                    If Not IsDBNull(dv11(i)("MEMTYPE")) AndAlso dv11(i)("MEMTYPE") = 1 Then
                        IsMember = "<img src='images/Author_OK2.gif'/>&nbsp;"
                    Else
                        IsMember = "<img src='images/Author_OK.gif'/>&nbsp;"
                    End If

                    If phone <> "" Then
                        idname = "<a href=""#""><div>" & Name1 & "</div><div>" & phone & "</div></a>"
                    Else
                        idname = "<a href=""#""><div>" & Name1 & "</div></a>"
                    End If

                    If bmdr <> "" Then
                        drc = "<div>" + coName + "</div><div>" + bmdr + "</div>"
                    Else
                        drc = coName
                    End If


                    If i Mod 2 = 0 Then '单数
                        stlist.Append("<tr><td>")
                    Else
                        stlist.Append("<tr><td bgcolor=""WhiteSmoke"">")
                    End If


                    stlist.Append("<table width=""100%"" cellpadding=""0"" cellspacing=""0"" onclick=""ClickItem(this);FocusItem(this)"" onmouseover=""OverItem(this)"" onmouseout=""OutItem(this)"" uid=""" & uid & """ pid=""" & usrcid & """")

                    stlist.Append(" style=""BORDER-BOTTOM: #cccccc 1px solid"">")

                    stlist.Append("<tr>")
                    '是否已在集合中标识
                    stlist.Append("<td width=""16"">" + IsMember + "</td>")

                    '姓名和手机号码
                    stlist.Append("<td width=""49%"" style=""font-size:12px;"" align=""left"">" + idname + "</td>")

                    '公司部门职务
                    stlist.Append("<td width=""49%"" style=""font-size:12px;COLOR:#808080"">" + drc + "</td></tr>")

                    stlist.Append("</table></td></tr>")

                Next

                Return stlist.ToString

            Else
                stlist.Append("<tr><td></td></tr>")
                '没有数据
            End If
        Catch
        Finally
            dbcon.Close()
        End Try
        Return stlist.ToString

    End Function

End Class
