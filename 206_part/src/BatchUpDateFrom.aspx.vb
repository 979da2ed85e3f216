Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for a batch-edit form whose submit handler passes the IDs listed in CKBs, the posted
''' field choice and the OldText/NewText pair to GARRAVEX_File.F_BatchUpdate.
''' </summary>
Public Class BatchUpDateFrom
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Subject As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents ArchiveNO As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents QZH As System.Web.UI.HtmlControls.HtmlInputRadioButton
    ''' <summary>
    ''' Carries the selected record IDs as one comma-separated string, which SubMit_Click splits and
    ''' converts to Long values.
    ''' </summary>
    Protected WithEvents CKBs As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Tag As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents GeogID As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents BGQX As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Author As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents MjID As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents ZTC As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents FileDate As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents FLH As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents GDBH As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Description As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents OldText As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MJOld As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents GDBHOld As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents NewText As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents MJNew As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents GDBHNew As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents RemoveText As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents OverText As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents CHed As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents AllCh As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents SubMit As System.Web.UI.WebControls.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ID = "BatchUpDateFrom"

    End Sub

    Protected WithEvents NoChed As System.Web.UI.HtmlControls.HtmlInputRadioButton

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Both lists are rebound on every request, postbacks included, because nothing here checks
    ''' IsPostBack.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        GetBGQX()
        GEtMJ()
        ' SubmitPage() runs first; if the user then cancels the confirm dialog, the handler
        ' returns false and the postback does not happen.
        SubMit.Attributes.Add("onclick", "SubmitPage();return confirm('你确定要修改吗?');")


    End Sub
    ''' <summary>
    ''' Binds MJOld and MJNew from T_MiJi_Get, using the Name column as both text and value.
    ''' </summary>
    Sub GEtMJ()
        Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Table
        Dim dt As DataTable
        dt = GARRAVEX.T_MiJi_Get()
        Me.MJOld.DataSource = GARRAVEX.T_MiJi_Get()
        Me.MJOld.DataTextField = "Name"
        Me.MJOld.DataValueField = "Name"
        Me.MJOld.DataBind()
        Dim ListItem As New ListItem
        ListItem.Value = ""
        ListItem.Text = "不限制"
        ' The empty-valued "不限制" item is added after DataBind, so it is always last; with 3 rows
        ' MJOld has 4 items and SelectedIndex becomes 3.
        Me.MJOld.Items.Add(ListItem)
        Me.MJOld.SelectedIndex = Me.MJOld.Items.Count - 1


        Me.MJNew.DataSource = GARRAVEX.T_MiJi_Get()
        Me.MJNew.DataTextField = "Name"
        Me.MJNew.DataValueField = "Name"
        Me.MJNew.DataBind()
        ' MJNew has no extra item, so the last data row is preselected; with an empty table Count
        ' - 1 is -1, which leaves nothing selected.
        Me.MJNew.SelectedIndex = Me.MJNew.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Same pattern as GEtMJ, but it uses the BGQX column from T_BGXQ_Get for GDBHOld and GDBHNew.
    ''' </summary>
    Sub GetBGQX()
        Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_Table
        Dim dt As DataTable
        dt = GARRAVEX.T_BGXQ_Get()

        Me.GDBHOld.DataSource = GARRAVEX.T_BGXQ_Get()
        Me.GDBHOld.DataTextField = "BGQX"
        Me.GDBHOld.DataValueField = "BGQX"
        Me.GDBHOld.DataBind()
        Dim ListItem As New ListItem
        ListItem.Value = ""
        ListItem.Text = "不限制"
        Me.GDBHOld.Items.Add(ListItem)
        Me.GDBHOld.SelectedIndex = Me.GDBHOld.Items.Count - 1

        Me.GDBHNew.DataSource = GARRAVEX.T_BGXQ_Get()
        Me.GDBHNew.DataTextField = "BGQX"
        Me.GDBHNew.DataValueField = "BGQX"
        Me.GDBHNew.DataBind()
        Me.GDBHNew.SelectedIndex = Me.GDBHNew.Items.Count - 1
    End Sub

    Private Sub SubMit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SubMit.Click
        ' An empty NewText skips the update entirely and goes to the alert branch.
        If Me.NewText.Value <> "" Then
            Dim GARRAVEX As New GARRAVEXLibrary.GARRAVEX_File
            ' Split keeps empty entries, so "12,,5" gives IDs {12, 0, 5}, and an empty CKBs yields
            ' one empty string and IDs {0}.
            Dim ArrCKB() As String = Split(CKBs.Value, ",")
            Dim IDs() As Long = {}
            ReDim IDs(ArrCKB.Length - 1)
            For NI As Integer = 0 To ArrCKB.Length - 1
                If ArrCKB(NI) <> "" Then
                    ' Convert.ToInt64 throws a FormatException if an entry is not numeric.
                    IDs(NI) = Convert.ToInt64(ArrCKB(NI))
                Else
                    IDs(NI) = 0
                End If
            Next

            ' The raw posted RemoveOrOver value is compared, not the OverText control's Checked
            ' state; any other value, or none at all, selects the Remove mode.
            If Request("RemoveOrOver") = "OverText" Then


                ' The posted RadioGroup value is passed through unchanged as the second argument
                ' to F_BatchUpdate.
                GARRAVEX.F_BatchUpdate(IDs, Request("RadioGroup"), Me.OldText.Value, Me.NewText.Value, GARRAVEXLibrary.BatchUpdate_Type.Over)
            Else
                GARRAVEX.F_BatchUpdate(IDs, Request("RadioGroup"), Me.OldText.Value, Me.NewText.Value, GARRAVEXLibrary.BatchUpdate_Type.Remove)

            End If

            ' The emitted script resubmits the first form of the page in window.dialogArguments,
            ' then closes this window.
            Response.Write("<script>" & vbNewLine)
            Response.Write("window.dialogArguments.document.forms[0].submit();" & vbNewLine)
            Response.Write("window.close();" & vbNewLine)
            Response.Write("</script>")
            ' Response.End stops the request here, so the normal page output never follows the
            ' script.
            Response.End()
        Else
            ' Both scripts are written before Response.End, so the alert shows first and the
            ' window then closes.
            Response.Write("<script>alert('修改内容不能为空!');</script>")
            Response.Write("<script>window.close();</script>")
            Response.End()
        End If
    End Sub

End Class
