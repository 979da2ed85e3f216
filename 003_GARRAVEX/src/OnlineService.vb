Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Text
Imports System.Data.SqlClient
Imports ZaltaTro
Imports ASClass
Imports System.Web
Imports GARRAVEX.UserConn
''' <summary>
''' Renders a support-group panel from an HTML control's template attributes. The catalog entry
''' named by CatId supplies the management database, the group and the web address. Each group
''' member who is online is written out with an item template.
''' </summary>
Public Class OnlineService
    ''' <summary>
    ''' ManagementDatabase, ManagementWeb and GroupUid stay unset until GetHtmlControl reads the
    ''' catalog entry.
    ''' </summary>
    Public ManagementDatabase As String
    Public ManagementWeb As String
    Public GroupUid As Integer

    Dim _oPage As System.Web.UI.Page
    Dim _Html_Control As HtmlControl

    Dim _FooterTemplate As String
    Dim _HeaderTemplate As String
    Dim _ItemTemplate1 As String
    Dim _ItemTemplate2 As String

    Dim _SelectedAllowTemplate As String
    Dim _ControlClass As String
    Dim _ItemTemplate_Offline As String
    Dim _CatId As Long


    Public Sub New(ByRef oPage As System.Web.UI.Page, ByVal Html_Control As HtmlControl)
        _oPage = oPage
        _Html_Control = Html_Control

        ' Resolved through GetAttributesString, so an attribute such as "QueryString:CatId" takes
        ' its value from the request's query string.
        _CatId = GetAttributesString("CatId")


        _FooterTemplate = _Html_Control.Attributes("FooterTemplate")
        _HeaderTemplate = _Html_Control.Attributes("HeaderTemplate")
        _ItemTemplate1 = _Html_Control.Attributes("ItemTemplate1")
        _ItemTemplate2 = _Html_Control.Attributes("ItemTemplate2")
        _ItemTemplate_Offline = _Html_Control.Attributes("ItemTemplate_Offline")
        _ControlClass = _Html_Control.Attributes("ControlClass")
    End Sub

    Public Function GetHtmlControl() As HtmlControl
        Dim HTML_control As New HtmlGenericControl("Div")
        HTML_control.Attributes.Add("class", _ControlClass)
        Dim sqlConn As SqlConnection
        Dim ObjSL As ZaltaTro.ClTo_G.Cls_GetGroupMembers
        Dim dt As DataTable
        ' Any failure reading the catalog, including an entry with no rows, returns the div
        ' holding only the error text, with no header or footer.
        Try

            Dim Ob As New ASClass.GetCatalog
            Dim dtcatitems As DataTable = Ob.GetCatalogOne(_CatId)

            ManagementDatabase = dtcatitems.Rows(0).Item("技术支持数据库")
            GroupUid = dtcatitems.Rows(0).Item("技术支持组ID")
            ManagementWeb = dtcatitems.Rows(0).Item("技术支持网站")
        Catch ex As Exception
            HTML_control.InnerHtml &= "读取信息出错！"
            Return HTML_control
        End Try

        HTML_control.InnerHtml &= _HeaderTemplate
        ' Must run after the catalog read, because UserLoad uses ManagementDatabase as the
        ' database it connects to.
        UserLoad("Anyone")
        '向数据库查询小组信息，用于在线检查
        Dim ServerConn As New UserConn
        sqlConn = New SqlConnection
        sqlConn = ServerConn.GetSqlDBconn
        ObjSL = New ZaltaTro.ClTo_G.Cls_GetGroupMembers
        ObjSL.GroupUid = GroupUid
        ObjSL.OperationUid = ServerConn.UserUID
        ObjSL.Password = ServerConn.UserPsw
        dt = ObjSL.GetGroupMembers(sqlConn)
        sqlConn.Close()


        Dim htmlStrBulder As New StringBuilder
        Dim ValeNow As String = _ItemTemplate1
        Dim AnyOne_OnLine As Boolean = False
        ' Offline members produce no output and do not advance the template alternation.
        For Each Row As DataRow In dt.Rows
            Dim Uid As Integer = System.Convert.ToInt32(Row("Uid"))
            Dim CName As String = System.Convert.ToString(Row("CName"))
            Dim Position As String = System.Convert.ToString(Row("DRZW"))

            '查询在线状态
            If CheckOnline(Uid) Then
                AnyOne_OnLine = True
                ' {Link} is filled first with a chat link carrying the current user as Yid and the
                ' member as Tid. ItemTemplateString then fills the column placeholders from the
                ' row.
                HTML_control.InnerHtml &= ItemTemplateString(ValeNow.Replace("{Link}", _
                                                                            ManagementWeb & _
                                                                            "/ChatNew/Link.aspx?Yid=" & ServerConn.UserUID & _
                                                                            "&Tid=" & Uid), Row)
                '设置下一个Item的Template
                If _ItemTemplate2 <> String.Empty And Not ValeNow = _ItemTemplate2 Then
                    ValeNow = _ItemTemplate2
                Else
                    ValeNow = _ItemTemplate1
                End If
            End If
        Next

        '在线服务不在线处理方式
        If Not AnyOne_OnLine Then
            HTML_control.InnerHtml &= _ItemTemplate_Offline
        End If


        HTML_control.InnerHtml &= _FooterTemplate
        Return HTML_control

    End Function

    ''' <summary>
    ''' Replaces each {ColumnName} placeholder with that column's value as text. Non-null DateTime
    ''' columns are written as yyyy-MM-dd, and a placeholder that names no column is left unchanged.
    ''' </summary>
    Function ItemTemplateString(ByVal ItemTemplate As String, ByVal Rv As DataRow) As String
        Dim dc As DataColumn
        Dim Text As String
        For Each dc In Rv.Table.Columns
            Text = Rv(dc.ColumnName).ToString
            If dc.DataType Is (Type.GetType("System.DateTime")) AndAlso _
                Not IsDBNull(Rv(dc.ColumnName)) Then
                Text = CDate(Rv(dc.ColumnName)).ToString("yyyy-MM-dd")
            End If
            ItemTemplate = ItemTemplate.Replace("{" & dc.ColumnName & "}", Text)
        Next
        Return ItemTemplate
    End Function

    ''' <summary>
    ''' Returns the named attribute. When the attribute starts with "QueryString", the text after
    ''' "QueryString:" is used as a query-string key and that request value is returned instead.
    ''' </summary>
    Private Function GetAttributesString(ByVal AttributesName As String) As String
        Dim AttributesValue As String = _Html_Control.Attributes(AttributesName)

        If AttributesValue.IndexOf("QueryString") = 0 Then
            AttributesValue = _oPage.Request.QueryString(AttributesValue.Replace("QueryString:", ""))
        End If

        Return AttributesValue
    End Function

    ''' <summary>
    ''' Asks LoginInfo.OnlineStatus about a LoginUser whose only set field is Uid.
    ''' </summary>
    Public Function CheckOnline(ByVal uid As Integer) As Boolean
        Dim LUser As New LoginUser
        Dim ObjLoginInfo As New LoginInfo
        LUser.Uid = uid
        Return ObjLoginInfo.OnlineStatus(LUser)
    End Function

    ''' <summary>
    ''' Points the shared ClsPub settings and a new UserConn at the management database, using
    ''' DbConn's server and role, then looks up the user by name.
    ''' </summary>
    Private Sub UserLoad(ByVal UserName As String)
        Dim Svname As String = DbConn.SvName
        Dim dbname As String = ManagementDatabase
        Dim RName As String = DbConn.RoleName
        Dim RPSW As String = DbConn.RolePsw
        Dim OBJ As New UserConn
        OBJ.SerDBName = dbname
        OBJ.SerRoleName = RName
        OBJ.SerRolePsw = RPSW
        OBJ.SerSVName = Svname
        OBJ.curSV = Svname
        OBJ.curDB = dbname
        ClsPub.SV = Trim(Svname)
        ClsPub.DB = Trim(dbname)
        ClsPub.curSV = Trim(Svname)
        ClsPub.curDB = Trim(dbname)
        ClsPub.RoleUsr = Trim(RName)
        ClsPub.RolePwd = Trim(RPSW)
        ClsPub.curName = UserName

        Dim ObjSL As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim SqlConn As SqlClient.SqlConnection
        SqlConn = OBJ.GetSqlDBconn
        ObjSL.UserName = UserName
        ObjSL.Password = ""
        ObjSL.RPW = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("RANDOM_PASSWORD_PLACEHOLDER", "MD5") ''//随机密码
        Dim UId As Integer = ObjSL.IsUserName(SqlConn)
        Dim Psw As String = ObjSL.UPW
        ' A zero UId means the name was not found. The lookup is then repeated as "Anyone" with
        ' the MD5 hash of an empty password, and that hash becomes the stored password.
        If UId = 0 Then
            ObjSL.UserName = "Anyone"
            ObjSL.Password = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
            UId = ObjSL.IsUserName(SqlConn)

            Psw = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
        End If
        SqlConn.Close()

        ' Writes the resolved id, name and password to the UserConn built above, together with a
        ' fixed display name.
        OBJ.UserUID = UId
        OBJ.UserName = UserName
        OBJ.UserPsw = Psw
        OBJ.UserCName = "来访者"
    End Sub

End Class
