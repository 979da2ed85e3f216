Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_P
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' Dialog page for choosing which fields make up the display description for category CID and the
''' given Kind, and which display style it uses. A normal request loads the stored setting and fills
''' the lists. A postback saves the client-built field list through Cls_PropDispInfo, then closes
''' the window.
''' </summary>
Public Class Property_Card_MuSie
    Inherits System.Web.UI.Page

    Protected WithEvents tdp1 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdp2 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents RbSv1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents RbSv2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents RbSv3 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents Rbon1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents Rbon2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents tBon1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents tBon3 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents tBon2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents tBon4 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton3 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents tBon5 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents trRt As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ListBZ As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents ListZH As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents ListBox1 As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents ListOF As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents butSubDel As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' ID of the loaded setting record, posted back so Page_Load can tell an update from an add; it
    ''' stays unset when no record was found.
    ''' </summary>
    Protected WithEvents sID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' CID that the loaded setting record belongs to, which can differ from the requested CID; it
    ''' is set to CID when no record exists.
    ''' </summary>
    Protected WithEvents sCID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents frmMuSie As Global.System.Web.UI.HtmlControls.HtmlForm

    Private clpub As New ClsPub
    Dim CID As Long
    Dim Kind As Short
    Private cnn As SqlConnection
    ''' <summary>
    ''' Carries CID, Operation, ID, Description and DefDisp into PropDispInfo, which either reads or
    ''' writes the setting depending on those values.
    ''' </summary>
    Private pdI As New ZaltaTro.ClTo_P.Cls_PropDispInfo

    ''' <summary>
    ''' An absolute expiry one second in the past plus no-cache headers make the browser fetch the
    ''' dialog again each time it opens.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' Fills ListZH with the fields already chosen in the record's Description. ListBZ gets the
    ''' standard fields not yet chosen, and ListOF gets the other fields not yet chosen. It also
    ''' sets the style radios from DefDisp and wires the client-side handlers. With an empty Rs,
    ''' only sCID is set, and every field is offered as available.
    ''' </summary>
    Private Sub rptName(ByVal Rs As DataTable)
        Dim strCZ As String = ""
        Dim i As Short
        Dim Ob As ListItem
        Dim arr() As String
        Dim tName As New ZaltaTro.ClToMod.Cls_ProName

        ' reshName is called once before the GetTName lookups below that label the standard
        ' fields.
        tName.reshName(Kind, CID, cnn, 0)
        If Rs.Rows.Count > 0 Then
            Me.butSubDel.Disabled = False
            sID.Value = Rs.Rows(0).Item("ID")
            sCID.Value = Rs.Rows(0).Item("CID")
            ' A DefDisp greater than zero means a custom style, and the row trRt holding the style
            ' radios is shown; zero means the default style.
            Me.Rbon2.Checked = IIf(CShort(Rs.Rows(0).Item("DefDisp")) > 0, True, False)
            If Rbon2.Checked Then
                Me.trRt.Style.Item("display") = ""
                ' Values 21 to 24 select tBon2 to tBon5; for example, 22 checks tBon3. The value
                ' 20, saved when tBon1 is checked, matches no case here, so no style radio is
                ' checked by this block.
                Select Case CShort(Rs.Rows(0).Item("DefDisp"))
                    Case 21
                        tBon2.Checked = True
                    Case 22
                        tBon3.Checked = True
                    Case 23
                        tBon4.Checked = True
                    Case 24
                        tBon5.Checked = True
                End Select
            Else
                Me.trRt.Style.Item("display") = "none"
            End If
            ' Wrapping the list in commas lets the later IndexOf(",name,") checks match whole
            ' names: "a,bc" becomes ",a,bc,", which contains ",bc," but not ",b,".
            strCZ = "," & Rs.Rows(0).Item("Description").ToString & ","

            arr = Rs.Rows(0).Item("Description").ToString.Split(New Char() {","c})
            For i = 0 To arr.Length - 1
                ' A name counts as standard when it occurs anywhere in the strWich(Kind) string;
                ' sPath gets a fixed label, and any other name is shown as-is.
                If Cls_ProName.strWich(Kind).IndexOf(arr(i)) > -1 Then
                    Ob = New Web.UI.WebControls.ListItem(tName.GetTName(arr(i), 2) & "-" & arr(i), arr(i))
                    Ob.Attributes.Add("class", "sfblue")
                    ListZH.Items.Add(Ob)
                ElseIf arr(i) = "sPath" Then
                    Ob = New Web.UI.WebControls.ListItem("分类路径-" & arr(i), arr(i))
                    Ob.Attributes.Add("class", "sfOlive")
                    ListZH.Items.Add(Ob)
                Else
                    Ob = New Web.UI.WebControls.ListItem(arr(i))
                    Ob.Attributes.Add("class", "sfgreen")
                    ListZH.Items.Add(Ob)
                End If
            Next

        Else
            Me.trRt.Style.Item("display") = "none"
            sCID.Value = CID
        End If

        ' When no record was loaded, strCZ is empty, so sPath is always offered.
        If strCZ.IndexOf("sPath") < 0 Then
            Ob = New Web.UI.WebControls.ListItem("分类路径-sPath", "sPath")
            Ob.Attributes.Add("class", "sfOlive")
            ListBZ.Items.Add(Ob)
        End If
        arr = Cls_ProName.strWich(Kind).Split(New Char() {","c})
        ' For Kind 0, the last three entries of the strWich list are left out; with ten entries, i
        ' runs from 0 to 6.
        For i = 0 To arr.Length - 1 - IIf(Kind = 0, 3, 0)
            If strCZ.IndexOf("," & arr(i) & ",") < 0 Then
                Ob = New Web.UI.WebControls.ListItem(tName.GetTName(arr(i), 2) & "-" & arr(i), arr(i))
                Ob.Attributes.Add("class", "sfblue")
                ListBZ.Items.Add(Ob)
            End If
        Next
        ' Extra fields defined for this CID are offered in ListOF unless the saved Description
        ' already contains them.
        Dim FD As New Cls_GetOtherField
        FD.CID = CID
        Dim Rs1 As DataTable = FD.GetOtherField(cnn)
        For i = 0 To Rs1.Rows.Count - 1
            If strCZ.IndexOf("," & Rs1.Rows(i).Item("Name").ToString & ",") < 0 Then
                Ob = New Web.UI.WebControls.ListItem(Rs1.Rows(i).Item("Name"))
                Ob.Attributes.Add("class", "sfgreen")
                ListOF.Items.Add(Ob)
            End If
        Next
        ' Rbon1 and Rbon2 show or hide the row of style radios on the client, so the style choices
        ' only appear for a custom style.
        Me.Rbon1.Attributes.Add("onclick", "javascript:Snod();trRt.style.display='none'")
        Me.Rbon2.Attributes.Add("onclick", "javascript:Snod();trRt.style.display=''")
        Me.tBon1.Attributes.Add("onclick", "javascript:Snod()")
        Me.tBon2.Attributes.Add("onclick", "javascript:Snod()")
        Me.tBon3.Attributes.Add("onclick", "javascript:Snod()")
        Me.tBon4.Attributes.Add("onclick", "javascript:Snod()")
        Me.tBon5.Attributes.Add("onclick", "javascript:Snod()")

        Me.ListBZ.Attributes.Add("onclick", "javascript:listclick(this)")
        Me.ListOF.Attributes.Add("onclick", "javascript:listclick(this)")
        Me.ListZH.Attributes.Add("onclick", "javascript:listclick(this)")

        ' Double-clicking an available list calls zhadd, and double-clicking the chosen list calls
        ' zhdel.
        Me.ListBZ.Attributes.Add("ondblclick", "javascript:zhadd()")
        Me.ListOF.Attributes.Add("ondblclick", "javascript:zhadd()")
        Me.ListZH.Attributes.Add("ondblclick", "javascript:zhdel()")
        Me.ListZH.Attributes.Add("onchange", "javascript:zhchange()")

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPageNoCache()
        ' The query values are converted implicitly to Long and Short, so a missing or non-numeric
        ' value throws here.
        CID = Request.QueryString("CID")
        Kind = Request.QueryString("Kind")

        cnn = clpub.cnQuatatix
        pdI.CID = CID
        If Me.Page.IsPostBack Then
            ' sItem is the chosen field list posted by the client; an empty value means the
            ' setting is deleted.
            Dim sItem As String = Request.Form("sItem")
            If sItem = "" Then
                pdI.Operation = "Delete"
                ' With RbSv1 checked, the delete targets the CID that owns the loaded record
                ' instead of the requested CID.
                If Me.RbSv1.Checked Then pdI.CID = CInt(sCID.Value)
            Else
                ' An Update is done only when a record was loaded and either RbSv1 is checked or
                ' the record belongs to this CID. Otherwise a new record is added for the
                ' requested CID. Example: CID 5, sCID 3 and RbSv2 checked give Add for CID 5.
                If CInt(sID.Value) > 0 Then
                    pdI.Operation = "Update"
                    If Me.RbSv1.Checked Or CInt(sCID.Value) = CID Then
                        pdI.ID = CInt(sID.Value)
                        pdI.CID = CInt(sCID.Value)
                    Else
                        pdI.Operation = "Add"
                    End If
                Else
                    pdI.Operation = "Add"
                End If
            End If
            pdI.Description = sItem
            If Me.Rbon2.Checked Then
                ' tBon1 to tBon4 map to 20 to 23, and anything else falls through to 24.
                pdI.DefDisp = IIf(Me.tBon1.Checked, 20, _
                                IIf(Me.tBon2.Checked, 21, _
                                IIf(Me.tBon3.Checked, 22, _
                                IIf(Me.tBon4.Checked, 23, 24))))
            Else
                pdI.DefDisp = 0
            End If
            pdI.PropDispInfo(cnn)
            ' Response.End stops the request before the final cnn.Close, so the connection is
            ' closed just before it.
            Response.Write("<script>window.returnValue='显示样式的修改下次显示时才有效!';window.close()</script>")
            cnn.Close()
            Response.End()
        Else

            ' No Operation has been set on this path, so the call runs with the object's default
            ' operation; Nothing is treated as a failed call, and the dialog shows an alert and
            ' closes.
            Dim Rs As DataTable = pdI.PropDispInfo(cnn)
            If Rs Is Nothing Then
                Response.Write("<script>alert('错误:可能没有存储过程PropDispInfo...');window.close()</script>")
                cnn.Close()
                Response.End()
            Else

                Dim MyGAP As New Cls_GetAllPath

                ' When the CID has no record of its own, GetDisp is tried. The record it returns
                ' may belong to another CID, which the sCID comparison below detects.
                If Rs.Rows.Count = 0 Then
                    pdI.Operation = "GetDisp"
                    Rs.Dispose()
                    Rs = pdI.PropDispInfo(cnn)
                End If
                ' rptName must run before the sCID check, because it is what sets sCID.
                rptName(Rs)
                MyGAP.CID = CID
                Dim mrq As HtmlGenericControl
                Dim Tmp As String = MyGAP.GetAllPath(cnn)
                ' Paths under 25 characters (21 for tdp2) are shown as plain text, and longer ones
                ' go inside a scrolling marquee.
                If Tmp.Length < 25 Then
                    tdp1.InnerText = Tmp
                Else
                    mrq = newMrq()
                    mrq.InnerText = Tmp
                    tdp1.Controls.Add(mrq)
                End If
                ' When the loaded record belongs to another CID, tdp2 shows that CID's path and
                ' RbSv1 is preselected. Otherwise RbSv1 is disabled and RbSv2 is selected.
                If sCID.Value <> CID Then
                    MyGAP.CID = CInt(sCID.Value)
                    RbSv1.Checked = True
                Else
                    MyGAP.CID = CID
                    RbSv1.Enabled = False
                    RbSv2.Checked = True
                End If
                Tmp = MyGAP.GetAllPath(cnn)
                If Tmp.Length < 21 Then
                    tdp2.InnerText = Tmp
                Else
                    mrq = newMrq()
                    mrq.InnerText = Tmp
                    tdp2.Controls.Add(mrq)
                End If
            End If

        End If

        cnn.Close()
    End Sub

    ''' <summary>
    ''' Builds a 16-pixel marquee that slides text upward and switches to continuous scrolling while
    ''' hovered; break-all lets long paths wrap inside it.
    ''' </summary>
    Private Function newMrq() As HtmlGenericControl
        Dim mrq As New HtmlGenericControl("MARQUEE")

        With mrq.Attributes
            .Item("behavior") = "slide"
            .Item("direction") = "up"
            .Item("height") = 16
            .Item("scrollamount") = 1
            .Item("scrollDelay") = 10
            .Add("onmouseover", "this.behavior='scroll'")
            .Add("onmouseout", "this.behavior='slide'")
        End With
        mrq.Style.Add("word-break", "break-all")
        Return mrq
    End Function


End Class
