' Builds a cache-disabled card page whose tab list comes from the Card query value. Each tab
' becomes a radio button in one group, wired to a client-side Rdchange call. An iframe first loads
' ImgPhoto.aspx for the first tab. A rights check on the CID record then shows or hides the edit
' link.
Partial Class Property_Card_OW
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A past absolute expiry plus no-cache headers make browsers and proxies refetch the page on
    ''' every visit.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    ''' <summary>
    ''' Each entry is "labels;values", where label n pairs with value n by position; entry 0, ";",
    ''' yields one empty label and value.
    ''' </summary>
    Dim strWen() As String = New String() {";" _
                            , "经历学历,职务变动,工资变动,奖惩信息,主要业绩,工作考评,外出考察,健康信息,家庭社会;files,personzw,persongz,personjc,personyj,personkp,personkc,personjk,personjt" _
                            , "单位简介,特点,主要客户,交往记录,大事记;files,dwtd,dwkh,dwjw,dwdsj" _
                            , "使用记录,维护记录,变动情况;files,assetwh,assetbd" _
                            , "说明;files"}
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPageNoCache()
        Dim CID As Long = Request.QueryString("CID")
        Dim pb As New ClsPub
        Dim sCard As Byte = Request.QueryString("Card")
        Dim strW As String
        Dim Wname() As String, Wvalue() As String, irs As Short
        Dim rd As System.Web.UI.WebControls.RadioButton
        ' A Card value above 4 overruns the five entries and throws.
        strW = strWen(sCard)
        Wname = strW.Split(";")(0).Split(",")
        strW = strWen(sCard)
        Wvalue = strW.Split(";")(1).Split(",")
        For irs = 0 To Wname.Length - 1
            rd = New System.Web.UI.WebControls.RadioButton
            rd.Text = Wname(irs)
            rd.Width = New System.Web.UI.WebControls.Unit("100%")
            rd.GroupName = "Rd"
            ' The checked first button matches the iframe's initial src set below.
            If irs = 0 Then
                rd.Checked = True
            End If
            rd.Attributes.Add("onclick", "Rdchange('" & Wvalue(irs) & "')")
            rd.Attributes.Add("value", Wvalue(irs))
            TDItem.Controls.Add(rd)
        Next
        If Wname.Length > 0 Then
            ' The base URL is kept in lang, so a tab value only has to be appended.
            IFMW.Attributes.Add("lang", "ImgPhoto.aspx?CID=" & CID & "&TAB=")
            IFMW.Attributes.Add("src", IFMW.Attributes("lang") & Wvalue(0))

            Dim clG As New ZaltaTro.ClTo_G.Cls_GetRight
            Dim sqlconn As System.Data.SqlClient.SqlConnection = pb.cnQuatatix

            clG.ID = CID
            Try
                clG.GetRight(sqlconn)
                ' Both CanWrite and CanBorrow are required, or the link is hidden.
                If clG.CanWrite And clG.CanBorrow Then
                    AEdit.HRef = "javascript:fGhzw('Card_ZW.aspx?CID=" & CID & "&TAB=')"
                Else
                    AEdit.Visible = False
                End If
            Finally
                sqlconn.Close()
            End Try
        End If
    End Sub
End Class
