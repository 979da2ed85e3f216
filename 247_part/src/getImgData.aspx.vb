Imports ZaltaTro
Imports ZaltaTro.ClTo_C
Imports ZaltaTro.ClTo_G
Imports GARRAVEX
Imports GARRAVEX.UserConn
Imports System.Data.SqlClient

Partial Public Class File_getImgData
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles each request by the XType value: "ReadScript" and "ReadDBImg" each load a table
    ''' through a connection and pass a view of it to ResponseOut, and any other value writes no
    ''' body. In both branches, Uid and Psw go to the fetch object before the fetch runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Put user code to initialize the page here
        Dim LoginAnyone As New LoginAnyone
        LoginAnyone.CheckLogin("", "")

        ' Output stays buffered until the Flush in ResponseOut, so the content type and status can
        ' still be set before anything is sent.
        Me.Response.Buffer = True

        Dim xType As String
        xType = Me.Request("XType")

        Select Case xType
            Case "ReadScript"
                Dim xGetUserScript As New ClTo_G.Cls_GetUserScript
                Dim xUserConn As New UserConn
                Dim Conn As SqlClient.SqlConnection
                Dim Uid As Integer = 0
                Dim Psw As String = String.Empty

                Try
                    Conn = xUserConn.GetSqlDBconn
                    Uid = xUserConn.UserUID
                    Psw = xUserConn.UserPsw

                    ' There are two fallback paths here, a Nothing connection or a
                    ' NullReferenceException from UserConn. Both switch to GetDdbcConFromUrl,
                    ' which also overwrites Uid and Psw through its ByRef parameters.
                    If Conn Is Nothing Then Conn = GetDdbcConFromUrl(Uid, Psw)
                Catch ex As NullReferenceException
                    Conn = GetDdbcConFromUrl(Uid, Psw)
                End Try

                xGetUserScript.OperationUid = Uid
                xGetUserScript.Password = Psw


                Dim dtb As DataTable = Nothing
                Try
                    dtb = xGetUserScript.GetUserScript(Conn)
                Finally
                    ' The connection is closed in Finally, so it closes even if the fetch throws,
                    ' and the exception still propagates.
                    If Not Conn Is Nothing Then Conn.Close()
                End Try

                Dim dtbView As DataView = Nothing
                If Not dtb Is Nothing Then
                    ' An empty filter and sort keep every current row, but ResponseOut sends only
                    ' the first one.
                    dtbView = New DataView(dtb, "", "", DataViewRowState.CurrentRows)
                End If

                If Not dtbView Is Nothing Then
                    ResponseOut(dtbView)
                End If

            Case "ReadDBImg"
                Dim xGetFileContent As New ClTo_G.Cls_GetFileContent
                Dim xUserConn As New UserConn
                Dim Conn As SqlClient.SqlConnection
                Dim Uid As Integer = 0
                Dim Psw As String = String.Empty

                Try
                    Conn = xUserConn.GetSqlDBconn
                    Uid = xUserConn.UserUID
                    Psw = xUserConn.UserPsw

                    If Conn Is Nothing Then Conn = GetDdbcConFromUrl(Uid, Psw)
                Catch ex As NullReferenceException
                    Conn = GetDdbcConFromUrl(Uid, Psw)
                End Try

                xGetFileContent.OperationUid = Uid
                xGetFileContent.Password = Psw
                ' TableName carries the table name and the trimmed ImgID in one comma-joined
                ' string.
                xGetFileContent.TableName = "DayBookImg,###" & Trim(Request("ImgID"))

                Dim vSystemID, vBillDescID, vImgID As String
                vSystemID = Trim(Request("dayBookID"))
                ' CLng throws InvalidCastException when BID or dayBookID is not numeric, so the
                ' fetch never runs.
                vBillDescID = CLng(Request("BID"))
                vImgID = Trim(Request("ImgID"))

                xGetFileContent.CID = CLng(vSystemID)
                xGetFileContent.ID = CLng(vBillDescID)
                Dim dtb As DataTable = Nothing
                Try
                    dtb = xGetFileContent.GetFileContent(Conn)
                Finally
                    If Not Conn Is Nothing Then Conn.Close()
                End Try

                Dim dtbView As DataView = Nothing
                If Not dtb Is Nothing Then
                    ' Single quotes in ImgID are doubled so the value stays a literal in the
                    ' RowFilter expression. For example, A'1 becomes ImgID='A''1'.
                    dtbView = New DataView(dtb, "ImgID='" & Replace(vImgID, "'", "''") & "'", "", DataViewRowState.CurrentRows)
                End If

                If Not dtbView Is Nothing Then
                    ResponseOut(dtbView)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' An empty view gives a 404 with no body. Otherwise the first row's Suffix chooses the content
    ''' type and its Content bytes are written and flushed.
    ''' </summary>
    Sub ResponseOut(ByVal dataV As DataView)

        If dataV.Count = 0 Then
            Me.Response.StatusCode = 404
            Exit Sub
        End If

        Dim dataSuffix As String = Trim(dataV(0)("Suffix"))
        Dim serverSuffix As String = String.Empty

        Select Case LCase(dataSuffix)
            Case ".gif"
                serverSuffix = "image/gif"
            Case ".jpg", ".jpeg", "jpeg"
                serverSuffix = "image/jpeg"
            Case ".bmp"
                serverSuffix = "image/bmp"
            Case Else
                serverSuffix = "image/*"
        End Select
        Me.Response.ContentType = serverSuffix

        Me.Response.BinaryWrite(dataV(0)("Content"))
        Me.Response.Flush()

    End Sub

    ''' <summary>
    ''' The server, database and role credentials come from ASClass.DbConn. The operating user id
    ''' and password come from request fields X5 and X6 and are written back to the caller.
    ''' </summary>
    Function GetDdbcConFromUrl(ByRef uid As Integer, ByRef psw As String) As SqlClient.SqlConnection
        Dim xConnectDb As New Cls_ConnectDb
        Dim Conn As SqlClient.SqlConnection
        Dim xServerName As String = ASClass.DbConn.SvName ''服务器名(SysInitVal.ini，不取请求的X1)
        Dim xDatabaseName As String = ASClass.DbConn.DbName ''数据库(同上，不取X2)
        Dim xUser_uid As String = ASClass.DbConn.RoleName ''用户名(同上，不取X3)
        Dim xUser_Pwd As String = ASClass.DbConn.RolePsw ''密码(同上，不取X4)
        Dim xuser As String = Me.Request("X5")
        Dim xPwd As String = Me.Request("X6")
        ' CInt throws InvalidCastException if X5 is not numeric, and that exception is not the one
        ' the callers catch.
        uid = CInt(xuser)
        psw = xPwd
        xConnectDb.ServerName = xServerName
        xConnectDb.DatabaseName = xDatabaseName
        xConnectDb.User_uid = xUser_uid
        xConnectDb.User_Pwd = xUser_Pwd
        Conn = xConnectDb.Connect(Nothing)
        Return Conn
    End Function

End Class
