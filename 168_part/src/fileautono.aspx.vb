' Builds file tags with yearly numbers from a list of stored tags, using the year in the query
' string and the action placed in the hidden TypeX field. When TypeX holds "采用", it sends the tag
' and number with flag "U" and writes a script that hands back a formatted string such as
' T[Y]0007号. Otherwise it may first delete the selected entry with flag "D", then reloads the list
' with flag "G" into cmdTag. Page_Load opens the connection from clPub and Page_Unload closes it.
Imports ZaltaTro.ClTo_S
Imports ZaltaTro.ClToMod
Imports System.Data.SqlClient
Public Class Property_FileAutoNo
    Inherits System.Web.UI.Page

    Protected WithEvents YearX As System.Web.UI.WebControls.Label
    Protected WithEvents cmdTag As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtTag As System.Web.UI.WebControls.TextBox
    Protected WithEvents Check_Edit As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents txtNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents gFwBh As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TypeX As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents RangeValidator1 As System.Web.UI.WebControls.RangeValidator
    Protected WithEvents MakeAutoNo As System.Web.UI.HtmlControls.HtmlForm


    Private clPub As New ClsPub
    Private cnn As SqlConnection
    '--------------------------------------------------------------------------------
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    '--------------------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置使用代码以初始化页面
        If Not Page.IsPostBack Then
            SetPageNoCache()
        End If
        cnn = clPub.cnQuatatix
        Dim cls As New Cls_QuatatixFWbh
        Dim dataTmp As DataTable
        Dim Path_URL As String = Request.QueryString("WjzX")
        Dim yearText As String = Request.QueryString("YearX")
        YearX.Text = System.Web.HttpUtility.HtmlEncode(yearText)
        With cls
            .UserName = ClsPub.curName '用户名
            .Password = clPub.Gca.Password '密码
            ' Val gives 0 for a missing or non-numeric year text.
            .YearNo = Val(yearText) '从HTML提交的文件中读入
            If TypeX.Value = "采用" Then
                .Wjz = txtTag.Text  '从HTML提交的文件中读入
                .Bz = "U"
                .Bh = Val(txtNum.Text)
                dataTmp = .QuatatixFWbh(cnn)
                ' Pads numbers below 9999 to four digits: Bh 7 gives Len 1, so Left("0000", 3)
                ' adds "000" and the result is "0007".
                TypeX.Value = If(.Bh < 9999, Left("0000", 4 - Len(CStr(.Bh))) & .Bh, CStr(.Bh))
                TypeX.Value = ToJsString(.Wjz & "[" & yearText & "]" & TypeX.Value & "号")
                ' A null dialogArguments means the page sits in a frame, so the value goes to the
                ' parent, which closes it; otherwise the page is a modal dialog and closes itself.
                Response.Write("<Script>if(window.dialogArguments==null){parent.returnValue=" & TypeX.Value & ";parent.closeWin();}else{window.returnValue=" & TypeX.Value & ";window.close()}</Script>")
            Else
                If TypeX.Value = "删除" Then
                    .Bz = "D"
                    .Wjz = cmdTag.SelectedItem.Text
                    .Bh = cmdTag.SelectedValue
                    dataTmp = .QuatatixFWbh(cnn)
                End If
                ' Runs after any delete, so the reloaded list already reflects it.
                .Bz = "G"
                .Wjz = ""
                .Bh = Nothing
                dataTmp = .QuatatixFWbh(cnn)
                cmdTag.DataSource = dataTmp
                cmdTag.DataTextField = "Wjz"
                cmdTag.DataValueField = "Bh"
                cmdTag.DataBind()
                ' With an empty list, numbering starts at 1 and gFwBh is left blank.
                If cmdTag.SelectedIndex = (-1) Then
                    txtNum.Text = 1
                    gFwBh.Value = ""
                Else
                    txtNum.Text = Val(cmdTag.SelectedValue)
                    gFwBh.Value = Val(cmdTag.SelectedValue)
                End If
            End If
        End With
        cmdTag.Attributes.Add("onChange", "JavaScript:TNChange(document.MakeAutoNo)")
        ' Clearing the action makes the next postback reload the list, unless client script sets
        ' TypeX again.
        TypeX.Value = ""
    End Sub
    '--------------------------------------------------------------------------------
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If cnn IsNot Nothing Then cnn.Close()
    End Sub
    '--------------------------------------------------------------------------------
    Private Shared Function ToJsString(ByVal value As String) As String
        ' Wraps the text in single quotes for use as a JavaScript string literal.
        Dim sb As New System.Text.StringBuilder("'")
        If value IsNot Nothing Then
            For Each c As Char In value
                Dim code As Integer = AscW(c)
                If code < 32 OrElse code = &H2028 OrElse code = &H2029 OrElse "\'""<>&".IndexOf(c) >= 0 Then
                    sb.Append("\u").Append(code.ToString("x4"))
                Else
                    sb.Append(c)
                End If
            Next
        End If
        sb.Append("'")
        Return sb.ToString()
    End Function
    '--------------------------------------------------------------------------------
End Class
