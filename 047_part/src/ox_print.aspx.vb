' Shows a printable statistics table for one catalog node, whose ID comes in the CID query value.
' Page_Load first labels the node's path. It then fills a Cls_AutoTotalF request from the current
' user's credentials and the chosen statistic options, and runs it on a SQL connection that it
' closes afterwards. The returned DataTable is bound to DataGrid1. A script alert appears when the
' table has no rows or when the creator-mode dates cannot be parsed.
Imports GARRAVEX.Catalog
Imports System.Data
Partial Public Class PropertyTest_oX_Print
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
#Region " Web 窗体设计器生成的代码 "
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
#End Region
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim UserCon As New GARRAVEX.UserConn.UserConn
        Dim CID As Long = CLng(Request.QueryString("CID"))
        Dim xCB As New CatalogBase
        Label2.Text = "路径：" & xCB.GetPath(CID)
        Dim AutoTotal As New ZaltaTro.ClTo_A.Cls_AutoTotalF()
        AutoTotal.CID = CID
        AutoTotal.OperationUid = UserCon.UserUID
        AutoTotal.Password = UserCon.UserPsw
        AutoTotal.CreatorF = ""
        ' The default range covers the last hundred years up to now; only the creator mode below
        ' replaces it with dates the user entered.
        AutoTotal.Sdate = Now.AddYears(-100)
        AutoTotal.Edate = Now
        If Request("TP") = "RadioButton1" Then '文件统计
            AutoTotal.TP = "1"
            Label1.Text = "文件统计-"
        Else
            AutoTotal.TP = "2" '案卷
            Label1.Text = "案卷统计-"
        End If
        ' A TM value other than these three leaves AutoTotal.TM unset and adds no text to the
        ' title.
        If Request("TM") = "RadioButton3" Then '保管期限分年度
            AutoTotal.TM = "2"
            Label1.Text = Label1.Text + "按保管期限分年度统计结果"
        ElseIf Request("TM") = "RadioButton4" Then '密级
            AutoTotal.TM = "1"
            Label1.Text = Label1.Text + "按密级分年度统计结果"
        ElseIf Request("TM") = "RadioButton5" Then '创建者
            AutoTotal.TM = "3"
            Label1.Text = Label1.Text + "按创建者和创建日期统计结果"
            AutoTotal.CreatorF = Request("TextBox1")
            Label3.Text = "(创建者：" & Server.HtmlEncode(AutoTotal.CreatorF) & "  日期：" & Server.HtmlEncode(Request("Text2")) & "至" & Server.HtmlEncode(Request("Text3")) & ")"
            Try
                AutoTotal.Sdate = CType(Request("Text2"), Date)
                ' Appending the time makes the end bound include the whole last day. A parse
                ' failure skips both the query and the grid binding.
                AutoTotal.Edate = CType(Request("Text3") + " 23:59:59", Date)
            Catch ex As Exception
                Response.Write("<script>alert(""输入的日期格式不正确!"");</script>")
                Exit Sub
            End Try
        End If
        Dim Conn As SqlClient.SqlConnection
        Conn = UserCon.GetSqlDBconn()
        Dim DTA As DataTable = Nothing
        Try
            DTA = AutoTotal.AutoTotalF(Conn)
        Finally
            Conn.Close()
        End Try
        ' The alert does not stop binding, so an empty grid is still rendered.
        If DTA.Rows.Count = 0 Then
            Response.Write("<script>alert(""没找到任何统计信息!"");</script>")
        End If
        DataGrid1.DataSource = DTA
        DataGrid1.DataBind()
    End Sub

End Class
