Imports System.Data.SqlClient
Imports System.Web

Class UserManager_ViewPerson
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by every method in the page: Getcnn creates it on first use, and the Finally block in
    ''' Page_Load closes it.
    ''' </summary>
    Dim cnn As SqlConnection
    ''' <summary>
    ''' Holds whichever query result is current. Each consumer disposes it before the field is
    ''' reassigned to the next query.
    ''' </summary>
    Dim rs As DataTable
    ''' <summary>
    ''' In resh this holds the rightid value. In the del branch it holds the DropUser result.
    ''' </summary>
    Dim tempii As Integer

    ''' <summary>
    ''' The parameter is ByRef, so the assignment reaches the caller's field. A new connection is
    ''' made only while the field is Nothing, so repeated calls within one request reuse one
    ''' connection.
    ''' </summary>
    Private Sub Getcnn(ByRef cnn As SqlConnection)
        If cnn Is Nothing Then
            Dim cnpub As New ClsPub()
            cnn = cnpub.cnQuatatix
        End If
    End Sub
    ''' <summary>
    ''' The value goes inside a single-quoted JavaScript string in an onclick attribute. Replacing
    ''' any remaining apostrophe with %27 keeps it from ending that string, so O'Neil becomes
    ''' O%27Neil.
    ''' </summary>
    Private Function JsUrl(ByVal v As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(v)).Replace("'", "%27")
    End Function

    ''' <summary>
    ''' Fills the page for one uid in two shapes. When Ismember is 0, the row is treated as a person
    ''' and a second query supplies details and a photo. Otherwise it is a group, and the caption
    ''' cells are relabelled to show the first row's own columns.
    ''' </summary>
    Private Sub resh(ByVal uid As Integer)
        Call Getcnn(cnn)
        Dim clsob As New ZaltaTro.ClTo_G.Cls_GetUsers
        clsob.Mode = uid
        rs = clsob.GetUsers(cnn)
        Dim tempcid As Integer

        If Not (rs Is Nothing) Then
            Dim darr As DataRow
            ' Only the first row is read. A non-Nothing result is assumed to have at least one
            ' row.
            darr = rs.Rows(0)
            tempii = IIf(IsDBNull(darr.Item("rightid")), 0, darr.Item("rightid"))
            ' A null or 0 rightid clears the checkbox and selects the last cmdMj item, which is
            ' also the default set in Page_Load. Because the update branch posts 0 when the box is
            ' unchecked, the round trip stays consistent.
            If (tempii = 0) Then
                Me.tCheck.Checked = False
                Me.cmdMj.SelectedIndex = Me.cmdMj.Items.Count - 1
                Me.cmdMj.Enabled = False
            Else
                Me.tCheck.Checked = True
                ' The value must match one of the MjID values bound in Page_Load.
                Me.cmdMj.SelectedValue = tempii
                Me.cmdMj.Enabled = True
            End If

            If (darr.Item("Ismember") = 0) Then
                LabType.Text = "用户"
                ' The table is disposed, but darr keeps the row. Its Name is still read for the
                ' button scripts below.
                rs.Dispose()

                Dim clsob2 As New ZaltaTro.ClTo_G.Cls_GetRegUser
                clsob2.UID = uid
                rs = clsob2.GetRegUser(cnn)
                If Not (rs Is Nothing) Then
                    Dim darr2 As DataRow = rs.Rows(0)
                    Dim cid As Int64 = CLng(rs.Rows(0)("CID"))
                    ' A CID of 0 hides Button1. Any other CID is inserted as a number into its
                    ' dialog URL, and Math.random is appended.
                    If (cid = 0) Then
                        Me.Button1.Visible = False
                    Else
                        Me.Button1.Visible = True
                        Me.Button1.Attributes.Add("onclick", " fGhzw('../MisFrame/HtmlFile.aspx?Title='+escape('个人感言编辑')+'&cid=" & cid & "&XType=usm&'+Math.random(),540,470);")
                    End If

                    Me.LabUserCName.Text = IIf(IsDBNull(darr2.Item("UserCName")), "", darr2.Item("UserCName"))
                    Me.LabXingBie.Text = IIf(IsDBNull(darr2.Item("XingBie")), "", darr2.Item("XingBie"))
                    Me.LabDRZW.Text = IIf(IsDBNull(darr2.Item("DRZW")), "", darr2.Item("DRZW"))
                    Me.LabSZBM.Text = IIf(IsDBNull(darr2.Item("SZBM")), "", darr2.Item("SZBM"))
                    Me.LabGZDW.Text = IIf(IsDBNull(darr2.Item("GZDW")), "", darr2.Item("GZDW"))
                    Me.LabYDDH.Text = IIf(IsDBNull(darr2.Item("YDDH")), "", darr2.Item("YDDH"))
                    Me.LabDWDZ.Text = IIf(IsDBNull(darr2.Item("DWDZ")), "", darr2.Item("DWDZ"))
                    ' If the second query returns Nothing, tempcid stays 0. That later routes
                    ' butPhoto to the alert instead of the photo dialog.
                    tempcid = darr2.Item("CID")
                    Me.cmdYl.Enabled = True
                    If IsDBNull(darr2.Item("AllowSize")) Then
                        Me.cmdYl.SelectedIndex = 0
                    Else
                        ' Integer division by 2^30 turns the stored size into a list index. For
                        ' example, 3221225472 \ 1073741824 = 3, so the fourth item is selected;
                        ' that index must exist in cmdYl.
                        Me.cmdYl.SelectedIndex = CLng(darr2.Item("AllowSize")) \ 1073741824
                    End If
                    darr2 = Nothing
                    rs.Dispose()

                    ' The photo is looked up only for a positive CID. ImageUrl changes only when
                    ' Files_Ext returns at least one row for ID 1; otherwise PhoImage keeps its
                    ' markup value.
                    If (tempcid > 0) Then
                        Dim fm0 As New ZaltaTro.ClTo_G.Cls_GetFileContent
                        fm0.CID = tempcid
                        fm0.ID = 1
                        fm0.TableName = "Files_Ext"

                        rs = fm0.GetFileContent(cnn)
                        If Not (rs Is Nothing) Then
                            If rs.Rows.Count > 0 Then
                                Me.PhoImage.ImageUrl = "../File/ReadFile.aspx?CID=" & tempcid & "&Sequence=1"
                            End If
                            rs.Dispose()
                        End If
                    End If
                End If

                ' UID is numeric and concatenated directly. Name passes through JsUrl because it
                ' is free text inside the quoted script.
                butUpdate.Attributes.Add("onclick", "javascript:fGhzw('ChMeg.aspx?UID=" & uid & "&UName=" & JsUrl(darr("Name")) & "',660,740)")
                Me.butPhoto.Disabled = False
                Me.butMima.Disabled = False
                If (tempcid > 0) Then
                    butPhoto.Attributes.Add("onclick", "javascript:fGhzw('../File/ExchangeZW.aspx?TypeX=Files_Pic&ItemID=" & tempcid & "&BatchX=0&SequenceX=1',430,300)")
                Else
                    butPhoto.Attributes.Add("onclick", "javascript:alert('非组织用户不用引入照片！')")
                End If
                butMima.Attributes.Add("onclick", "javascript:fGhzw('PswSet.aspx?UID=" & uid & "&UName=" & JsUrl(darr("Name")) & "',260,210)")
            Else
                LabType.Text = "组"

                ' With view state off, the relabelled captions last for this response only. A
                ' later postback that shows a person gets the markup captions again, which the
                ' person path never resets.
                TDUserCName.EnableViewState = False
                Me.TDUserCName.InnerHtml = " 注册名"
                Me.LabUserCName.Text = IIf(IsDBNull(darr("Name")), "", darr("Name"))

                TDXingBie.EnableViewState = False
                Me.TDXingBie.InnerText = " 中文名"
                Me.LabXingBie.Text = IIf(IsDBNull(darr("CName")), "", darr("CName"))

                TDDRZW.EnableViewState = False
                Me.TDDRZW.InnerText = " 地址"
                Me.LabDRZW.Text = IIf(IsDBNull(darr("Address")), "", darr("Address"))

                TDSZBM.EnableViewState = False
                Me.TDSZBM.InnerText = " 邮编"
                Me.LabSZBM.Text = IIf(IsDBNull(darr("Zip")), "", darr("Zip"))

                TDGZDW.EnableViewState = False
                Me.TDGZDW.InnerText = " 电话"
                Me.LabGZDW.Text = IIf(IsDBNull(darr("Tel")), "", darr("Tel"))

                TDYDDH.EnableViewState = False
                Me.TDYDDH.InnerText = " Email地址"
                Me.LabYDDH.Text = IIf(IsDBNull(darr("EMail")), "", darr("EMail"))

                TDDWDZ.EnableViewState = False
                Me.TDDWDZ.InnerText = " 说明"
                Me.LabDWDZ.Text = IIf(IsDBNull(darr("Description")), "", darr("Description"))

                rs.Dispose()
                ' Groups have no size setting, so cmdYl is forced to index 0 and locked.
                Me.cmdYl.SelectedIndex = 0
                Me.cmdYl.Enabled = False
                Me.butUpdate.Attributes.Add("onclick", "javascript:fGhzw('usergroup.aspx?UID=" & uid & "&Usrn=" & JsUrl(LabUserCName.Text) & "&action=2',470,340)")
                Me.butPhoto.Disabled = True
                Me.butMima.Disabled = True
            End If
            darr = Nothing
        End If
        ' Setting the hidden mode here means the next submit of the form runs the updata branch of
        ' Page_Load.
        Me.XType.Value = "updata"
    End Sub

    ''' <summary>
    ''' On the first request, cmdMj is bound and the mode and uid are copied from the query string
    ''' into the hidden fields. On every request, including postbacks that carry those fields back,
    ''' the work is dispatched on XType. The connection is closed in Finally; with no Catch, any
    ''' exception still propagates.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
        If Not Page.IsPostBack Then
            Call Getcnn(cnn)

            Dim mjcls As New ZaltaTro.ClTo_G.Cls_GetMj
            rs = mjcls.GetMj(cnn)
            ' The expression column joins the two fields for display, so MjID 3 with Name Admin
            ' shows as "3-Admin", while the value stays MjID.
            rs.Columns.Add("tText", GetType(String), "MjID + '-' + Name")
            With cmdMj
                .DataSource = rs
                .DataTextField = "tText"
                .DataValueField = "MjID"
                .DataBind()
                .SelectedIndex = .Items.Count - 1
            End With
            Me.XType.Value = Request.QueryString.Item("XType")
            Me.XUID.Value = Request.QueryString.Item("XUID")
        End If
        Select Case Me.XType.Value
            Case "selitem"
                ' With no uid to show, the editing controls are disabled or hidden and the form is
                ' disabled.
                If Me.XUID.Value = "" Then
                    butPhoto.Disabled = True
                    butMima.Disabled = True
                    butUpdate.Disabled = True
                    cmdMj.Visible = False
                    cmdYl.Visible = False
                    Me.Page.Form.Disabled = True
                Else
                    Call resh(CInt(Me.XUID.Value))
                End If
            ' Two UpdateUser calls are made on one object. The first sends Address "SUPERFIND"
            ' with Pw; the second, made only if the first returned a table, sends "AllSize" with
            ' Zip. Only when both succeed is the page reloaded through resh.
            Case "updata"
                Call Getcnn(cnn)
                Dim updat As New ZaltaTro.ClTo_U.Cls_UpdateUser
                updat.Uid = CInt(Me.XUID.Value)
                updat.Address = "SUPERFIND"
                ' The checkbox field is posted as "on" when ticked and is absent when not.
                ' Unticked therefore sends 0, the same value resh reads as unchecked.
                updat.Pw = IIf(Request.Form.Item("tCheck") = "on", cmdMj.SelectedValue, 0)

                rs = updat.UpdateUser(cnn)
                If (rs Is Nothing) Then
                    Response.Write("<script>alert('修改失败！')</script>")
                Else
                    rs.Dispose()
                    updat.Address = "AllSize"
                    ' The chosen cmdYl value is the list value, not the index that resh computed.
                    updat.Zip = Me.cmdYl.SelectedValue
                    rs = updat.UpdateUser(cnn)
                    If (rs Is Nothing) Then
                        Response.Write("<script>alert('修改失败！')</script>")
                    Else
                        rs.Dispose()
                        Response.Write("<script>alert('修改用户信息成功！')</script>")
                        Call resh(CInt(Me.XUID.Value))
                    End If
                End If
            Case "del"
                ' XUID is read as "shown-deleted". For "12-34", uid 34 is the deletion target and
                ' uid 12 is shown afterwards. A value without a dash does nothing.
                Dim darr() As String = Me.XUID.Value.Split("-")
                If (darr.Length > 1) Then
                    Call Getcnn(cnn)
                    Dim clsob As New ZaltaTro.ClTo_D.Cls_DropUser
                    Dim ouid As Integer = CInt(darr(1))
                    clsob.Uid = ouid
                    ' When OperationUid equals the target uid, the deletion is refused and resh
                    ' shows that uid instead.
                    If clsob.OperationUid = clsob.Uid Then
                        Response.Write("<script>alert('你不能删除你当前使用的账号!')</script>")
                        '不能删除自己
                        Call resh(clsob.OperationUid)
                    Else
                        ' The page is refilled for the uid to show before DropUser runs, so the
                        ' display does not depend on the deletion result.
                        Me.XUID.Value = darr(0)
                        If Me.XUID.Value = "" Then
                            butPhoto.Disabled = True
                            butMima.Disabled = True
                            butUpdate.Disabled = True
                            cmdMj.Visible = False
                            cmdYl.Visible = False
                            Me.Page.Form.Disabled = True
                        Else
                            Call resh(CInt(Me.XUID.Value))
                        End If

                        tempii = clsob.DropUser(cnn)
                        ' A nonzero DropUser result is taken as success. The parent window's
                        ' DelItem then receives the deleted uid followed by the shown uid.
                        If Not (tempii = 0) Then Response.Write("<script>window.parent.DelItem('" & darr(1) & "','" & darr(0) & "')</script>")
                    End If
                End If
        End Select
        Finally
            ' The connection is closed only if Getcnn created one during this request, and it is
            ' closed whether or not an exception was thrown.
            If Not (cnn Is Nothing) Then cnn.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Each TD cell is a caption that resh relabels for groups, paired with the Lab label that
    ''' follows it.
    ''' </summary>
    Protected WithEvents TDUserCName As System.Web.UI.HtmlControls.HtmlTableCell

    Protected WithEvents LabUserCName As System.Web.UI.WebControls.Label

    Protected WithEvents PhoImage As System.Web.UI.WebControls.Image

    Protected WithEvents TDXingBie As System.Web.UI.HtmlControls.HtmlTableCell

    Protected WithEvents LabXingBie As System.Web.UI.WebControls.Label

    Protected WithEvents TDDRZW As System.Web.UI.HtmlControls.HtmlTableCell

    Protected WithEvents LabDRZW As System.Web.UI.WebControls.Label

    Protected WithEvents TDSZBM As System.Web.UI.HtmlControls.HtmlTableCell

    Protected WithEvents LabSZBM As System.Web.UI.WebControls.Label

    Protected WithEvents TDGZDW As System.Web.UI.HtmlControls.HtmlTableCell

    Protected WithEvents LabGZDW As System.Web.UI.WebControls.Label

    Protected WithEvents TDYDDH As System.Web.UI.HtmlControls.HtmlTableCell

    Protected WithEvents LabYDDH As System.Web.UI.WebControls.Label

    Protected WithEvents TDDWDZ As System.Web.UI.HtmlControls.HtmlTableCell

    Protected WithEvents LabDWDZ As System.Web.UI.WebControls.Label

    Protected WithEvents LabType As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Its posted state is read straight from Request.Form in the update branch, not from this
    ''' control.
    ''' </summary>
    Protected WithEvents tCheck As System.Web.UI.HtmlControls.HtmlInputCheckBox

    Protected WithEvents cmdMj As System.Web.UI.WebControls.DropDownList

    Protected WithEvents cmdYl As System.Web.UI.WebControls.DropDownList

    Protected WithEvents butUpdate As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents butMima As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents butPhoto As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Together with XUID, this hidden field carries the mode and uid between requests.
    ''' </summary>
    Protected WithEvents XType As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents XUID As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents FrmAddUser As System.Web.UI.HtmlControls.HtmlForm

End Class
