Imports ZaltaTro.ClTo_U
Imports ZaltaTro.ClTo_R
Imports system.Data.SqlClient

Partial Public Class Def_ReDesc
    Inherits System.Web.UI.Page
    Dim clPub As New ClsPub
    Private myconn As SqlConnection
    Dim UpdateSysP As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
    Dim UpdateSVDesc As New ZaltaTro.ClTo_R.Cls_ReDescribeServer
    Dim UpdateDBDesc As New ZaltaTro.ClTo_R.Cls_ReDescribeDataBase
    Public pramSV As String
    Public pramDB As String

    Private type As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The shared connection is only checked here; it is replaced below by a connection for the
        ' chosen server and database.
        Me.myconn = clPub.cnQuatatix
        Me.pramSV = ClsPub.SV
        Me.pramDB = ClsPub.DB
        ' Redirects to the error page with code 4 when the shared connection is missing or closed.
        If clPub.cnQuatatix Is Nothing Then
            Response.Redirect("err.aspx?err=4")

        Else
            If clPub.cnQuatatix.State = ConnectionState.Closed Then
                Response.Redirect("err.aspx?err=4")
            End If
        End If
        ' Opens a connection for the server and database held in ClsPub.SV and ClsPub.DB, and
        ' every update below runs on it.
        Me.myconn = clPub.Getcn(Me.pramSV, Me.pramDB)
        Dim aRedesc As String
        ' The posted Hidden1 field picks what to update, and Text1 carries the new description.
        Dim type As String = Request.Form("Hidden1")
        aRedesc = Request.Form("Text1")

        ' UCase makes the match case-insensitive, so "db" and "DB" both work. Any other value
        ' updates nothing, but the script below still runs.
        Select Case UCase(type)
            Case "NET"
                type = "#NET"
                ' A network description is saved as the system value named gAllNet.
                UpdateSysP.InfoName = "gAllNet"
                UpdateSysP.InfoValue = aRedesc
                Try
                    UpdateSysP.UpdateQuatatix_Sys(Me.myconn)
                Catch ee As Exception
                    ' On failure this shows an alert, closes the dialog and ends the response, so
                    ' the refresh script below is never sent.
                    Response.Write("<script>alert('修改失败,请于管理员联系');</script>")
                    Response.Write("<script>window.close();</script>")
                    Response.End()
                End Try
            Case "SV"
                type = "#SV"
                ' Request("Text2") looks in the query string, form, cookies and server variables,
                ' not only the posted form.
                UpdateSVDesc.Name = Request("Text2")
                UpdateSVDesc.Decription = aRedesc
                Try
                    UpdateSVDesc.ReDescribeServer(Me.myconn)
                Catch ee As Exception
                    Response.Write("<script>alert('修改失败,请于管理员联系');</script>")
                    Response.Write("<script>window.close();</script>")
                    Response.End()
                End Try
            Case "DB"
                type = "#DB"
                ' A database is identified by its server name (Text2) and its database name
                ' (Text3).
                UpdateDBDesc.ServerName = Request("Text2")
                UpdateDBDesc.DatabaseName = Request("Text3")
                UpdateDBDesc.Decription = aRedesc
                Try
                    UpdateDBDesc.ReDescribeDataBase(Me.myconn)
                Catch ee As Exception
                    Response.Write("<script>alert('修改失败,请于管理员联系');</script>")
                    Response.Write("<script>window.close();</script>")
                    Response.End()
                End Try
            Case "RETIER"
                '重建当前数据库偏序索引
                Dim ReTier As New ZaltaTro.ClTo_R.Cls_ReTier
                ' RETIER changes no description, but Text1 is still echoed to the opener below.
                ReTier.ReTier(Me.myconn)
        End Select

        ClsPub.ActionKey = "ReDesc"
        ' Escapes the text for a single-quoted JavaScript string. Backslashes go first so that the
        ' added ones are not doubled: It's becomes It\'s, and "<" becomes \x3C so "</script>"
        ' cannot end the block.
        Dim jsDesc As String = Replace(Replace(Replace(Replace(Replace(aRedesc, "\", "\\"), "'", "\'"), vbCr, "\r"), vbLf, "\n"), "<", "\x3C")
        Response.Write("<script>" + vbCrLf)
        ' Updates the opener's left frame, then sets AddFlag to 1 and resubmits the right frame's
        ' form so it reloads.
        Response.Write("window.dialogArguments.parent.left.rWDesc('" + jsDesc + "')" + vbCrLf)
        Response.Write("window.dialogArguments.parent.right.document.all('AddFlag').value=1" + vbCrLf)
        Response.Write("window.dialogArguments.parent.right.document.forms[0].submit()" + vbCrLf)
        Response.Write("self.close()" + vbCrLf)
        Response.Write("</script>")
        Response.End()
    End Sub

End Class
