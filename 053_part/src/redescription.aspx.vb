' Lets a user view and change the description text of the whole network, of one server or of one
' database, with the level chosen by the query string. On load, the page opens a connection from
' ClsPub and works out the level. It then looks up the current description through the ZaltaTro
' lookup classes and fills the form, keeping the level in Hidden1 and the server and database
' names in Text2 and Text3. On submit, it reads those posted fields back, saves the new text with
' the matching ZaltaTro update class, and writes script that refreshes the opener and its right
' frame before closing the window. Each handler opens its own connection and closes it in its
' Finally block.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports ZaltaTro
Imports System.Web.UI

Public Class Def_ReDescription
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Submit1 As System.Web.UI.HtmlControls.HtmlInputSubmit
    Protected WithEvents Hidden1 As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents F1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

    ''' <summary>
    ''' XZ holds the level label and Desc the text offered for editing; both are assigned only by
    ''' the Select Case at the end of Page_Load.
    ''' </summary>
    Public XZ, pramALLd, pramSV, pramDB, Desc, fType As String
    Dim GetSysP As New ZaltaTro.ClTo_G.Cls_GetSysPara
    Dim clPub As New ClsPub
    Dim gsv As New ZaltaTro.ClTo_G.Cls_GetServers
    Dim gdb As New ZaltaTro.ClTo_G.Cls_GetDbName
    ''' <summary>
    ''' Shared by both handlers, but each one assigns a fresh connection and closes it in its own
    ''' Finally block.
    ''' </summary>
    Dim myconn As SqlConnection
    Public dbdesc, svdesc As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            myconn = clPub.Getcn(ClsPub.curSV, ClsPub.curDB)

            pramSV = Request.QueryString("SV")
            pramDB = Request.QueryString("DB")

            ' Response.Redirect ends the request by throwing ThreadAbortException, which the outer
            ' Catch rethrows so that the redirect is not reported as a read failure.
            If myconn Is Nothing Then
                Response.Redirect("err.aspx?err=4")
            ElseIf myconn.State = ConnectionState.Closed Then
                Response.Redirect("err.aspx?err=4")
            End If

            ' An explicit Type wins; otherwise the level follows from the names passed, so
            ' SV=S1&DB=D1 gives DB, SV=S1 alone gives SV, and neither gives NET.
            If Request.QueryString("Type") <> "" Then '表明要增加的新的成员是哪一级别的
                fType = Request.QueryString("Type")

            ElseIf Not Request.QueryString("SV") = "" And Not Request.QueryString("DB") = "" Then
                fType = "DB"
            ElseIf Request.QueryString("SV") <> "" Then
                fType = "SV"
            Else
                fType = "NET" '说明要增加是网络
            End If

            Dim dt, dt1 As DataTable

            GetSysP.SysPara = "gAllNet"

            ' An InvalidCastException from the lookup yields a fixed whole-network label, and any
            ' other error yields an empty string, which the check below replaces with the default
            ' system name.
            Try
                pramALLd = GetSysP.GetSysPara(myconn)
            Catch ex As InvalidCastException
                pramALLd = "整个网络"
            Catch ex As Exception
                pramALLd = ""
            End Try


            If IsDBNull(pramALLd) Or pramALLd = "" Then
                pramALLd = "3Hmis管理信息系统"
            End If

            If pramSV <> "" Then
                gsv.LocalServerName = pramSV
                gsv.Name = pramSV
                ' Only the first returned row is read; a null or empty Description falls back to
                ' the server name itself, while no table or no rows leaves svdesc unset.
                dt = gsv.GetServers(myconn)

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        If IsDBNull(dt.Rows(0).Item("Description")) Then
                            svdesc = pramSV
                        Else
                            svdesc = dt.Rows(0).Item("Description")

                            If svdesc = "" Then
                                svdesc = pramSV
                            End If
                        End If

                    End If
                End If
            End If




            If pramDB <> "" Then
                ' The database lookup is keyed by both names, so pramSV is passed even when it is
                ' empty.
                gdb.ServerName = pramSV
                gdb.DatabaseName = pramDB

                dt1 = gdb.GetDbName(myconn)

                If Not dt1 Is Nothing Then
                    If dt1.Rows.Count > 0 Then
                        If IsDBNull(dt1.Rows(0).Item("Description")) Then
                            dbdesc = pramDB
                        Else
                            dbdesc = dt1.Rows(0).Item("Description")

                            If dbdesc = "" Then
                                dbdesc = pramDB
                            End If
                        End If

                    End If
                End If
            End If



            ' A Type value other than NET, SV or DB matches no case and leaves XZ and Desc
            ' unassigned.
            Select Case UCase(fType)
                Case "NET"
                    XZ = "整个网络"
                    Desc = pramALLd
                Case "SV"
                    XZ = "服务器"
                    Desc = svdesc
                Case "DB"
                    XZ = "数据库"
                    Desc = dbdesc

            End Select

            ' Submit1_ServerClick reads these fields back, using Hidden1 to pick the update and
            ' Text2 and Text3 to name its target.
            Hidden1.Value = fType '隐藏的说明是哪一级别的
            Text1.Value = Desc
            Text2.Value = pramSV
            Text3.Value = pramDB

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Response.Write("<script>alert('读取失败,请于管理员联系');</script>")
        Finally
            ' This runs even after a redirect, because Finally executes while the
            ' ThreadAbortException unwinds.
            If myconn Is Nothing Then
            Else
                myconn.Close()
            End If
        End Try
    End Sub

    Private Sub Submit1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Submit1.ServerClick
        Dim Db As New ZaltaTro.ClTo_R.Cls_ReDescribeDataBase
        Dim sv As New ZaltaTro.ClTo_R.Cls_ReDescribeServer
        Dim Net As New ClTo_U.Cls_UpdateQuatatix_Sys
        Dim ty As String
        Dim LevelCode As String
        Dim strSv, strDb As String
        Dim strInfo As String

        Try
            myconn = clPub.Getcn(ClsPub.curSV, ClsPub.curDB)

            If myconn Is Nothing Then
                Response.Redirect("err.aspx?err=4")
            ElseIf myconn.State = ConnectionState.Closed Then
                Response.Redirect("err.aspx?err=4")
            End If

            ' The level comes from the hidden field filled in Page_Load, not from the query
            ' string.
            ty = Request.Form("Hidden1")
            strInfo = Request.Form("Text1")
            LevelCode = ""
            strSv = ""
            strDb = ""

            Select Case UCase(ty)
                Case "NET"
                    ty = "#NET"
                    Net.InfoName = "gAllNet"
                    Net.InfoValue = strInfo
                    ' On failure, the inner handler alerts, closes the window and ends the
                    ' response, so LevelCode and the refresh script below are never reached.
                    Try
                        Net.UpdateQuatatix_Sys(myconn)
                    Catch ex As Exception
                        Response.Write("<script>alert('修改失败,请于管理员联系');</script>")
                        Response.Write("<script>window.close();</script>")
                        Response.End()
                    End Try
                    ' LevelCode becomes the first argument of the opener's UpDatSubject call: -2
                    ' here, -1 for a server and 0 for a database.
                    LevelCode = "-2"

                Case "SV"
                    ty = "#SV"
                    ' Request.Item searches the query string, form, cookies and server variables
                    ' in turn, so the posted Text2 value is found here.
                    sv.Name = Request.Item("Text2")
                    sv.Decription = strInfo
                    Try
                        sv.ReDescribeServer(myconn)
                    Catch ex As Exception
                        Response.Write("<script>alert('修改失败,请于管理员联系');</script>")
                        Response.Write("<script>window.close();</script>")
                        Response.End()
                    End Try
                    LevelCode = "-1"
                    strSv = Request.Item("Text2")

                Case "DB"
                    ty = "#DB"
                    Db.ServerName = Request.Item("Text2")
                    Db.DatabaseName = Request.Item("Text3")
                    Db.Decription = strInfo

                    Try
                        Db.ReDescribeDataBase(myconn)
                    Catch ex As Exception
                        Response.Write("<script>alert('修改失败,请于管理员联系');</script>")
                        Response.Write("<script>window.close();</script>")
                        Response.End()
                    End Try

                    LevelCode = "0"
                    strSv = Request.Item("Text2")
                    strDb = Request.Item("Text3")


                ' RETIER only runs ReTier; LevelCode, strSv and strDb keep their empty initial
                ' values.
                Case "RETIER"
                    Dim tier As New ZaltaTro.ClTo_R.Cls_ReTier

                    tier.ReTier(myconn)

            End Select



            ClsPub.ActionKey = "ReDescription"
            Response.Write("<script>" & vbCrLf)
            ' The names are JavaScript-string encoded because they sit inside single-quoted
            ' literals; for database D1 on server S1, this writes UpDatSubject(0,'S1','D1').
            Response.Write("window.dialogArguments.UpDatSubject(" & LevelCode & ",'" & System.Web.HttpUtility.JavaScriptStringEncode(strSv) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(strDb) & "');" & vbCrLf)
            Response.Write("window.dialogArguments.parent.parent.right.document.all('AddFlag').value=1" & vbCrLf)
            Response.Write("window.dialogArguments.parent.parent.right.document.forms[0].submit()" & vbCrLf)
            Response.Write("self.close()" & vbCrLf)
            Response.Write("</script>")

            ' Response.End throws ThreadAbortException, and the Catch below rethrows it so that
            ' the success script is not followed by the failure alert.
            Response.End()

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Response.Write("<script>alert('修改失败,请于管理员联系');</script>")
            Response.Write("<script>window.close();</script>")
        Finally
            If myconn Is Nothing Then
            Else
                myconn.Close()
            End If
        End Try

    End Sub
End Class
