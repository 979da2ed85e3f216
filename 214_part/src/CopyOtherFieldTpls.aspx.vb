''' <summary>
''' Lists the categories found under the first "#OtherFieldTpls" result in a selector and points an
''' embedded frame at the first of them, disabling submit when either query returns nothing; the
''' page is sent with no-cache headers. The shared connection is opened during load and closed on
''' unload.
''' </summary>
Public Class Property_CopyOtherFieldTpls
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Dim clPub As New ClsPub
    Dim cnn As SqlClient.SqlConnection

    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SetPageNoCache()
        ' Kept in a field so Page_Unload can close it even after an early exit.
        cnn = clPub.cnQuatatix
        Dim SelCID As Long
        Dim ddF As New ZaltaTro.ClTo_E.Cls_ExecFunc
        Dim Clt As New ZaltaTro.ClTo_O.Cls_OpenCategory
        ddF.XType = "#OtherFieldTpls"
        Dim DT_Cards As DataTable = ddF.ExecFunc(cnn)
        If DT_Cards.Rows.Count = 0 Then
            butSubmit.Disabled = True
            ' Leaving here binds nothing and sets no frame source.
            Exit Sub
        End If
        Clt.CID = CLng(DT_Cards.Rows(0)("ID"))
        DT_Cards = Clt.OpenCategory(cnn)
        If DT_Cards.Rows.Count > 0 Then
            With Mul_SelSrc
                .DataSource = DT_Cards
                .DataTextField = "Subject"
                .DataValueField = "ID"
                .DataBind()
                .SelectedIndex = 0
                ' Each selection change passes the chosen ID to setSubmit inside the frame.
                .Attributes.Add("onchange", "JavaScript:window.frames('iframeOF').setSubmit(this.value)")
            End With
            SelCID = CLng(DT_Cards.Rows(0)("ID"))
        Else
            butSubmit.Disabled = True
        End If
        ' With no category rows, SelCID keeps its default 0, so the frame loads with CID=0.
        iframeOF.Attributes.Add("src", "Card_OF.aspx?CID=" & SelCID)
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then cnn.Close()
    End Sub

End Class
