Imports System.Data.SqlClient
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_G

Public Class Property_Card_MuFr
    Inherits System.Web.UI.Page

    Protected WithEvents tdp2 As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents RbSv1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RbSv2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RbSv3 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents dDownL As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ListBZ As System.Web.UI.WebControls.ListBox
    Protected WithEvents ListZH As System.Web.UI.WebControls.ListBox
    Protected WithEvents ListNA As System.Web.UI.WebControls.ListBox
    Protected WithEvents ListOF As System.Web.UI.WebControls.ListBox
    Protected WithEvents CheckBox1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents butSubDel As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents sID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents sCID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents frmMuSie As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Holds the database connection used by every call in Page_Load; it is opened by
    ''' clpub.cnQuatatix and closed in Page_Load's Finally block.
    ''' </summary>
    Dim clpub As New ClsPub

    Dim CID As Long
    Dim Kind As Short

    Dim cnn As SqlConnection
    ''' <summary>
    ''' Holds one parameter object that is reused for every PropDispInfo call in a request. Fields
    ''' set in one step, such as Description, DefDisp or FieldName, are still set when the later
    ''' "GetDisp" call runs.
    ''' </summary>
    Dim pdI As New ZaltaTro.ClTo_P.Cls_PropDispInfo

    ''' <summary>
    ''' Sets an expiry time in the past and sends no-cache headers, so the browser fetches the card
    ''' again after each change instead of showing an old copy.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    ''' <summary>
    ''' Fills four lists from the first row of Rs: ListZH and ListNA hold the chosen fields and
    ''' their display names, ListBZ holds the unused system fields and ListOF holds the unused extra
    ''' fields. It also sets the hidden IDs and the save-mode radio buttons.
    ''' </summary>
    Sub rptName(ByVal Rs As DataTable)
        Dim ProNameC As New Cls_ProName

        Dim Is_txtUse As Boolean
        Dim GetOtherFieldc As Cls_GetOtherField

        Dim classN As String = ""

        Dim itmp As Short
        Dim item As ListItem

        '===尝试在ZaltaTro.dll中共用名词的获取
        Is_txtUse = ProNameC.reshName(Kind, CID, cnn, 2)

        ' A row means a saved layout exists, so editing and deleting are allowed. With no row,
        ' only "new" (RbSv3) can be chosen, and sCID falls back to the CID from the query string.
        If Rs.Rows.Count > 0 Then
            Me.butSubDel.Disabled = False

            Me.sID.Value = Rs.Rows(0)("ID")
            Me.sCID.Value = Rs.Rows(0)("CID")
            ' Maps the stored DefDisp code to a dropdown position, for example 21 to index 2 and
            ' 32 to index 7. Any other code leaves the dropdown's selection as it was.
            Select Case CShort(Rs.Rows(0)("DefDisp"))
                Case 0
                    Me.dDownL.SelectedIndex = 0
                Case 20
                    Me.dDownL.SelectedIndex = 1
                Case 21
                    Me.dDownL.SelectedIndex = 2
                Case 22
                    Me.dDownL.SelectedIndex = 3
                Case 23
                    Me.dDownL.SelectedIndex = 4
                Case 24
                    Me.dDownL.SelectedIndex = 5
                Case 31
                    Me.dDownL.SelectedIndex = 6
                Case 32
                    Me.dDownL.SelectedIndex = 7
            End Select

            Dim Fld() As String = Rs.Rows(0)("FieldName").ToString.Split(",")
            Dim sDispName() As String = Rs.Rows(0)("DispName").ToString.Split(",") '显示名称

            For itmp = 0 To Fld.Length - 1
                '将非可视字段转化为可视字段,并显示出来.
                If Cls_ProName.strWich(Kind).IndexOf(Fld(itmp)) > -1 Then
                    item = New ListItem(ProNameC.GetTName(Fld(itmp), 2) & "-" & Fld(itmp), Fld(itmp))
                    classN = "sfblue"
                ElseIf Fld(itmp) = "sPath" Then
                    item = New ListItem("分类路径" & "-" & Fld(itmp), Fld(itmp))
                    classN = "sfOlive"
                Else

                    item = New ListItem(Fld(itmp))
                    classN = "sfgreen"

                End If

                item.Attributes.Add("class", classN)
                Me.ListZH.Items.Add(item)

                ' Display names line up with fields only when both comma lists have the same
                ' length. Otherwise the label falls back to the text before the first "-" of the
                ' ListZH entry, which is the whole name for a green field.
                If sDispName.Length = Fld.Length Then
                    item = New ListItem(ProNameC.GetTName(sDispName(itmp), 2), Fld(itmp))
                Else
                    item = New ListItem(item.Text.Split("-")(0))
                End If
                item.Attributes.Add("class", classN)
                Me.ListNA.Items.Add(item)

            Next
            ' From here on classN holds the saved field list wrapped in commas, for example
            ' ",a,sPath,b,". A check for ",x," then matches only whole field names. When there is
            ' no row, classN stays empty, so every field counts as unused.
            classN = "," & Rs.Rows(0)("FieldName").ToString & ","

            Me.RbSv1.Enabled = True
            Me.RbSv2.Enabled = True

            Me.RbSv1.Checked = True
            Me.RbSv2.Checked = False
            Me.RbSv3.Checked = False

        Else
            Me.sCID.Value = CStr(CID)

            Me.dDownL.SelectedIndex = 0
            Me.RbSv1.Enabled = False
            Me.RbSv2.Enabled = False
            Me.RbSv1.Checked = False
            Me.RbSv2.Checked = False
            Me.RbSv3.Checked = True


        End If
        '==添加一个额外的,制表路径
        If classN.IndexOf("sPath") < 0 Then
            item = New ListItem("分类路径" & "-" & "sPath", "sPath")
            item.Attributes.Add("lang", "分类路径")
            item.Attributes.Add("class", "sfOlive")
            Me.ListBZ.Items.Add(item)
        End If

        Dim Fld2() As String = Cls_ProName.strWich(Kind).Split(",") '这里没有最后加"，"
        ' When Kind is 0, the last three system fields are skipped; with 10 entries, only indices
        ' 0 to 6 are offered. The "lang" attribute holds the bare label for the client script.
        For itmp = 0 To Fld2.Length - 1 - IIf(Kind = 0, 3, 0)
            If classN.IndexOf("," & Fld2(itmp) & ",") < 0 Then
                item = New ListItem(ProNameC.GetTName(Fld2(itmp), 2) & "-" & Fld2(itmp), Fld2(itmp))
                item.Attributes.Add("lang", item.Text.Split("-")(0))
                item.Attributes.Add("class", "sfblue")
                Me.ListBZ.Items.Add(item)
            End If
        Next
        '获取可传加(非系统)的字段
        '=新方法,仅需一步完成
        GetOtherFieldc = New Cls_GetOtherField
        GetOtherFieldc.CID = CID
        Dim or_Ot As DataTable = GetOtherFieldc.GetOtherField(Me.cnn)
        ' Extra fields that are already part of the saved layout are left out, so each field
        ' appears either in ListZH or in one of the source lists, never both.
        For itmp = 0 To or_Ot.Rows.Count - 1

            If classN.IndexOf("," & or_Ot.Rows(itmp)("Name") & ",") < 0 Then

                item = New ListItem(or_Ot.Rows(itmp)("Name"))
                item.Attributes.Add("lang", item.Text)
                item.Attributes.Add("class", "sfgreen")

                Me.ListOF.Items.Add(item)

            End If

        Next

        '========================事件加载
        ListBZ.Attributes.Add("onclick", "javascript:listclick(this)")
        ListOF.Attributes.Add("onclick", "javascript:listclick(this)")
        ListZH.Attributes.Add("onclick", "javascript:listclick(this)")
        ListNA.Attributes.Add("onclick", "javascript:listclick(this)")

        ListBZ.Attributes.Add("ondblclick", "javascript:zhadd()")
        ListOF.Attributes.Add("ondblclick", "javascript:zhadd()")

        ListZH.Attributes.Add("ondblclick", "javascript:zhdel()")
        ListZH.Attributes.Add("onchange", "javascript:zhchange()")

        ListNA.Attributes.Add("ondblclick", "javascript:zhdel()")
        ListNA.Attributes.Add("onchange", "javascript:zhchange()")

        dDownL.Attributes.Add("onchange", "javascript:Snod()")

    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetPageNoCache()

        ' CID and Kind come from the query string on every request, including postbacks. They pick
        ' the category being edited and its system field set.
        CID = Request.QueryString("CID")
        Kind = Request.QueryString("Kind")

        cnn = clpub.cnQuatatix
        Try

        ' Posted values, such as the dropdown, sID and sCID, are read here before rptName
        ' overwrites those controls further down.
        If Me.IsPostBack Then

            '=======类型描述
            pdI.DefDisp = dDownL.SelectedValue

            ' An empty sItem means delete, keyed by the hidden row ID.
            If Request.Form("sItem") = "" Then
                '=类型为删除
                pdI.Operation = "Delete"
                pdI.ID = sID.Value
                pdI.PropDispInfo(cnn)
            ElseIf Request.Form("sItem").IndexOf("Rb_") = 0 Then
                Select Case Request.Form("sItem")
                    Case "Rb_file" : pdI.Description = "." '文件#File，文件夹#Folder，文档归档#Archive，子制表#SubTable 
                    Case "Rb_Archive" : pdI.Description = "#Archive" '文件#File，文件夹#Folder，文档归档#Archive，子制表#SubTable ()
                    Case "Rb_folder" : pdI.Description = "#Folder"
                    Case "Rb_catelog" : pdI.Description = "#" '制表
                End Select
            Else

                '===字段信息
                pdI.FieldName = Request.Form("sItem").Split("$")(0)
                pdI.DispName = Request.Form("sItem").Split("$")(1)
                pdI.SorO = IIf(CheckBox1.Checked, 1, 0)

                If Request.Form("RbS") = "RbSv1" Then
                    '修改操作
                    pdI.Operation = "Update"

                    pdI.ID = sID.Value '原来用的是CID.Value来触发,现改用ID自动编号作为关键字触发

                    '=========这是必要的,没有设置,所在的属性为0,
                    '=========计算机系统非常极度不安全,根据客户需要设计的,切记.对信息一定要强校
                    pdI.CID = CInt(sCID.Value)

                    pdI.PropDispInfo(cnn)

                Else '=类型为新建与另存(新增)
                    pdI.Operation = "Add"
                    If Request.Form("RbS") = "RbSv2" Then
                        pdI.CID = CInt(sCID.Value)
                    Else
                        pdI.CID = CID
                    End If

                    Dim RS1 As DataTable
                    RS1 = pdI.PropDispInfo(cnn)
                    If RS1.Rows.Count = 0 Then
                        Response.Write("<script>alert('新建失败，已存在该自定义属性方式，你只能修改或者重新选取另一方式再执行新建！')</script>")
                    End If
                End If
            End If
        Else
            Select Case Request.QueryString("tType")
                Case "Rb_file" : pdI.Description = "." '文件#File，文件夹#Folder，文档归档#Archive，子制表#SubTable 
                Case "Rb_Archive" : pdI.Description = "#Archive" '文件#File，文件夹#Folder，文档归档#Archive，子制表#SubTable ()
                Case "Rb_folder" : pdI.Description = "#Folder"
                Case "Rb_catelog" : pdI.Description = "#" '制表
            End Select

        End If

        '===列出所有字段信息
        pdI.Operation = "GetDisp"
        pdI.CID = CID
        pdI.ID = 0

        Dim RSN As DataTable
        RSN = pdI.PropDispInfo(cnn)
        If RSN Is Nothing Then
            Response.Write("<script>alert('错误:可能没有存储过程PropDispInfo...');window.close()</script>")
            ' Response.End stops the request at this point, but the Finally block still closes the
            ' connection.
            Response.End()
        Else
            '==获取显示目前选择字段的分类名称
            Dim AllpathC As New Cls_GetAllPath

            rptName(RSN)

            ' This must follow rptName, because rptName sets sCID from the row's CID or from the
            ' query CID.
            AllpathC.CID = CInt(sCID.Value)
            Dim strAllPath As String = AllpathC.GetAllPath(cnn)

            ' Paths of 30 bytes or more go into a scrolling marquee so the narrow cell does not
            ' overflow.
            If GetStrLen(strAllPath) < 30 Then
                Me.tdp2.InnerText = strAllPath
            Else
                Dim realMrq As System.Web.UI.HtmlControls.HtmlGenericControl = newMrq()
                realMrq.InnerText = strAllPath
                Me.tdp2.Controls.Add(realMrq)
            End If
        End If
        Finally
            cnn.Close()
        End Try
        ' View state is turned off because rptName refills all the lists on every request.
        Me.EnableViewState = False
    End Sub
    ''' <summary>
    ''' Builds a marquee 16 pixels high that slides up once and switches to continuous scrolling
    ''' while the mouse is over it; "break-all" lets long paths wrap anywhere.
    ''' </summary>
    Private Function newMrq() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim rtn As New System.Web.UI.HtmlControls.HtmlGenericControl("MARQUEE")
        With rtn.Attributes
            .Item("behavior") = "slide"
            .Item("direction") = "up"
            .Item("height") = 16
            .Item("scrollamount") = 1
            .Item("scrollDelay") = 10
            .Add("onmouseover", "this.behavior='scroll'")
            .Add("onmouseout", "this.behavior='slide'")
        End With
        rtn.Style.Add("word-break", "break-all")
        Return rtn
    End Function

    ''' <summary>
    ''' Counts bytes in the system's default encoding instead of characters. Under a code page where
    ''' each Chinese character takes two bytes, 15 Chinese characters measure 30, which is long
    ''' enough for the marquee.
    ''' </summary>
    Private Function GetStrLen(ByVal str As String) As Short
        Return System.Text.Encoding.Default.GetBytes(str).Length
    End Function
End Class
