' Runs a keyword search from a text box and redirects to a result list, or to an organisation list
' when the term contains BLOG in any case; CheckMJ, which the host page must call, hides the
' search block.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports GARRAVEXLibrary

Public Class Find1
    Inherits System.Web.UI.UserControl

    Protected WithEvents Findtext As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents TempFind As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents Find As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Public Sub CheckMJ()
        Dim garravex As New GARRAVEX_File
        Dim FinMj As String = garravex.F_GetFinMj()
        ' Only this exact returned text hides the control; any other value leaves it visible.
        If FinMj = "你没有超级检索权" Then
            Find.Attributes.Add("style", "display:none;")
        End If
    End Sub

    Public Sub GoToOrg()
        If Findtext.Value.ToUpper.IndexOf("BLOG") <> -1 Or Findtext.Value.ToUpper.IndexOf("BLOGU") <> -1 Then
            Response.Redirect("FileList_Org.aspx?Type=Search")
        End If
    End Sub

    Private Sub TempFind_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TempFind.ServerClick
        ' Input that still holds the placeholder text counts as empty.
        If Findtext.Value.LastIndexOf("请输入关键词") <> -1 Then
            Response.Write("<script>alert('请输入检索词!');</script>")
        Else
            Try
                Dim garravex As New GARRAVEX_File
                ' The % wrappers make the keyword match anywhere within a value.
                garravex.F_SuperSearch(0, "%" & Findtext.Value & "%", False, False, False, True, True, True, FindType.KeyWord, "")
                ' This runs after the search, so a BLOG term redirects here before the list
                ' redirect below.
                GoToOrg()
                Response.Redirect("FileList.aspx?Type=Search&SV=" & garravex.SerSVName + "&DB=" & garravex.SerDBName & "&CID=" & Request.QueryString("CID"))
            Catch ex As Exception
                Response.Write("<script>alert('你的检索词非法!');</script>")
            End Try
        End If
    End Sub
End Class
