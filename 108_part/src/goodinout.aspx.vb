Imports System.Data.SqlClient
Imports System.Web

''' <summary>
''' Code-behind for a dialog page that records a goods-in (进货) or goods-out (领用) entry for one
''' catalog item, then pushes the new totals into the opener's frames and closes itself.
''' </summary>
Public Class Property_GoodInOut
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents txtTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSubject As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAuthor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TDday As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents txtFileDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents TDpes As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents txtGetPerson As System.Web.UI.WebControls.TextBox
    Protected WithEvents TDnum As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents txtNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents RangeValidator1 As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents txtDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents butSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents FormGIO As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Read from the query string on every request, postbacks included, so the click handler sees
    ''' the same item and mode as the first load.
    ''' </summary>
    Dim CID As Integer
    Protected Card As String

    ''' <summary>
    ''' An expiry in the past plus no-cache headers make the browser fetch the page again instead of
    ''' reusing a cached copy.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CID = Request.QueryString("CID")
        ' Only "JK" selects 进货; any other value, or none, falls back to 领用.
        Card = IIf(Request.QueryString("Card") = "JK", "进货", "领用")
        ' In 进货 mode the receiving-person row is hidden and the labels are changed; 领用 keeps the
        ' labels from the markup.
        If Card = "进货" Then
            TDday.InnerText = "进货日期："
            TDpes.Visible = False
            txtGetPerson.Visible = False
            TDnum.InnerText = "进货数量："
        End If
        butSubmit.Attributes.Add("class", "forbutton")
        txtUserName.Text = HttpContext.Current.Session("cur_CName")
        ' The current time is filled in only on first load, so a date the user edits survives the
        ' postback.
        If Not IsPostBack Then
            txtFileDate.Text = Now()
        End If
    End Sub

    Protected Sub butSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        Dim ClsPub As New ClsPub
        Dim cn As SqlConnection = ClsPub.cnQuatatix
        Try

        ' Card was set again in Page_Load, which runs before this click event, so the branch
        ' matches the query string.
        If Card = "进货" Then
            Dim GoodsIn As New ZaltaTro.ClTo_A.Cls_AddGoodsIn
            With GoodsIn
                .CID = CID
                .InDate = txtFileDate.Text
                .Officer = txtUserName.Text
                .Quantity = txtNum.Text
                .Description = txtDescription.Text
                .AddGoodsIn(cn)
            End With
        ElseIf Card = "领用" Then
            Dim GoodsOut As New ZaltaTro.ClTo_A.Cls_AddGoodsOut
            With GoodsOut
                .CID = CID
                .Quantity = txtNum.Text
                .Officer = txtUserName.Text
                .OutDate = txtFileDate.Text
                .Description = txtDescription.Text
                .GoodsUser = txtGetPerson.Text
                .AddGoodsOut(cn)
            End With
        End If


        ' The catalog row is read again after the insert so the opener shows the updated totals.
        ClsPub.Gca.CID = CID
        Dim table2 As DataTable = ClsPub.Gca.GetCatalog(cn)
        If table2 IsNot Nothing Then
            Response.Write("<script>with(parent.GetdialogArguments().parent.frames('IFRAME_7').document.FormBZ){")
            ' Rows(0) is read, so a row must exist. For example, Quantity 10 with Pages null gives
            ' txtPages 0 and txtQNum 10; with Pages 3, txtQNum is 7.
            Response.Write("txtQuantity.value='" & table2.Rows(0).Item("Quantity") & "';")
            Response.Write("txtPages.value='" & IIf(IsDBNull(table2.Rows(0).Item("Pages")), 0, table2.Rows(0).Item("Pages")) & "';")
            Response.Write("txtQNum.value='" & table2.Rows(0).Item("Quantity") - IIf(IsDBNull(table2.Rows(0).Item("Pages")), 0, table2.Rows(0).Item("Pages")) & "';")
            Response.Write("}</script>")
        End If
        Finally
        ' The connection is closed even if the insert throws; the exception then propagates and
        ' the closing scripts below are not sent.
        If Not (cn Is Nothing) Then
            cn.Close()
        End If
        End Try

        Response.Write("<script>parent.GetdialogArguments().parent.frames('MyProCard_IFRAME_Img').document.Form_Img.submit()</script>")
        Response.Write("<Script>parent.returnValue=" & CID & ";parent.closeWin();</Script>")
        ' Ends the response so no page markup follows the scripts.
        Response.End()
    End Sub
End Class
