' Lists the reports available for one ID and lets the user choose one to print. Page_Load reads
' the ID and builds the DataGrid columns in code. It then fills the grid from cRPT.GetRpt and
' wires the submit button to the client-side SubPrint function. dgFlist_ItemDataBound hides the
' IDx column on each row and sends that value to the client-side selclick function when a row is
' clicked.
Imports System.Web.UI.WebControls

Public Class Print_TbPrint
    Inherits System.Web.UI.Page

    Protected WithEvents dgFlist As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Rb1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents Rb2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents nowCheck As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents ButSubmit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents InIDx As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim PID As Integer
    Protected isTV As String
    Dim clPub As New ClsPub
    Dim cRPT As New ZaltaTro.ClTo_G.Cls_GetRpt
    Dim CIDS As String

    Private Sub SetPageNoCache()
        ' Sets expiry one second in the past, plus no-cache headers, so the browser reloads the
        ' report list each time.
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        Call SetPageNoCache()
        ' A missing PID parameter converts to 0. Non-numeric text makes the conversion throw.
        PID = Request.QueryString("PID")
        ' For example, with CIDS "12,7" the fallback ID is 12.
        If PID = 0 AndAlso Not String.IsNullOrEmpty(CIDS) Then PID = CIDS.Split(",")(0)

        ' This must run after the fallback above, so that the final PID is embedded in the script.
        ButSubmit.Attributes.Add("onclick", "javascript:SubPrint('" + ClsPub.SV + "','" + ClsPub.DB + "'," + CStr(ClsPub.OperationUid) + "," + CStr(PID) + ")")
        isTV = Request.QueryString("IsTV")

        If isTV = "true" Then
            Rb1.Enabled = False
            Rb2.Checked = True
            nowCheck.Enabled = False
        End If

        Dim tbSql As DataTable
        Dim intI As Int16
        Dim tbC As String()
        Dim dg As BoundColumn, tbW As String()
        ' CID must be set before GetRpt is called.
        cRPT.CID = Me.PID
        cRPT.Tag = ""   ''"" ""為所有資料,參看附件1
        tbSql = cRPT.GetRpt(clPub.cnQuatatix)
        If Not tbSql Is Nothing Then

            ' tbC and tbW are matched by index. IDx gets width 0 because its cell is hidden during
            ' binding.
            tbC = New String() {"RptName", "Tag", "Description", "IDx"}
            tbW = New String() {"50%", "20%", "30%", "0"}

            For intI = 0 To CShort(tbC.Length - 1)
                dg = New BoundColumn : dg.DataField = tbC(intI) : dg.ItemStyle.Width = New Unit(tbW(intI))
                dgFlist.Columns.Add(dg)
            Next
            dgFlist.DataSource = tbSql : dgFlist.DataBind()
            ' The default selection is set only on first load, so a postback does not overwrite
            ' the row chosen on the client.
            If Not Page.IsPostBack Then
                If tbSql.Rows.Count > 0 Then
                    InIDx.Value = tbSql.Rows(0).Item("IDx")
                    ButSubmit.Disabled = False
                End If
            End If

            tbSql.Dispose()
        End If
        clPub.cnQuatatix.Close()
    End Sub

    Private Sub dgFlist_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgFlist.ItemDataBound
        ' This runs before the item-type check, so the header cell of IDx is hidden too.
        e.Item.Cells(3).Style.Add("display", "none")   '隐藏IDx列
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then

            e.Item.Cells(0).Text = "<img src='../Control/RightMenu/images/rightico_17.gif'  width='16' height='16'>" + e.Item.Cells(0).Text

            ' The row's previous colour is kept in the page-global currentcolcr so that onmouseout
            ' can restore it.
            e.Item.Attributes.Add("onmouseover", "currentcolcr=this.style.backgroundColor;if(currentcolcr!='inactivecaptiontext')this.style.backgroundColor='ThreeDLightShadow';this.style.cursor='hand';")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolcr")
            ' The IDx cell text is passed unquoted, as a numeric argument.
            e.Item.Attributes.Add("onclick", "javascript:selclick(" + e.Item.Cells(3).Text + ")")
        End If
    End Sub

End Class
