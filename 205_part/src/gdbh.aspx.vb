' Code-behind for a dialog page that re-derives archive numbers for the record named by the CID
' query value. Page_Load turns off caching, shows the path looked up for that CID and wires the
' submit button. Button1_Click maps the text boxes, radio buttons and checkboxes into a
' Cls_UpdateMode object and runs UpdateMode on a connection from GARRAVEX_UserConn. It then writes
' script that alerts the user, asks the opener's right window to refresh, and closes the dialog.
Imports ZaltaTro
Imports ZaltaTro.ClTo_U
Imports System.Data.SqlClient
Imports GARRAVEXLibrary

Public Class Migrated_GDBH
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Path As System.Web.UI.WebControls.Label
    Protected WithEvents text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents check0 As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents check1 As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents check2 As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Radio1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio3 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio4 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    'NOTE: 下面的过程是 Web 窗体设计器所必需的。
    '可以使用 Web 窗体设计器修改此过程。  
    '不要使用代码编辑器修改它。
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的 Web 窗体设计器初始化代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Buffer = True
        ' The past expiry and the no-cache headers make the browser fetch the dialog again instead
        ' of showing a stale copy.
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        Dim GarravexArchive As New GARRAVEX_Archive
        ' The same CID query value is passed to the update as cs.CID.
        Path.Text = GarravexArchive.P_GetPath(Request.QueryString("CID"))

        ' The postback call comes before the statements that disable the button, so the submit is
        ' sent first and further clicks are blocked.
        Button1.Attributes.Add("onclick", ClientScript.GetPostBackEventReference(Button1, "Click") & _
            ";this.disabled=true; this.value='提交中...';")

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Suff_GD As String = String.Empty
        Dim BHMode = String.Empty
        Dim JLMode As String = String.Empty
        Dim LJMode As String
        LJMode = String.Empty
        Dim intMode As Int16
        Dim garravexUserConn As GARRAVEX_UserConn
        Dim sqlDBConn As SqlConnection

        Suff_GD = text1.Value
        JLMode = Text2.Value
        ' The later checks win: if Radio2 and Radio4 were both checked, LJMode ends as "4". If no
        ' radio is checked, it stays empty.
        If Radio1.Checked = True Then
            LJMode = "1"
        End If
        If Radio2.Checked = True Then
            LJMode = "2"
        End If
        If Radio3.Checked = True Then
            LJMode = "3"
        End If
        If Radio4.Checked = True Then
            LJMode = "4"
        End If
        ' The mode is 60 with check0 ticked and 55 without it.
        If check0.Checked = True Then
            intMode = 60
        Else
            intMode = 55
        End If
        ' If both boxes are ticked, BHMode is "2". If neither is ticked, it stays empty.
        If check1.Checked = True Then
            BHMode = "1"
        End If
        If check2.Checked = True Then
            BHMode = "2"
        End If

        '创建登录对象
        garravexUserConn = New GARRAVEX_UserConn
        sqlDBConn = garravexUserConn.U_GetSqlDBconn()
        Dim cs As New Cls_UpdateMode
        cs.Suff_GD = Suff_GD
        cs.Ws_JH = JLMode
        cs.LJFS_JH = LJMode
        cs.BHFS_JH = BHMode
        ' The password and operator UID come from the same login object that supplied the
        ' connection.
        cs.Password = garravexUserConn.UserPsw
        cs.CID = Request.QueryString("CID")
        cs.Mode = intMode
        cs.OperationUid = garravexUserConn.UserUID
        Try
            cs.UpdateMode(sqlDBConn)
        Finally
            ' The connection is closed whether or not UpdateMode throws.
            sqlDBConn.Close()
        End Try
        sqlDBConn = Nothing
        Response.Write("<script>alert('已重新编制归档编号,请检查所编制的归档编号是否符合你的要求,若不符合要求,可修改相关信息后,再重新执行该功能 ！')</script>")
        ' If the opener cannot be reached through dialogArguments, the catch sets returnValue to
        ' 'True' instead.
        Response.Write("<script>try{window.dialogArguments.GetRightWindow().document.all('AddFlag').value=1;" & vbLf & vbCr)
        Response.Write("window.dialogArguments.GetRightWindow().document.forms[0].submit();}catch(e){window.returnValue='True';}")
        Response.Write("window.close();</script>")
        Exit Sub
    End Sub

End Class
