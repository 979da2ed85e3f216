Imports ZaltaTro
Imports System
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRAVEXLibrary

''' <summary>
''' Serves a group dialog in three modes chosen by the "action" request value: 0 echoes the entered
''' group details into its own form, 1 creates the group, and 2 updates an existing one.
''' </summary>
Public Class UserManager_ReCheck2
    Inherits System.Web.UI.Page

    '注: 以下のプレースホルダ宣言は Web フォーム デザイナで必要です。
    '該当部分をコード エディタで移動または削除しないでください。
    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text4 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text5 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text6 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Textarea1 As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Hidden1 As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Created anew in the add and update branches; it supplies the operator's Uid and password and
    ''' the connection passed to the add or update call.
    ''' </summary>
    Dim garravex As GARRAVEX_UserConn

    ''' <summary>
    ''' Filled from Request("action") by an implicit Byte conversion, so a non-numeric value or one
    ''' above 255 raises an exception before any branch runs.
    ''' </summary>
    Public action As Byte

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        action = Request("action")
        ' With action 0 nothing is written to the database; the page only shows the posted values
        ' for the user to confirm before posting again with action 1.
        If action = 0 Then

            ' The posted group details are copied into Text1 to Text6, Textarea1 and Hidden1. The
            ' add branch reads the values back under those control names.
            Text1.Value = Trim(Request.Form("GroupRegName"))
            Text2.Value = Trim(Request.Form("GroupCName"))
            Text3.Value = Trim(Request.Form("Address"))
            Text4.Value = Trim(Request.Form("Zip"))
            Text5.Value = Trim(Request.Form("Tel"))
            Text6.Value = Trim(Request.Form("Email"))
            Textarea1.Value = Trim(Request.Form("Explanation"))
            Hidden1.Value = Trim(Request.Form("pid"))
            Exit Sub
        End If

        If action = 1 Then '新规

            Dim Cls_AddUser As New ClTo_A.Cls_AddUser
            garravex = New GARRAVEX_UserConn
            ' This fixed mode value is passed to the add call as it stands.
            Cls_AddUser.UidMode = 50000
            Cls_AddUser.Name = Trim(Request.Form("Text1"))
            Cls_AddUser.CName = Trim(Request.Form("Text2"))
            Cls_AddUser.OperationUid = garravex.UserUID
            Cls_AddUser.Password = garravex.UserPsw

            Cls_AddUser.Address = Trim(Request.Form("Text3"))
            Cls_AddUser.Zip = Trim(Request.Form("Text4"))
            Cls_AddUser.Tel = Trim(Request.Form("Text5"))
            Cls_AddUser.Email = Trim(Request.Form("Text6"))

            Cls_AddUser.Description = Trim(Request.Form("TEXTAREA1"))
            ' The first returned row supplies the new group's Uid for the membership link and its
            ' CName for the alert.
            Dim Dt_AddUser As DataTable = Cls_AddUser.AddUser(garravex.U_GetSqlDBconn)
            ' If the add returns no rows, no script is written and the form renders again.
            If Not Dt_AddUser Is Nothing AndAlso Dt_AddUser.Rows.Count > 0 Then
                '跟随父节点
                Dim pUid As Long = Request.Form("Hidden1")
                If pUid <> 0 Then
                    Dim AddGroupMembers As New ClTo_A.Cls_AddGroupMembers
                    ' Group membership is written over a second connection from its own UserConn
                    ' instance, separate from the one used to create the group, and that
                    ' connection is closed right after the call.
                    Dim userconn As New GARRAVEX.UserConn.UserConn
                    Dim conn As SqlConnection = userconn.GetSqlDBconn
                    AddGroupMembers.GroupUid = pUid
                    AddGroupMembers.MemberUid = Dt_AddUser.Rows(0).Item("Uid")
                    AddGroupMembers.OperationUid = userconn.UserUID
                    AddGroupMembers.Password = userconn.UserPsw

                    AddGroupMembers.AddGroupMembers(conn)
                    conn.Close()
                End If

                Response.Write("<script language='javascript'>" & vbCrLf)
                Response.Write("alert('新增组" & JsStringEncode(Dt_AddUser.Rows(0).Item("CName")) & "成功!');")
                ' With a parent, only that branch of the caller's tree is refreshed. Otherwise the
                ' whole tree is reloaded.
                If pUid <> 0 Then

                    ' For example, with pUid 12 this writes parent.FlashHide_UserGTree1(12); the
                    ' Long is concatenated directly, so it needs no escaping.
                    Response.Write("parent.FlashHide_UserGTree1(" & pUid & ");")
                Else
                    Response.Write("parent.GetAllTree_UserGTree1();")
                End If
                Response.Write("parent.closeWin();")
                Response.Write("</script>")

                ' Ends the response so only the script reaches the browser, not the form markup.
                Response.End()

            End If
            '------------------------------
        ElseIf action = 2 Then

            Dim Cls_UpdateUser As New ClTo_U.Cls_UpdateUser
            garravex = New GARRAVEX_UserConn

            Cls_UpdateUser.OperationUid = garravex.UserUID
            Cls_UpdateUser.Password = garravex.UserPsw
            ' The record to change is identified only by the posted UID field.
            Cls_UpdateUser.Uid = Request.Form("UID")
            Cls_UpdateUser.Name = Trim(Request.Form("GroupRegName"))
            Cls_UpdateUser.CName = Trim(Request.Form("GroupCName"))
            Cls_UpdateUser.Description = Trim(Request.Form("Explanation"))
            Cls_UpdateUser.Address = Trim(Request.Form("Address"))
            Cls_UpdateUser.Email = Trim(Request.Form("Email"))
            ' The mailbox is always sent as an empty string on update.
            Cls_UpdateUser.MailBox = ""
            Cls_UpdateUser.Tel = Trim(Request.Form("Tel"))
            Cls_UpdateUser.Zip = Trim(Request.Form("Zip"))
            Dim Dt_UpdateUser As DataTable = Cls_UpdateUser.UpdateUser(garravex.U_GetSqlDBconn)
            If Not Dt_UpdateUser Is Nothing AndAlso Dt_UpdateUser.Rows.Count > 0 Then
                Response.Write("<script language='javascript'>" & vbCrLf)
                ' Hands the updated Uid back to the window that opened this dialog before it
                ' closes.
                Response.Write("window.returnValue='" & JsStringEncode(Cls_UpdateUser.Uid) & "';")
                Response.Write("alert('修改组成功!');")
                Response.Write("self.close();")
                Response.Write("</script>")
                Response.End()

            End If
            '------------------------------
        End If

    End Sub

    ''' <summary>
    ''' Makes any value safe to place inside a single-quoted JavaScript string in an inline script
    ''' block. A null or DBNull value becomes an empty string through Convert.ToString.
    ''' </summary>
    Private Shared Function JsStringEncode(ByVal value As Object) As String
        Dim s As String = Convert.ToString(value)
        Dim sb As New System.Text.StringBuilder(s.Length)
        For Each c As Char In s
            Dim code As Integer = AscW(c)
            ' Backslash and both quote marks could end the literal or start an escape. The
            ' characters < > and & could close the script tag. Control characters and U+2028 and
            ' U+2029 would break the line.
            If code < 32 OrElse "\'""<>&".IndexOf(c) >= 0 OrElse code = &H2028 OrElse code = &H2029 Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                ' Every other UTF-16 unit is copied as it is, including each half of a surrogate
                ' pair.
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
End Class
