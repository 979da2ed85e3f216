' Builds the descriptive text for a properties page whose scope comes from the query string: the
' whole network by default, a server when SV is given, or a database when both SV and DB are
' given. It first uses the session's current server and database, then switches to the target
' database for database-level settings. A positive CID also looks up that container's suffix.
' Results are left in public string fields.
Imports System.Data.SqlClient

Public Class Property_RootProp
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Filled by Page_Load: fType is "NET", "SV" or "DB", and XZ is the readable scope label.
    ''' </summary>
    Public SVdesc, DBdesc, Netdesc, fType, Desc, XZ, urlsv, urldb, svn, dbn As String
    Public psw, Suffix, usr, gAID, gARCpreID, gSendID, gInbox, gBbsID As String
    Public CID As Int64
    Public uid, _uid As Integer
    Private clpub As New ClsPub
    Private dbcon As SqlConnection
    Private dt As DataTable

    Protected Overloads ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected Overloads ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            usr = ClsPub.curName
            uid = ClsPub.OperationUid
            psw = ClsPub.Password
            svn = ClsPub.curSV
            dbn = ClsPub.curDB
            urlsv = Trim(Request.QueryString("SV"))
            urldb = Trim(Request.QueryString("DB"))
            ' Val gives 0 for a missing or non-numeric CID, so the CID block below is skipped.
            CID = Val(Request.QueryString("CID"))

            ' This first connection is to the session's current server and database, and serves
            ' the network and server lookups.
            dbcon = clpub.Getcn(svn, dbn)
            fType = "NET"           '网络
            Netdesc = clpub.getNetDesc(dbcon)
            XZ = "整个网络"
            If urlsv <> "" Then
                fType = "SV"
                dt = clpub.getServers(dbcon, uid, psw, svn, urlsv)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    SVdesc = dt.Rows(0)("Description")
                    XZ = "服务器"
                End If
            End If
            ' Database scope needs both values and replaces "SV". Unlike the server branch, XZ is
            ' set even when no database row is found.
            If urlsv <> "" And urldb <> "" Then
                fType = "DB"            '数据库
                dt = clpub.getDatabases(dbcon, uid, psw, svn, urldb)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    DBdesc = dt.Rows(0)("Description")
                End If
                XZ = "数据库"

                ' Closes the session connection before opening one to the requested server and
                ' database, which every lookup below uses.
                If Not dbcon Is Nothing Then dbcon.Close()
                dbcon = clpub.Getcn(urlsv, urldb)
                _uid = clpub.getDBUID(dbcon, usr, psw)

                ' Each setting follows the same pattern: an empty value becomes the "未设置"
                ' placeholder, otherwise getPath resolves it.
                gAID = ClsPub.getSysP(dbcon, "gAID")
                If gAID = "" Then
                    gAID = "未设置"
                Else
                    gAID = clpub.getPath(dbcon, gAID)
                End If
                gARCpreID = ClsPub.getSysP(dbcon, "gARCpreID")
                If gARCpreID = "" Then
                    gARCpreID = "未设置"
                Else
                    gARCpreID = clpub.getPath(dbcon, gARCpreID)
                End If

                gBbsID = ClsPub.getSysP(dbcon, "gBbsID")
                If gBbsID = "" Then
                    gBbsID = "未设置"
                Else
                    gBbsID = clpub.getPath(dbcon, gBbsID)
                End If

                ' Per-user keys come from _uid in the target database. For example, _uid 5 gives
                ' "gSEND5" and "g5".
                gSendID = ClsPub.getSysP(dbcon, "gSEND" & _uid)
                If gSendID = "" Then
                    gSendID = "未设置"
                Else
                    gSendID = clpub.getPath(dbcon, gSendID)
                End If
                gInbox = ClsPub.getSysP(dbcon, "g" & _uid)
                If gInbox = "" Then
                    gInbox = "未设置"
                Else
                    gInbox = clpub.getPath(dbcon, gInbox)
                End If

            End If
            If CID > 0 Then                ' "#Tpls"模板"#RecycleBin"回收站
                ' Without both SV and DB, getSuffix runs on the session connection.
                If urlsv <> "" And urldb <> "" Then
                    If Not dbcon Is Nothing Then dbcon.Close()
                    dbcon = clpub.Getcn(urlsv, urldb)
                    _uid = clpub.getDBUID(dbcon, usr, psw)
                End If

                Suffix = clpub.getSuffix(dbcon, CID)
                If Suffix = "#Tpls" Then
                    XZ = "模板"
                End If
                If Suffix = "#RecycleBin" Then
                    XZ = ClsPub.curCName & "的回收站"
                End If

            End If

        Catch
        Finally
            ' Closes whichever connection was opened last.
            If Not dbcon Is Nothing Then dbcon.Close()
        End Try
    End Sub

End Class
