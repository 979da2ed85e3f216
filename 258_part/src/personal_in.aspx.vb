Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Page_Load drives the page: it opens the connection chosen by the SV and DB query values, reads
''' two system flags, then GetUserInfo, Bindl1 and GetPic fill the public fields and the list with
''' HTML fragments, counts and quota text.
''' </summary>
Public Class personal_In
    Inherits System.Web.UI.Page
    Public UserCName, tel, unit, job, addr As String
    Public SV, DB, sSv, sDb As String
    Dim uid As String
    Dim psw As String
    ''' <summary>
    ''' Both counts come from the user's registration row in GetUserInfo and stay 0 when no row is
    ''' returned.
    ''' </summary>
    Public CatCount, FileCount As Integer
    ''' <summary>
    ''' After GetUserInfo these are megabytes, not bytes; SSize is the remaining quota and is set
    ''' only when a limit exists.
    ''' </summary>
    Public Size, SSize As Decimal
    Public strSize, strSSize As String
    Public Pic, Uname As String
    Public Description As String
    ''' <summary>
    ''' Whole-number percentage text such as "25%", or "0%" when there is no quota.
    ''' </summary>
    Public percentSize As String
    ''' <summary>
    ''' Allowed quota in megabytes after GetUserInfo; 0 means no limit.
    ''' </summary>
    Public SizeCount As Decimal
    Public strSizeCount As String
    Public BoardTitle As String
    ''' <summary>
    ''' Taken from the CID query value; a missing value converts to 0, and non-numeric text throws.
    ''' </summary>
    Public CID As Integer
    ''' <summary>
    ''' Shares this page's connection through cnQuatatix, which Page_Load assigns right after
    ''' opening it.
    ''' </summary>
    Private clpub As New ClsPub
    Dim GARRAVEX_U As New GARRAVEXLibrary.GARRAVEX_UserConn

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Cat_Name As System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DataList2 As System.Web.UI.WebControls.DataList
    Protected WithEvents AddFlag As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Opened once per request in Page_Load and passed to every data call on the page.
    ''' </summary>
    Public tempDBcon As SqlConnection
    Protected WithEvents Patch As System.Web.UI.WebControls.Label

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Filled by gDbInfo from system parameters; MisCheckWork controls Button1, and HasMailBox
    ''' decides which list Bindl1 builds.
    ''' </summary>
    Private MisCheckWork, HasMailBox As Boolean
    Public Gcount As String = CType(0, String)
    Public Gmore As String = "[更多]"
    ''' <summary>
    ''' Bindl1 fills these with the total and overdue text; MWcount is set only in the pending-items
    ''' branch.
    ''' </summary>
    Public Mcount As String = ""
    Public MWcount As String = ""
    ''' <summary>
    ''' Page_Load first points this at the mailbox; Bindl1 replaces it with a file-list link
    ''' whenever announcements are shown.
    ''' </summary>
    Public Mmore As String
    ''' <summary>
    ''' Read from the user's row in GetUserInfo; GetPic depends on it, so GetUserInfo must run
    ''' first.
    ''' </summary>
    Public ClassID As Integer

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        SV = Request.QueryString("SV")
        DB = Request.QueryString("DB")
        Me.Mmore = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><a href=""../ProcessMail/MailBox.aspx?SV=" & Server.UrlEncode(SV) & "&DB=" & Server.UrlEncode(DB) & "&CkId=1""><font color=""#808080"">更多</font></a>"
        CID = CType(Request.QueryString("CID"), Integer)
        ' The user connection is reset only when both values are present and at least one differs
        ' from its current setting; if either is empty, the current setting is kept.
        If (SV <> "" And DB <> "") AndAlso (SV <> GARRAVEX_U.SerSVName Or DB <> GARRAVEX_U.SerDBName) Then GARRAVEX_U.U_ReSet(SV, DB)
        Dim GARRAVEX_Publics As New GARRAVEXLibrary.GARRAVEX_Public
        Patch.Text = GARRAVEX_Publics.P_GetPath(CType(CID, Long))
        GARRAVEX_Publics = Nothing
        '客户端不用缓存内容
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        ' Every data object on the page takes this identity and password from the shared ClsPub
        ' values.
        uid = ClsPub.OperationUid
        psw = ClsPub.Password
        sSv = ClsPub.SV
        sDb = ClsPub.DB

        Session.Remove("toPage")

        ' The connection must be set before GetUserInfo, Bindl1 and GetPic, which all query
        ' through it.
        Me.tempDBcon = clpub.Getcn(Me.SV, Me.DB)
        clpub.cnQuatatix = Me.tempDBcon

        MisCheckWork = gDbInfo("MisCheckWork")
        HasMailBox = gDbInfo("MisMailBox")
        ' Order matters: GetUserInfo sets ClassID, which GetPic reads afterwards.
        GetUserInfo()
        Bindl1()
        Pic = GetPic()
        Me.Cat_Name.Text = ClsPub.curCName
        If Me.MisCheckWork = True Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Turns a system parameter into a flag: empty or "0" gives False, "1" gives True, and anything
    ''' else goes through CBool, so "True" works but text such as "yes" throws InvalidCastException.
    ''' </summary>
    Function gDbInfo(ByVal InfoName As String) As Boolean
        Dim SS As New GARRAVEX.System.GetQuatatix_Sys
        Dim Str As String = SS.GetSysPara(InfoName)
        If Str = "" Then
            gDbInfo = False
        Else
            If Str = "0" Then
                gDbInfo = False
            ElseIf Str = "1" Then
                gDbInfo = True
            Else
                gDbInfo = CBool(Str)
            End If
        End If

    End Function
    ''' <summary>
    ''' Passes this page's identity and CID to the catalog object, then takes the first row's
    ''' subject as the page title; with no rows, the existing Title is returned unchanged.
    ''' </summary>
    Public Function getTitle() As String
        CType(clpub.Gca, ZaltaTro.ClToMod.ClsAcNew).OperationUid = CInt(Me.uid)
        CType(clpub.Gca, ZaltaTro.ClToMod.ClsAcNew).Password = Me.psw
        CType(clpub.Gca, ZaltaTro.ClToMod.ClsAcNec).CID = CLng(Me.CID)

        Dim dt As DataTable = clpub.Gca.GetCatalog(Me.tempDBcon)

        If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
            Me.Title = CType(dt.Rows(0)("subject"), String)
        End If

        Return Me.Title

    End Function

    ''' <summary>
    ''' Loads the user's registration row and builds the quota text. Byte values become megabytes by
    ''' dividing by 1048576. Values above 1 MB use two decimals in MB, smaller ones use KB. For
    ''' example, 524288 bytes gives 0.5, which is shown as 512KB. With a 100 MB quota and 25 MB
    ''' used, SSize is 75 and percentSize is "25%".
    ''' </summary>
    Public Sub GetUserInfo()
        Dim dt As DataTable
        Dim GRegUser As New ZaltaTro.ClTo_G.Cls_GetRegUser

        CType(GRegUser, ZaltaTro.ClToMod.ClsAcNew).OperationUid = Me.uid
        CType(GRegUser, ZaltaTro.ClToMod.ClsAcNew).Password = Me.psw

        dt = GRegUser.GetRegUser(Me.tempDBcon)
        If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
            Me.FileCount = CType(clpub.TrimNullEmpty(dt.Rows(0)("filecount"), 0), Integer)
            Me.CatCount = CType(clpub.TrimNullEmpty(dt.Rows(0)("CategoryCounts"), 0), Integer)
            ' A null size or quota becomes 0, and a quota of 0 then takes the no-limit branch
            ' below.
            If (IsDBNull(dt.Rows(0)("Size"))) Then Me.Size = New Decimal() Else Me.Size = dt.Rows(0)("Size")
            If (System.Convert.IsDBNull(dt.Rows(0)("AllowSize"))) Then Me.SizeCount = New Decimal() Else Me.SizeCount = dt.Rows(0)("AllowSize")
            Me.tel = dt.Rows(0)("YDDH").ToString
            Me.unit = dt.Rows(0)("GZDW").ToString
            Me.job = dt.Rows(0)("DRZW").ToString
            Me.addr = dt.Rows(0)("DWDZ").ToString
            Me.ClassID = CType(dt.Rows(0)("CID"), Integer)
        End If

        Me.Size = Me.Size / 1048576
        Me.SizeCount = Me.SizeCount / 1048576

        Me.strSize = IIf(Me.Size > 1, "<strong>" & Format(Me.Size, "f2") & "</strong>MB", "<strong>" & Format(Me.Size * 1024, "f0") & "</strong>KB")
        ' With no quota, the limit and the remaining text both show the fixed no-limit label, and
        ' the percentage is 0.
        If Me.SizeCount = 0 Then
            Me.strSizeCount = "未限制"
            Me.strSSize = "未限制"
            Me.percentSize = "0%"
        Else
            Me.strSizeCount = IIf(Me.SizeCount > 1, "<strong>" & Format(Me.SizeCount, "f2") & "</strong>MB", "<strong>" & Format(Me.SizeCount * 1024, "f0") & "</strong>KB")
            Me.SSize = Me.SizeCount - Me.Size
            ' Convert.ToInt32 rounds half to even, so 12.5 becomes 12.
            Me.percentSize = System.Convert.ToInt32(Me.Size / Me.SizeCount * 100) & "%"
            Me.strSSize = IIf(Me.SSize > 1, "<strong>" & Format(Me.SSize, "f2") & "</strong>MB", "<strong>" & Format(Me.SSize * 1024, "f0") & "</strong>KB")
        End If
    End Sub
    ''' <summary>
    ''' The parameter holds a packed value, not a phone number. ArrayValue parses it, and the "Mj"
    ''' and "Emy" items are read from it. The literal words 平件 and 普通 are removed, so an item that
    ''' is only that word adds nothing. Each remaining item becomes red bold text. Nothing or empty
    ''' input returns "".
    ''' </summary>
    Public Function EmgSec(ByVal tel) As String
        Dim str As String
        str = ""
        If Not tel Is Nothing Then
            If tel.ToString <> "" Then
                Dim ar As New GARRAVEX.DbFun.ArrayValue(tel.ToString)
                Dim mj, Emg As String
                mj = CStr(ar.MyItem("Mj")).Replace("平件", "").Trim
                Emg = CStr(ar.MyItem("Emy")).Replace("普通", "").Trim
                If mj <> "" Then
                    str &= "<b style='color:ff0000'> " & mj & "</b>"
                End If
                If Emg <> "" Then
                    str &= "<b style=' color:ff0000'> " & Emg & "</b>"
                End If
            End If
        End If
        Return str
    End Function
    ''' <summary>
    ''' The subject is HTML-encoded once and used as both the link text and the tooltip. Items whose
    ''' process equals 提醒 link to the prompt page, carrying SV, DB and ui as Id. All others link to
    ''' the mail view without SV and DB.
    ''' </summary>
    Public Function StrSubMail(ByVal Str As String, ByVal CID As String, ByVal MID As String, ByVal BID As String, ByVal seq As String, ByVal procs As String, ByVal ui As Integer) As String
        Dim _str As String
        Str = Server.HtmlEncode(Str)
        If procs = "提醒" Then
            _str = "<a href='../PromptInfo/PromptInfoService.aspx?SV=" & Server.UrlEncode(SV) & "&DB=" & Server.UrlEncode(DB) & "&CID=" & CID & "&Id=" & ui & "&MailID=" & MID & "&BatChID=" & BID & "&Sequence=" & seq & "' target='_blank' title='" & Str & "'>" & Str & "</a>"
        Else
            _str = "<a href='../ProcessMail/MailView_new.aspx?CID=" & CID & "&BatChID=" & BID & "&MailID=" & MID & "&Sequence=" & seq & "' title='" & Str & "' target='_blank'>" & Str & "</a>"
        End If
        Return _str
    End Function
    Public Function StrSubAid(ByVal SubjectTitle As String, ByVal CID As String) As String
        ' The tooltip holds the full encoded subject, while the visible text is cut to a width of
        ' 19 by ellipsisStr.
        Return "<a href='../File/readfile.aspx?CID=" & CID & "' target='_blank' title='" & Server.HtmlEncode(SubjectTitle) & "'>" & Server.HtmlEncode(Me.ellipsisStr(SubjectTitle, 19)) & "</a>"
    End Function
    Public Function DateShort(ByVal Time As DateTime) As String
        '返回日期
        Return Time.ToShortDateString
    End Function
    ''' <summary>
    ''' Cuts text to a display width in which characters above code 255 count as 2 and others as 1,
    ''' and appends "…" when the text is cut. Text that fits returns unchanged.
    ''' </summary>
    Public Function ellipsisStr(ByVal str As String, ByVal strlen As Integer) As String
        '返回截取后的整理
        Dim Str_less As String = str
        ' Text of at most half the width always fits, even if every character is wide. For width
        ' 19, that is 9 characters or fewer (width 18 at most).
        If str.Length <= strlen / 2 Then
            Return Str_less
        End If
        Dim strBuff As String = ""
        Dim iLen As Integer = 0
        Dim iChLen As Integer = 0
        Dim ascnum As Integer = 0
        Dim ii As Integer = 0
        iLen = str.Length
        For ii = 0 To iLen - 1
            ascnum = Asc(str.Chars(ii))
            ' Asc can return a negative value for double-byte characters; adding 65536 brings it
            ' into the positive range so the wide test counts it.
            If ascnum < 0 Then
                ascnum = ascnum + 65536
            End If

            If (ascnum > 255) Then
                iChLen = iChLen + 2
            Else
                iChLen = iChLen + 1
            End If

            ' Example: twelve wide characters at width 19 reach 18 after nine characters, and the
            ' tenth makes 20, so nine characters plus "…" are returned.
            If iChLen > strlen Then
                Str_less = strBuff & "…"
                Exit For
            Else
                strBuff = strBuff & str.Substring(ii, 1)
            End If
        Next
        Return Str_less
    End Function

    ''' <summary>
    ''' Builds a three-column table, which is title HTML, time and status HTML, and binds its first
    ''' page to DataList2. If HasMailBox is set but the version is neither NETWEB nor MYINFOBOX, dv
    ''' stays Nothing and nothing is bound.
    ''' </summary>
    Sub Bindl1()

        Dim pageSource As New PagedDataSource
        Dim dv As DataView = Nothing
        Dim dt2 As DataTable = New DataTable

        dt2.Columns.Add(New DataColumn("SubjectTitle", Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("SubjectTime", Type.GetType("System.DateTime")))
        dt2.Columns.Add(New DataColumn("SubjectStatus", Type.GetType("System.String")))

        Dim userVer As String = ClsPub.cUserVer

        If Me.HasMailBox Then
            ' The version comparison ignores case.
            If userVer.ToUpper = "NETWEB" Then
                '待办信件
                BoardTitle = "待办事宜"
                Dim GpIn As New ZaltaTro.ClTo_G.Cls_GetUserProcessing
                CType(GpIn, ZaltaTro.ClToMod.ClsAcNew).OperationUid = Me.uid
                CType(GpIn, ZaltaTro.ClToMod.ClsAcNew).Password = Me.psw
                GpIn.Para = 1
                ' Only items from the last month up to now are requested.
                GpIn.StartDate = Now().AddMonths(-1)
                GpIn.EndDate = Now()
                Dim dt3 As DataTable = GpIn.GetUserProcessing(Me.tempDBcon)
                Dim iOverdue As Integer

                If Not (dt3 Is Nothing) AndAlso dt3.Rows.Count > 0 Then
                    Dim dr2 As DataRow = Nothing
                    Dim dr3 As DataRow
                    For Each dr3 In dt3.Rows
                        dr2 = dt2.NewRow
                        ' The row title is the process name, a colon, the link from StrSubMail,
                        ' and the markers from EmgSec.
                        dr2("SubjectTitle") = dr3.Item("Process") & ":" & Me.StrSubMail(dr3.Item("description"), dr3.Item("CID"), dr3.Item("MailID"), dr3.Item("BATCH"), dr3.Item("SEQUENCE"), dr3.Item("Process"), dr3.Item("UID")) & Me.EmgSec(dr3.Item("Tel"))
                        dr2("SubjectTime") = dr3.Item("MailToTime")
                        dr2("SubjectStatus") = Me.ItemState(CType(dr3.Item("MailtoTime"), Date), CType(dr3.Item("ProcessState"), Short))
                        ' State 11 is the same state that ItemState shows as overdue, so this
                        ' count matches the red labels.
                        If dr3.Item("ProcessState") = 11 Then
                            iOverdue += 1
                        End If
                        dt2.Rows.Add(dr2)
                    Next
                End If
                ' Set even when the count is 0.
                Me.MWcount = "," & iOverdue & "件过期未办"
                Me.Mcount = "共" & dt2.Rows.Count & "件"

                ' These rows keep the order the query returned, and only the first 15 are shown.
                pageSource.PageSize = 15
                dv = New DataView(dt2)
            ElseIf userVer.ToUpper() = "MYINFOBOX" Then
                '最新公告

                BoardTitle = "最新公告"
                Dim cid1 As Integer
                ' The announcement category comes from the system parameter gAID, and CInt throws
                ' if it is not numeric.
                cid1 = CInt(ClsPub.getSysP(Me.tempDBcon, "gAID"))

                Me.Mmore = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><a href=""../FileList/Filelist.aspx?SV=" & Server.UrlEncode(SV) & "&DB=" & Server.UrlEncode(DB) & "&CID=" & cid1 & """><font color=""#808080"">更多</font></a>"

                Dim dt As DataTable
                dt = clpub.getCategory(Me.tempDBcon, Me.uid, Me.psw, Int32.Parse(cid1), CType(0, Short))
                If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                    Dim dr As DataRow = Nothing
                    Dim dr1 As DataRow
                    For Each dr1 In dt.Rows
                        dr = dt2.NewRow
                        dr("SubjectTitle") = Me.StrSubAid(dr1.Item("Subject"), dr1.Item("ID"))
                        dr("SubjectTime") = dr1.Item("FileDate")
                        dr("SubjectStatus") = Me.ItemState(CType(dr1.Item("FileDate"), Date), 0)
                        dt2.Rows.Add(dr)
                    Next
                End If

                Me.Mcount = "共" & dt2.Rows.Count & "件"
                ' Announcements are sorted newest first, and only the first 16 are shown.
                pageSource.PageSize = 16
                dv = New DataView(dt2, "", "SubjectTime desc", System.Data.DataViewRowState.CurrentRows)
            End If
        Else
            '最新公告

            BoardTitle = "最新公告"
            Dim cid1 As Integer
            cid1 = CInt(ClsPub.getSysP(Me.tempDBcon, "gAID"))

            Me.Mmore = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><a href=""../FileList/Filelist.aspx?SV=" & Server.UrlEncode(SV) & "&DB=" & Server.UrlEncode(DB) & "&CID=" & cid1 & """><font color=""#808080"">更多</font></a>"

            Dim dt As DataTable
            dt = clpub.getCategory(Me.tempDBcon, Me.uid, Me.psw, Int32.Parse(cid1), CType(0, Short))
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                Dim dr As DataRow = Nothing
                Dim dr1 As DataRow
                For Each dr1 In dt.Rows
                    dr = dt2.NewRow
                    dr("SubjectTitle") = Me.StrSubAid(dr1.Item("Subject"), dr1.Item("ID"))
                    dr("SubjectTime") = dr1.Item("FileDate")
                    dr("SubjectStatus") = Me.ItemState(CType(dr1.Item("FileDate"), Date), 0)
                    dt2.Rows.Add(dr)
                Next
            End If

            Me.Mcount = "共" & dt2.Rows.Count & "件"
            pageSource.PageSize = 16
            dv = New DataView(dt2, "", "SubjectTime desc", System.Data.DataViewRowState.CurrentRows)
        End If


        If Not dv Is Nothing Then
            pageSource.DataSource = dv
            pageSource.AllowPaging = True
            ' Only page 0 is ever bound, so rows beyond the page size are reached through the
            ' "more" link instead.
            pageSource.CurrentPageIndex = 0
            Me.DataList2.DataSource = pageSource
            Me.DataList2.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Adds a "new" icon when the date is less than one day old, and status 11 replaces it with the
    ''' overdue label. For example, an item from 20 hours ago gets the icon. Announcements pass 0,
    ''' so they can only get the icon.
    ''' </summary>
    Function ItemState(ByVal Mydate As DateTime, ByVal sStatus As Short) As String
        Dim str As String
        str = ""
        If Mydate.AddDays(1).CompareTo(DateTime.Now) > 0 Then
            str = "<img border='0' src='images/new.gif'>"
        End If
        If sStatus = 11 Then
            str = "<font color='#FF0000'>已过期</font>"
        End If

        Return str
    End Function
    ''' <summary>
    ''' Queries the Files_Ext row with ID 1 for the user's ClassID. An image tag of 90 by 110 is
    ''' returned for any non-null result, even an empty table. Double-clicking the image calls the
    ''' client function fGhzw with the exchange page.
    ''' </summary>
    Function GetPic() As String
        Dim Str As String
        Dim dt As DataTable
        Str = ""
        Dim FC As New ZaltaTro.ClTo_G.Cls_GetFileContent

        CType(FC, ZaltaTro.ClToMod.ClsAcNec).CID = Me.ClassID
        CType(FC, ZaltaTro.ClToMod.ClsAcNew).OperationUid = Me.uid
        CType(FC, ZaltaTro.ClToMod.ClsAcNew).Password = Me.psw
        FC.TableName = "Files_Ext"
        FC.ID = 1
        dt = FC.GetFileContent(Me.tempDBcon)
        If dt Is Nothing Then Return ""
        Str = "<IMG src='../File/ReadFile.aspx?CID=" & CStr(Me.ClassID) & "&Sequence=1'  onDblClick=""fGhzw('../File/ExchangeZW.aspx?TypeX=Files_Pic&ItemID=" & CStr(Me.ClassID) & "&BatchX=" & 0 & "&SequenceX=" & 1 & "',430,300);"" width='90' height='110'>"
        Return Str
    End Function

    ''' <summary>
    ''' Sends the user to the check-in page, passing UserUID from a newly created UserConn.
    ''' </summary>
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim UserConn As New GARRAVEX.UserConn.UserConn
        Response.Redirect("../QKSystem/CheckinMain.aspx?XUID=" & UserConn.UserUID)
    End Sub

End Class
