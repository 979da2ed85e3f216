''' <summary>
''' Web page that registers a new user, along with three Ajax methods that client script calls while
''' the form is filled in. Page_Load binds two dropdowns on first load and sets up the organisation
''' tree. CheakV validates the form and returns an empty string when it is valid, or a list of every
''' problem found. LinkButton1_Click creates the same user in each database from SvDb.GetDbList,
''' then sets extra attributes on each new record. It reports a per-database result in an alert and
''' ends the response. UserConn is re-pointed at each database in turn, so it must be restored to
''' the page's own server and database afterwards.
''' </summary>
Public Class AddRegUser
    Inherits System.Web.UI.Page

    Protected WithEvents Head_Text As System.Web.UI.WebControls.Label
    Protected WithEvents NoinforBox As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Inforbox As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents MisTreeView1 As Control_MisTree_MisTreeView
    Protected WithEvents Org As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents UserName As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents UserCName As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents UserPsw As System.Web.UI.HtmlControls.HtmlInputPassword
    Protected WithEvents UserPsw2 As System.Web.UI.HtmlControls.HtmlInputPassword
    Protected WithEvents SupperS As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents MJ As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents ZZID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Size As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Sex As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents BDay As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents YDDH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EMail As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents SFZH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents BGDH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents GZDW As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ZRZ As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents DWDZ As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DWYB As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents SZBM As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DRZW As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents WorkId As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents JTDH As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents JTDZ As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents JTYB As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Des As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Submit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    '查询指定目录的GDBH
    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
        Function GetGDBH(ByVal Id As Integer) As String
        Dim GARRAVEX_Public As New GARRAVEXLibrary.GARRAVEX_Public
        Dim DT As DataTable
        DT = GARRAVEX_Public.P_GetCatalog(Id)
        ' The catalog Id must match a row, since Rows(0) is read without a count check; a DBNull
        ' GDBH is returned to the client as "".
        If IsDBNull(DT.Rows(0).Item("GDBH")) Then
            Return ""
        Else
            Return CType(DT.Rows(0).Item("GDBH"), String)
        End If

    End Function
    '查询指定目录的主题
    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
Function GetSubject(ByVal Id As Integer) As String
        Dim GARRAVEX_Public As New GARRAVEXLibrary.GARRAVEX_Public
        Dim DT As DataTable
        DT = GARRAVEX_Public.P_GetCatalog(Id)
        ' Assumes the catalog row exists and that Subject holds a value.
        Return CType(DT.Rows(0).Item("Subject"), String)
    End Function

#Region "User Code"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registered on every request, so the client proxies for the AjaxMethod functions are
        ' emitted on postbacks as well.
        Ajax.Utility.RegisterTypeForAjax(GetType(AddRegUser))
        ' Bound only on first load, so a postback keeps the user's choice instead of being reset.
        If Me.Page.IsPostBack = False Then
            Me.GEtMJ()
            Me.GetZRZ()
        End If
        Submit.Attributes.Add("onclick", "CHeakValue();")
        Dim userConn As New GARRAVEXLibrary.GARRAVEX_UserConn
        MisTreeView1.JavaScript = "onclicktree(el);"
        MisTreeView1.TopId = 0
        MisTreeView1.OrgNum = 2
        MisTreeView1.ShowHead = 0
        MisTreeView1.DefaultClick = 0
        ' The tree reads from the server and database named by GARRAVEX_UserConn, which is the
        ' page's own database.
        MisTreeView1.InitSV = userConn.SerSVName
        MisTreeView1.InitDB = userConn.SerDBName
    End Sub
    Public Sub GEtMJ()
        Dim GarravexTable As New GARRAVEXLibrary.GARRAVEX_Table, MjDT As DataTable

        MjDT = GarravexTable.T_MiJi_Get
        Me.MJ.DataSource = GarravexTable.T_MiJi_Get
        Me.MJ.DataTextField = "Name"
        Me.MJ.DataValueField = "MjID"
        MJ.DataBind()
        ' Preselects the last row returned; an empty table gives -1.
        MJ.SelectedIndex = MJ.Items.Count - 1

    End Sub
    Public Sub GetZRZ()
        Dim GarravexTable As New GARRAVEXLibrary.GARRAVEX_Table, ZRZDT As DataTable = GarravexTable.T_ZRZ_Get(0)
        Me.ZRZ.DataSource = ZRZDT
        Me.ZRZ.DataTextField = "Author"
        Me.ZRZ.DataValueField = "Address"
        Me.ZRZ.DataBind()
        ' Client-side only: choosing an option copies its text (Author) into GZDW and its value
        ' (Address) into DWDZ.
        Me.ZRZ.Attributes.Add("onchange", "document.getElementById('GZDW').value=document.getElementById('ZRZ').children[document.getElementById('ZRZ').selectedIndex].text;document.getElementById('DWDZ').value=document.getElementById('ZRZ').value;")

    End Sub
    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function CheakV(ByVal ZZID As String, ByVal UserName As String, ByVal UserCName As String, ByVal Psw1 As String, ByVal Psw2 As String, ByVal BDay As String, ByVal Inforbox As Boolean) As String
        ' Opened before the Try, so the Finally closes it on every path, including when a check
        ' throws.
        Dim GARRAVEX_Public As New GARRAVEXLibrary.GARRAVEX_Public, UserSqlConn As System.Data.SqlClient.SqlConnection = GARRAVEX_Public.U_GetSqlDBconn
        ' Every check runs and appends to Msg instead of returning early, so one reply lists all
        ' the problems.
        Dim Rvalue As Boolean = True, Msg As String = "你输入的信息有以下问题:" & vbCr & vbCr
        Try

        ' The organisation is required only when Inforbox is set. ZZID must parse as a Long, and
        ' that catalog's GDBH must equal "mireMexOrg".
        If Inforbox Then
            If ZZID = "" Then
                Rvalue = False
                Msg = Msg & "  -你必须指定该用户属于哪一个组织" & vbCr
            Else
                If GARRAVEX_Public.F_Get_Catalog_Columns_Value(CType(ZZID, Long), "GDBH").ToString <> "mireMexOrg" Then
                    Rvalue = False
                    Msg = Msg & "  -你选择的并不是组织目录" & vbCr
                End If
            End If
        End If
        If UserName = "" Then
            Rvalue = False
            Msg = Msg & "  -你必须指定该用户属的登录名" & vbCr
        Else
            Dim Fvalue As Integer
            Dim ClsBaseIsUserName As New ZaltaTro.ClTo_I.Cls_IsUserName
            ClsBaseIsUserName.UserName = UserName
            ClsBaseIsUserName.Password = ""
            ' Any nonzero result from IsUserName is treated as an existing name.
            Fvalue = ClsBaseIsUserName.IsUserName(UserSqlConn)
            If Fvalue <> 0 Then
                Rvalue = False
                Msg = Msg & "  -你的用户名已经存在" & vbCr
            End If
        End If
        If UserCName = "" Then
            Rvalue = False
            Msg = Msg & "  -你必须指定该用户的中文名" & vbCr
        Else
            Dim FvalueC As Integer
            Dim ClsBaseIsUserNameC As New ZaltaTro.ClTo_I.Cls_IsUserName
            ClsBaseIsUserNameC.UserName = UserCName
            ClsBaseIsUserNameC.Password = ""
            ' The Chinese name is looked up with the same name-existence check as the login name.
            FvalueC = ClsBaseIsUserNameC.IsUserName(UserSqlConn)
            If FvalueC <> 0 Then
                Rvalue = False
                Msg = Msg & "  -你的用户中文名已经存在" & vbCr
            End If
            ' Letters and digits only, at least one character: "zhang3" passes and "zhang_3"
            ' fails. This runs only when UserCName is non-empty.
            If Not System.Text.RegularExpressions.Regex.IsMatch(UserName, "^[A-Za-z0-9]+$") Then
                Rvalue = False
                Msg = Msg & "  -你的用户名不合法" & vbCr
            End If
        End If
        ' Only equality is checked, so two empty passwords pass; the click handler later warns
        ' about an empty password.
        If Psw1 <> Psw2 Then
            Rvalue = False
            Msg = Msg & "  -密码和校验密码不一致" & vbCr
        End If
        If BDay <> "" Then
            ' An empty birthday is allowed. Otherwise it must convert to Date under the current
            ' culture, so "1990-05-01" passes and "1990-13-01" fails.
            Try
                Dim DateTest As Date = CType(BDay, Date)
            Catch ex As Exception
                Rvalue = False
                Msg = Msg & "  -你输入的生日日期格式不正确" & vbCr
            End Try
        End If
        UserSqlConn.Close()
        ' The client treats "" as success.
        If Rvalue Then
            Return ""
        Else
            Return Msg
        End If
        Finally
            UserSqlConn.Close()
        End Try
    End Function

#End Region

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' "\n\r" are literal JavaScript escapes, because Msg ends up inside a single-quoted alert
        ' string.
        Dim Msg As String = "<新建用户>\n\r"
        Dim UserConn As New GARRAVEX.UserConn.UserConn, SerSVName, SerDBName As String
        ' The page's own server and database are captured before the loop re-points UserConn. They
        ' identify the current database and are used to restore it afterwards.
        SerSVName = UserConn.SerSVName : SerDBName = UserConn.SerDBName
        Dim AddRegUser As New ZaltaTro.ClTo_A.Cls_AddRegUser
        ' Hashed once and reused for every database.
        Dim HashedPsw As String = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Me.UserPsw.Value, "MD5")

        AddRegUser.UserName = Me.UserName.Value
        AddRegUser.UserCName = Me.UserCName.Value

        '把人员增加到用户库
        AddRegUser.XingBie = Me.Sex.Value
        ' An unparsable birthday is silently skipped, and BirthDay is left unset.
        If Me.BDay.Value <> "" Then
            Try
                AddRegUser.BirthDay = CDate(Me.BDay.Value)
            Catch ex As Exception

            End Try
        End If
        AddRegUser.YDDH = Me.YDDH.Value
        AddRegUser.Email = Me.EMail.Value
        AddRegUser.SFZ = Me.SFZH.Value
        AddRegUser.BGDH = Me.BGDH.Value
        AddRegUser.GZDW = Me.GZDW.Value
        AddRegUser.DWDZ = Me.DWDZ.Value
        AddRegUser.DWYB = Me.DWYB.Value
        AddRegUser.SZBM = Me.SZBM.Value
        AddRegUser.DRZW = Me.DRZW.Value
        AddRegUser.JTDH = Me.JTDH.Value
        AddRegUser.JTDZ = Me.JTDZ.Value
        AddRegUser.JTYB = Me.JTYB.Value
        AddRegUser.Description = Me.Des.Value
        '获取数据库列表,包括本数据库
        Dim SvDb As New GARRAVEX.System.SvDb, DBDT As DataTable = SvDb.GetDbList("")
        ' With no listed databases, a row for the current one is added so the user is still
        ' created locally.
        If DBDT.Rows.Count = 0 Then
            Dim DbRow As DataRow = DBDT.NewRow
            DbRow.Item("ServerName") = SvDb.SerSVName
            DbRow.Item("DataBaseName") = SvDb.SerDBName
            DbRow.Item("Description") = SvDb.SerDBName
            DBDT.Rows.Add(DbRow)
        End If

        '更新所有数据库,再把当前数据库重新连接
        For Each CRow As DataRow In DBDT.Rows
            Dim UserSqlConn As System.Data.SqlClient.SqlConnection = Nothing
            ' Each database has its own Try, so one failure is recorded as 失败 and the loop moves
            ' on to the next database.
            Try
                UserConn.ReSet(CType(CRow("ServerName"), String), CType(CRow("DataBaseName"), String))
                UserSqlConn = UserConn.GetSqlDBconn
                ' Uses CateGoryID 0 with the NoInfoBox marker when UserType is "0" or the database
                ' is not the page's own. Otherwise it uses the tree-chosen ZZID with the
                ' mireMexUser marker. For example, with two databases only the current one gets
                ' the organisation. An empty ZZID makes CInt throw, which is caught as a failure
                ' for that database.
                If Request.Item("UserType") = "0" _
                Or UserConn.SerSVName.ToLower <> SerSVName.ToLower _
                Or UserConn.SerDBName.ToLower <> SerDBName.ToLower Then
                    AddRegUser.CateGoryID = 0
                    AddRegUser.Password = HashedPsw & ",#$#" & "NoInfoBox" & ",###NETWEB"
                Else
                    AddRegUser.CateGoryID = CInt(Me.ZZID.Value)
                    AddRegUser.Password = HashedPsw & ",#$#" & "mireMexUser" & ",###NETWEB"

                End If
                Dim newUser As System.Data.DataTable
                ' The first row's UID identifies the new user for the three updaters that follow.
                newUser = AddRegUser.AddRegUser(UserSqlConn)
                Dim UpSUser As New GARRAVEXLibrary.GARRAVEX_UpDateUser(CType(newUser.Rows(0)("UID"), Integer))
                ' Pw takes the MJ value only when SupperS is checked; otherwise it is 0.
                If SupperS.Checked = True Then
                    UpSUser.UDU_UpdateUser.Pw = CType(MJ.Value, Short)
                Else
                    UpSUser.UDU_UpdateUser.Pw = 0
                End If
                UpSUser.UDU_Update()
                ' A separate updater stores "AllSize" in Address and the Size selection in Zip.
                Dim UpdateUser As New GARRAVEXLibrary.GARRAVEX_UpDateUser(CType(newUser.Rows(0)("UID"), Integer))
                UpdateUser.UDU_UpdateUser.Address = "AllSize"
                UpdateUser.UDU_UpdateUser.Zip = Me.Size.Value
                UpdateUser.UDU_Update()

                ' WorkerID is saved through KQSystem.UserInfo for the same UID.
                Dim KqUser As New GARRAVEX.KQSystem.UserInfo(CType(newUser.Rows(0)("UID"), Integer))
                KqUser.DbUserInfo.WorkerID = Me.WorkId.Value
                KqUser.UserInfoAddUpdate()
                UserSqlConn.Close()
                ' Database values pass through JsEsc because they are embedded in the alert
                ' script.
                Msg += "  -" & JsEsc(CRow("Description")) & "(" & JsEsc(CRow("DataBaseName")) & "):成功!\n\r"
            Catch ex As Exception
                Msg += "  -" & JsEsc(CRow("Description")) & "(" & JsEsc(CRow("DataBaseName")) & "):失败!\n\r"
                Msg += "错误信息:" & JsEsc(ex.Message) & "\n\r"
            Finally
                If Not UserSqlConn Is Nothing Then UserSqlConn.Close()
            End Try
        Next
        ' Restores UserConn, which the loop left pointing at the last database.
        UserConn.ReSet(SerSVName, SerDBName)
        If Me.UserPsw.Value = "" Then
            Msg += "  -用户初始密码为空,请尽快通知用户修改!"
        End If
        ' The alert runs before window.close, and Response.End stops normal page rendering.
        Response.Write("<script>alert('" & Msg & "');</script>")
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub

    Private Function JsEsc(ByVal o As Object) As String
        Dim s As String = Convert.ToString(o)
        ' Backslashes are escaped first so the escapes added later are not doubled. "<" and ">"
        ' become \x3c and \x3e so a value cannot close the script block. For example, "a'b"
        ' becomes "a\'b", and Nothing or DBNull becomes "".
        Return s.Replace("\", "\\").Replace("'", "\'").Replace("""", "\""").Replace("<", "\x3c").Replace(">", "\x3e").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

End Class
