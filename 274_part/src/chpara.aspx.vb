''' <summary>
''' Lets the signed-in user replace their security question and answer. Check, exposed to client
''' script once Page_Load registers the type for AJAX, tests a question/answer pair and password
''' against the current user's record. Button1_Click saves a new pair only after the entered
''' password hashes to the account's stored value.
''' </summary>
Public Class Chpara
    Inherits System.Web.UI.Page

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
   Public Function Check(ByVal psw As String, ByVal Qpara As String, ByVal Apara As String) As Boolean
        '检查密码
        Dim cp As New ClsPub
        Dim dt As DataTable
        Dim getdata As New ZaltaTro.ClTo_G.Cls_GetUserMM
        getdata.Para1 = Qpara
        getdata.Para2 = Apara
        getdata.UserName = ClsPub.curName
        Dim cn As System.Data.SqlClient.SqlConnection = cp.cnQuatatix
        ' Check returns True only when this lookup yields at least one row and getdata.Psw then
        ' equals psw exactly; a Nothing or empty table gives False.
        dt = getdata.GetUserMM(cn)
        cn.Close()
        If dt Is Nothing Then Return False
        If dt.Rows.Count = 0 Then Return False
        If getdata.Psw = psw Then
            Return True
        Else
            Return False
        End If
    End Function

    Protected Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cp As New ClsPub
        '更新密保问题为输入项
        If NParaQ.Value <> "" And NparaA.Value <> "" And System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(YPSW.Value, "MD5") = CType(cp.Gca, ZaltaTro.ClToMod.ClsAcNew).Password Then
            Dim cn As System.Data.SqlClient.SqlConnection
            Dim ds As New ZaltaTro.ClTo_U.Cls_UpdateUserMQ
            With ds
                cn = cp.cnQuatatix
                .OperationUid = CType(cp.Gca, ZaltaTro.ClToMod.ClsAcNew).OperationUid
                .Password = CType(cp.Gca, ZaltaTro.ClToMod.ClsAcNew).Password
                .Para1 = NParaQ.Value
                .Para2 = NparaA.Value
                .UpdateUserMQ(cn)
            End With
            cn.Close()
            Response.Write("<script>alert('密保问题更新成功');</script>")
            Response.Write("<script>window.close();</script>")
            ' Ending here stops the rest of the page rendering after the close script.
            Response.End()
        Else
            Response.Write("<script>alert('输入信息不合法');</script>")
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '初始化AJAX
        Ajax.Utility.RegisterTypeForAjax(GetType(Chpara))

        Response.Buffer = True
        ' A past expiry forces the browser to refetch instead of reusing a cached copy.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache" '禁用浏览器缓存这一页
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

End Class
