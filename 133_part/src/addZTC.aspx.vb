' Serves one form that either adds or edits a ZTC record through GARRAVEX_Table. On the first
' request, a ZTCID query value loads that record into the inputs. The OK button writes the inputs
' back with T_ZTC_UpD, then closes the window with returnValue 'OK'.
Imports GARRAVEXLibrary

Public Class addZTC
    Inherits System.Web.UI.Page
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '产生 Web 窗体页的设计器的必要方法。
        '请勿使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading only on the first request keeps postback edits from being replaced by stored
        ' values.
        If Not Page.IsPostBack Then
            Call getQueryString()
        End If
    End Sub
    Public Sub getQueryString()
        '从地址栏或者其它页面传递过来的参数
        If Request.QueryString("ZTCID") <> "" Then
            Dim DbT As New GARRAVEX_Table
            Dim idt As DataTable
            idt = DbT.T_ZTC_Get(Request.QueryString("ZTCID"))
            ' An unmatched ID gets the add heading and leaves the inputs blank.
            If idt.Rows.Count > 0 Then
                Seq_No.Value = idt.Rows(0).Item("ZTCID").ToString
                ' Editing locks the ID input in the browser.
                Seq_No.Attributes.Add("readonly", "readonly")
                Name.Value = idt.Rows(0).Item("ZTC").ToString
                Des.Value = idt.Rows(0).Item("Description").ToString
                FLC.Value = idt.Rows(0).Item("FLH").ToString
                FWC.Value = idt.Rows(0).Item("Gfc").ToString
                Text_H.Text = "主题词修改"
            Else
                Text_H.Text = "增加主题词"
            End If
        Else
            Text_H.Text = "增加主题词"


        End If
    End Sub

    Private Sub OK_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.ServerClick
        ' Both ID and name are required; otherwise only an alert script is written.
        If Seq_No.Value <> "" And Name.Value <> "" Then
            Dim DbT As New GARRAVEX_Table
            DbT.T_ZTC_UpD(Seq_No.Value, Name.Value, FWC.Value, FLC.Value, Des.Value)
            Response.Write("<script>window.returnValue='OK';</script>")
            Response.Write("<script>window.close()</script>")
            ' Ending the response stops page rendering after the closing scripts.
            Response.End()
        Else
            Response.Write("<script>alert('请输入资料');</script>")
        End If
    End Sub


End Class
