Imports System
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ZaltaTro

Public Class Def_AddServer
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' InterDes is filled on every load, postbacks included, from the root_description row or the
    ''' fallback text; it is public so the page markup can read it.
    ''' </summary>
    Public InterDes, ServerName, ServerDes As String

    Private Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        Dim cls As New ClTo_G.Cls_GetQuatatix_Sys

        Dim cnQuatatix As SqlClient.SqlConnection
        Dim tmpUserConnn As New GARRAVEXLibrary.GARRAVEX_UserConn

        cnQuatatix = tmpUserConnn.U_GetSqlDBconn
        Dim Dv As DataView
        Dv = New DataView(cls.GetQuatatix_Sys(cnQuatatix))
        ' The filter keeps only rows whose infoName column equals root_description, and the value
        ' is then read from the infovalue column.
        Dv.RowFilter = "infoName = 'root_description'"
        ' Only the first matching row is used; with none, the default applies.
        If Dv.Count > 0 Then
            InterDes = Dv.Item(0).Item("infovalue")
        Else
            InterDes = "整个网络"
        End If
        cnQuatatix.Close()
    End Sub

    Private Sub Submit1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Submit1.ServerClick
        Dim tmpPub As New ClsPub
        Dim cnQuatatix As SqlClient.SqlConnection
        cnQuatatix = tmpPub.cnQuatatix
        Dim cls As New ClTo_A.Cls_AddServer

        ' The operator and role credentials come from shared ClsPub members and are all set on the
        ' add object before AddServer runs.
        cls.OperationUid = ClsPub.OperationUid
        cls.Password = ClsPub.Password

        cls.RoleName = ClsPub.RoleUsr
        cls.RolePassword = ClsPub.RolePwd

        ' The name and description are read straight from the posted form fields ServerN and
        ' Description, not from server controls.
        cls.Name = Request.Form("ServerN")
        cls.Description = Request.Form("Description")

        Try
            cls.AddServer(cnQuatatix)
            ' Reached only if AddServer did not throw, so the tree changes and the dialog closes
            ' only after a successful add.
            ClsPub.ActionKey = "AddServer"
            Response.Write("<script>" + vbCrLf)
            ' The name is encoded because it sits inside a single-quoted JavaScript literal.
            Response.Write("window.dialogArguments.top.left.frames[0].AddTreeNode(-2,'" & JsStringEncode(cls.Name) & "','" & ClsPub.curDB & "',-2);")
            Response.Write("window.dialogArguments.top.right.location.href='../MisFrame/misNet.aspx'" + vbCrLf)
            Response.Write("self.close();" + vbCrLf)
            Response.Write("</script>")
        Catch ex As Exception
            ' On failure the dialog stays open and the tree is unchanged.
            Response.Write("<script>alert('操作失败!')</script>")
        Finally
            ' Closing happens on both the success and failure paths.
            If Not cnQuatatix Is Nothing Then
                cnQuatatix.Close()
            End If
        End Try
    End Sub

    Private Shared Function JsStringEncode(ByVal value As String) As String
        ' A missing name yields an empty string.
        If value Is Nothing Then Return String.Empty
        Dim sb As New StringBuilder(value.Length)
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c OrElse c = "_"c OrElse c = "-"c OrElse c = "."c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    Protected WithEvents Submit1 As System.Web.UI.HtmlControls.HtmlInputSubmit
End Class
