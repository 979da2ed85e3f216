Imports System.Text
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_G

''' <summary>
''' Page that, for the category named by the cid query value, shows that category's title, its
''' owner's profile fields and two lists of the newest files from two tagged subcategories.
''' Page_Load fills the public fields so the page markup can read them.
''' </summary>
Public Class personal_Out
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public UserCName As String
    Public YDDH As String
    Public XB As String
    Public DWDZ As String
    Public SZBM As String
    Public GZDW As String
    Public DRZW As String
    Public UUID As Integer
    Public description As String
    Public remark As String
    Public Uname As String
    Private clpub As New ClsPub
    Public ClassID As Integer
    Public SizeCount As Integer
    Private uid As Integer
    Private psw As String
    Public sSv As String
    Public sDb As String
    Public SV As String
    Public DB As String
    Private cid As Integer
    Public categoryN1 As String
    Public categoryN2 As String
    ''' <summary>
    ''' The server and database of this connection object are switched by U_ReSet only when the
    ''' requested pair differs from the one it already holds.
    ''' </summary>
    Private GARRAVEX_U As New GARRAVEXLibrary.GARRAVEX_UserConn
    Public tempDBcon As SqlClient.SqlConnection
    ''' <summary>
    ''' The numeric literal 0 is converted implicitly, so the field starts as the string "0".
    ''' </summary>
    Public Gcount As String = 0
    Public Gmore1 As String
    Public Gmore2 As String

#Region " Web 窗体设计器生成的代码 "


    Protected WithEvents Cat_Name As System.Web.UI.WebControls.Label

    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList

    Protected WithEvents DataList2 As System.Web.UI.WebControls.DataList

    Protected WithEvents AddFlag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Patch As System.Web.UI.WebControls.Label

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
#End Region

    ''' <summary>
    ''' The order matters. The query values, the credentials taken from ClsPub and tempDBcon must
    ''' all be set before Bindl1, Bindl2 and getTitle run, because each of those uses them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面

        SV = Request.QueryString("SV")
        DB = Request.QueryString("DB")
        ' With Option Strict off, the query string is converted to Integer. A missing cid becomes
        ' 0, and a non-numeric cid throws.
        cid = Request.QueryString("cid")
        If SV <> ClsPub.curSV Or DB <> ClsPub.curDB Then SV = "" : DB = "" ' only the session's own server and database (041's link), never one the request names

        If SV <> "" And DB <> "" Then
            If SV <> GARRAVEX_U.SerSVName Or DB <> GARRAVEX_U.SerDBName Then
                GARRAVEX_U.U_ReSet(SV, DB)
            End If
        End If

        Dim GARRAVEX_P As New GARRAVEXLibrary.GARRAVEX_Public
        Patch.Text = GARRAVEX_P.P_GetPath(cid)
        GARRAVEX_P = Nothing

        ' An absolute expiry one second in the past, together with Expires 0 and the no-cache
        ' headers, makes browsers and proxies fetch the page again each time.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        uid = ClsPub.OperationUid
        psw = ClsPub.Password

        sSv = ClsPub.SV
        sDb = ClsPub.DB

        ' With no server or database given, the connection already stored in clpub.cnQuatatix is
        ' reused. Otherwise a new one from Getcn is stored back into it.
        If SV = "" Or DB = "" Then
            tempDBcon = clpub.cnQuatatix
        Else
            tempDBcon = clpub.Getcn(SV, DB)
            clpub.cnQuatatix = tempDBcon
        End If


        ' The Finally block closes the connection even when a binding step or getTitle throws.
        Try
            Bindl1()
            Bindl2()

            Cat_Name.Text = getTitle()
        Finally
            If Not tempDBcon Is Nothing Then
                tempDBcon.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Reads the catalog row for cid. Its subject becomes the returned title and its owner is used
    ''' to load that user's profile into the public fields. The user's CId then selects file
    ''' content, which is decoded into description. If there is no catalog row, the result is "" and
    ''' the profile fields stay Nothing.
    ''' </summary>
    Public Function getTitle() As String
        clpub.Gca.CID = cid
        clpub.Gca.OperationUid = uid
        clpub.Gca.Password = psw
        Dim dt As DataTable = clpub.Gca.GetCatalog(tempDBcon)
        Dim tTitle As String = ""
        Dim tUid As Integer

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            tTitle = dt.Rows(0).Item("subject")
            tUid = dt.Rows(0).Item("owner")

            Dim ea As New ZaltaTro.ClTo_G.Cls_GetRegUser
            ea.OperationUid = uid
            ea.UID = tUid
            ea.Password = psw
            dt = ea.GetRegUser(tempDBcon)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' IIf evaluates both branches, so ToString also runs on DBNull values.
                    ' DBNull.ToString gives an empty string, so the result is "" either way.
                    Uname = IIf(IsDBNull(dt.Rows(0).Item("UserCName")), "", dt.Rows(0).Item("UserCName").ToString)
                    YDDH = IIf(IsDBNull(dt.Rows(0).Item("YDDH")), "", dt.Rows(0).Item("YDDH").ToString)
                    DWDZ = IIf(IsDBNull(dt.Rows(0).Item("DWDZ")), "", dt.Rows(0).Item("DWDZ").ToString)
                    XB = IIf(IsDBNull(dt.Rows(0).Item("xingbie")), "", dt.Rows(0).Item("xingbie").ToString)
                    GZDW = IIf(IsDBNull(dt.Rows(0).Item("GZDW")), "", dt.Rows(0).Item("GZDW").ToString)
                    SZBM = IIf(IsDBNull(dt.Rows(0).Item("SZBM")), "", dt.Rows(0).Item("SZBM").ToString)
                    DRZW = IIf(IsDBNull(dt.Rows(0).Item("DRZW")), "", dt.Rows(0).Item("DRZW").ToString)

                    ' These two values are assigned without a DBNull check, so a null value in
                    ' either column raises an InvalidCastException.
                    UUID = dt.Rows(0).Item("UID")
                    ClassID = dt.Rows(0).Item("CId")
                    ' ClsPub.OperationUid and ClsPub.Password are the same values Page_Load copied
                    ' into uid and psw.
                    dt = clpub.getFileContent(tempDBcon, ClsPub.OperationUid, ClsPub.Password, ClassID)

                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            If Not IsDBNull(dt.Rows(0).Item("ConTent")) Then
                                Dim b As Byte() = dt.Rows(0).Item("ConTent")
                                ' The stored bytes are treated as GB2312 text. Content saved in
                                ' another encoding would decode into wrong characters.
                                Dim chinese As Encoding = Encoding.GetEncoding("gb2312")
                                description = chinese.GetString(b)
                            End If
                        End If
                    End If

                End If
            End If
        End If

        getTitle = tTitle
    End Function
    ''' <summary>
    ''' Builds a link to readfile.aspx. A title longer than 99 characters is cut to its first 15
    ''' plus "...", so a 100-character title becomes 18 characters while a 99-character title is
    ''' kept whole. A Nothing Str throws on Length.
    ''' </summary>
    Public Function StrSub(ByVal Str As String, ByVal CID As String) As String
        If Str.Length > 99 Then
            Str = Left(Str, 15) + "..."
        End If
        StrSub = "<a href='../file/readfile.aspx?CID=" + CID + "' target='_blank'>" + Str + "</a>"
        Return StrSub
    End Function
    ''' <summary>
    ''' The output follows the short date pattern of the current thread culture.
    ''' </summary>
    Public Function DateShort(ByVal Time As Date) As String
        DateShort = Time.ToShortDateString
    End Function
    ''' <summary>
    ''' Finds the child category tagged "mireMexMyArt" under cid. If one is found, Gmore1 becomes a
    ''' link to MyArticle.aspx and DataList1 is bound to that child's files. If none is found,
    ''' Gmore1 is plain grey text and DataList1 is left unbound.
    ''' </summary>
    Public Sub Bindl1()
        Dim ca As New ZaltaTro.ClTo_O.Cls_OpenCategory
        ca.OperationUid = uid
        ca.Password = psw
        ca.CID = cid
        Dim dt As DataTable = ca.OpenCategory(tempDBcon)
        Dim subCid As Integer
        Dim dr As DataRow
        Dim dv As Data.DataView
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then '获取站内工作的文件列表
            ' When several rows carry the tag, the last one's ID and Subject win.
            For Each dr In dt.Rows
                If Not IsDBNull(dr("GDBH")) Then
                    If CType(dr("GDBH"), String) = "mireMexMyArt" Then
                        subCid = dr("ID")
                        categoryN1 = dr("Subject")
                    End If
                End If

            Next
        End If
        ' subCid stays 0 when no row matched, so a matching row whose ID is 0 is treated the same
        ' as no match.
        If subCid = 0 Then
            Gmore1 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><font color=""#808080"">更多</font>"
        Else
            Gmore1 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><a href='../Blog/MyArticle.aspx?CID=" + cid.ToString + "' target='_self'><font color=""#808080"">更多</font></a>"
            Dim cx As New ZaltaTro.ClTo_O.Cls_OpenCategory
            cx.CID = subCid
            cx.OperationUid = uid
            cx.Password = psw
            dt = cx.OpenCategory(tempDBcon)
            If Not dt Is Nothing Then
                ' Rows whose suffix begins with "#" are dropped, and the rest are sorted by
                ' filedate with the newest first.
                dv = New Data.DataView(dt, "suffix NOT LIKE '#%'", "filedate DESC", Data.DataViewRowState.CurrentRows)
                Dim tpsDat As New PagedDataSource

                tpsDat.DataSource = dv
                tpsDat.AllowPaging = True
                ' Page 0 with size 7 binds at most the first seven sorted rows. With 12 rows, rows
                ' 1 to 7 are shown.
                tpsDat.PageSize = 7
                tpsDat.CurrentPageIndex = 0

                DataList1.DataSource = tpsDat
                DataList1.DataBind()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns a 100×120 image tag for sequence 1 of ClassID if Files_Ext holds such a row,
    ''' otherwise "". ClassID is set only by getTitle, so before getTitle runs the lookup uses 0.
    ''' </summary>
    Function GetPic() As String
        GetPic = ""
        Dim ga As New ZaltaTro.ClTo_G.Cls_GetFileContent
        ga.CID = ClassID
        ga.ID = 1
        ga.OperationUid = uid
        ga.Password = psw
        ga.TableName = "Files_Ext"

        Dim dt As DataTable = ga.GetFileContent(tempDBcon)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                GetPic = "<IMG src='../File/ReadFile.aspx?CID=" & ClassID & "&Sequence=1'  width='100' height='120'>"
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirrors Bindl1, but uses the "mireMexMyComm" tag and fills Gmore2, ExchangeZone.aspx and
    ''' DataList2.
    ''' </summary>
    Public Sub Bindl2()
        Dim ca As New ZaltaTro.ClTo_O.Cls_OpenCategory
        ca.OperationUid = uid
        ca.Password = psw
        ca.CID = cid
        Dim dt As DataTable = ca.OpenCategory(tempDBcon)
        Dim subCid As Integer
        Dim dr As DataRow
        Dim dv As Data.DataView
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then '获取站内工作的文件列表
            For Each dr In dt.Rows
                If Not IsDBNull(dr("GDBH")) Then
                    If CType(dr("GDBH"), String) = "mireMexMyComm" Then
                        subCid = dr("ID")
                        categoryN2 = dr("Subject")
                    End If
                End If
            Next
        End If
        If subCid = 0 Then
            Gmore2 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><font color=""#808080"">更多</font>"
        Else
            Gmore2 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><a href='../Blog/ExchangeZone.aspx?CID=" + cid.ToString + "' target='_self'><font color=""#808080"">更多</font></a>"
            Dim cx As New ZaltaTro.ClTo_O.Cls_OpenCategory
            cx.CID = subCid
            cx.OperationUid = uid
            cx.Password = psw
            dt = cx.OpenCategory(tempDBcon)
            If Not dt Is Nothing Then
                dv = New Data.DataView(dt, "suffix NOT LIKE '#%'", "filedate DESC", Data.DataViewRowState.CurrentRows)
                Dim tpsDat As New PagedDataSource

                tpsDat.DataSource = dv
                tpsDat.AllowPaging = True
                tpsDat.PageSize = 7
                tpsDat.CurrentPageIndex = 0

                DataList2.DataSource = tpsDat
                DataList2.DataBind()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Shows the new icon when Mydate plus one day is still later than now. For example, a date of
    ''' yesterday at 10:00 checked today at 09:00 counts as new, and any future date counts as new
    ''' too. A ProcSta of "11" overrides the icon with the red expired label.
    ''' </summary>
    Public Function ItemState(ByVal Mydate As DateTime, ByVal ProcSta As String) As String
        Dim pStatus As String = ""
        If Mydate.AddDays(1).CompareTo(Now) > 0 Then
            pStatus = "<img border='0' src='images/new.gif'>"
        End If
        If ProcSta = "11" Then
            pStatus = "<font color='#FF0000'>已过期</font>"
        End If
        ItemState = pStatus
    End Function
    ''' <summary>
    ''' Uses the same 24-hour test as ItemState but returns a fixed 28×11 icon. Any older date gives
    ''' "".
    ''' </summary>
    Public Function Isnew(ByVal YDate As DateTime) As String
        If YDate.AddDays(1).CompareTo(Now) > 0 Then
            Isnew = "<img src='images/new.gif' width='28' height='11'>"
            Exit Function
        End If
        Isnew = ""
    End Function
End Class
