Imports System.IO
Imports System.IO.Stream
Imports System.StringComparer
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Public Class organization
    Inherits System.Web.UI.Page

    Public UserCName As String
    Public YDDH As String
    Public GZDW As String
    Public DRZW As String
    Public CatCount As Integer
    Public FileCount As Integer
    Public Size As Integer
    Public SSize As String
    Public Uname As String
    Public Description As String
    Public linK As String
    Dim clpub As New ClsPub
    Public SV As String
    Public DB As String
    Public tempDBcon As System.Data.SqlClient.SqlConnection
    Public SizeCount As Integer
    Dim uid As Integer
    Dim psw As String
    Dim cid As Integer
    Public sSv As String
    Public sDb As String
    Public categoryN1, categoryN2 As String
    Dim GARRAVEX_U As New GARRAVEXLibrary.GARRAVEX_UserConn
    Public Gcount1 As String = 0
    Public Gcount2 As String = 0
    Public Gmore1 As String = "[更多]"
    Public Gmore2 As String = "[更多]"
    Public Mcount As String = 0
    Public MWcount As String = 0
    Public Mmore As String
    ''' <summary>
    ''' Control runs in a fixed order. It settles the server and database, builds the mail link,
    ''' sets the breadcrumb path and the no-cache headers, and opens one connection. Bindl1, Bindl2
    ''' and Bindl3 then run in that order, and getTitle runs last. All of them share tempDBcon.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SV = Request.QueryString("SV")
            DB = Request.QueryString("DB")
            ' The query-string value is converted implicitly to Integer. A missing or non-numeric
            ' CID throws here, and the Catch below stops the rest of the page setup.
            cid = Request.QueryString("CID")
            If Not SV = ClsPub.curSV Or Not DB = ClsPub.curDB Then SV = "" : DB = "" ' only the session's own server and database, never one the request names
            ' After the previous line, SV and DB are either empty or equal to the session's
            ' values. The connection object is reset only when its stored server or database names
            ' differ.
            If Not SV = "" And Not DB = "" Then
                If Not SV = GARRAVEX_U.SerSVName Or Not DB = GARRAVEX_U.SerDBName Then
                    GARRAVEX_U.U_ReSet(SV, DB)
                End If
            Else
                ' With no usable values in the query string, the page falls back to the session's
                ' own server and database.
                SV = ClsPub.curSV
                DB = ClsPub.curDB
            End If
            ' This is built after SV and DB are settled, so the mailbox link carries the same
            ' server and database the page itself uses.
            Mmore = "<a href='../ProcessMail/MailBox.aspx?sv=" & SV & "&db=" & DB & "&ckid=1'>[更多]</a>"

            Dim DBCpub = New GARRAVEXLibrary.GARRAVEX_Public
            Patch.Text = DBCpub.P_GetPath(cid)
            DBCpub = Nothing
            Response.Buffer = True
            Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
            Response.Expires = 0
            Response.CacheControl = "No-Cache"
            Response.AddHeader("Pragma", "No-Cache")

            Uname = ClsPub.curCName
            uid = ClsPub.OperationUid
            psw = ClsPub.Password

            sSv = ClsPub.SV
            sDb = ClsPub.DB
            ' This single connection is also handed to clpub. Every bind method and getTitle read
            ' through it, and the Finally block closes it.
            tempDBcon = clpub.Getcn(SV, DB)
            clpub.cnQuatatix = tempDBcon
            Bindl1()
            Bindl2()
            Bindl3()
            Me.Cat_Name.Text = getTitle()
        Catch ex As Exception
            ' Any exception is only traced, so the page still renders with whatever lists and
            ' fields were filled before the failure.
            System.Diagnostics.Trace.TraceError(ex.ToString())
        Finally
            ' The guard is needed because an exception can occur before Getcn assigns the
            ' connection.
            If Not tempDBcon Is Nothing Then
                tempDBcon.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns the category subject. As a side effect, it fills Description from the category's
    ''' file content, so Description stays Nothing when no content row exists.
    ''' </summary>
    Function getTitle() As String
        Dim tempTitle As String = ""
        ' GetCatalog reads the category from Gca.CID, so the ID must be assigned first.
        clpub.Gca.CID = cid
        Dim dts As DataTable = clpub.Gca.GetCatalog(tempDBcon)
        If Not dts Is Nothing AndAlso dts.Rows.Count > 0 Then
            tempTitle = dts.Rows(0)("subject")
        End If
        dts = clpub.getFileInfo(tempDBcon, uid, psw, "Files", cid, 0)
        If Not dts Is Nothing AndAlso dts.Rows.Count > 0 Then
            If Not IsDBNull(dts.Rows(0)("ConTent")) Then
                '描述
                Dim Byt() As Byte = dts.Rows(0)("ConTent")
                Dim utf8 As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
                Description = utf8.GetString(Byt)
                '去除没有效的HTML
                Description = System.Text.RegularExpressions.Regex.Replace(Description, "<script\b[^>]*>[\S\s]*?</script\s*>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
                ' Content that is only whitespace after script removal is treated as empty.
                If Description.Trim() = String.Empty Then
                    Description = ""
                End If
            End If
        End If
        getTitle = tempTitle
    End Function
    ''' <summary>
    ''' Titles longer than 18 characters show their first 16 plus "...". A 20-character title
    ''' therefore displays as 19 characters, while one of exactly 18 is shown whole.
    ''' </summary>
    Public Function StrSub(ByVal Str As String, ByVal CID As String) As String
        If Str.Length > 18 Then
            Str = Left(Str, 16) + "..."
            StrSub = "<a href='../file/readfile.aspx?CID=" + CID + "' target='_blank'>" & Str & "</a>"
        Else
            StrSub = "<a href='../file/readfile.aspx?CID=" + CID + "' target='_blank'>" & Str & "</a>"
        End If
    End Function
    ''' <summary>
    ''' Subjects over 99 characters show only the first 10 plus "...". The full subject is kept in
    ''' the title attribute so it appears on hover.
    ''' </summary>
    Public Function StrSubMail(ByVal Str As String, ByVal CID As String, ByVal BID As String, ByVal seq As String) As String
        If Str.Length > 99 Then
            StrSubMail = Left(Str, 10) + "..."
            StrSubMail = "<a href='MailProcessingView.aspx?CID=" + CID & "&BatChID=" & BID & "&Sequence=" & seq & "' target='_blank' title='" & Str & "'>" & StrSubMail & "</a>"
        Else
            StrSubMail = "<a href='MailProcessingView.aspx?CID=" + CID & "&BatChID=" & BID & "&Sequence=" & seq & "' target='_blank' title='" & Str & "'>" & Str & "</a>"
        End If
    End Function
    ''' <summary>
    ''' The icon shows while the item is less than one day old. An item dated 23 hours ago gets it;
    ''' one dated 25 hours ago does not.
    ''' </summary>
    Public Function Isnew(ByVal YDate As Date) As String
        Dim Cachedate As Date
        Cachedate = YDate.AddDays(1)
        If Cachedate.CompareTo(Now) > 0 Then
            Isnew = "<img src='images/new.gif' width='28' height='11'>"
        Else
            Isnew = ""
        End If
    End Function
    Public Function DateShort(ByVal Time As Date) As String
        ' The output follows the server's current culture short-date format.
        DateShort = Time.ToShortDateString
    End Function
    ''' <summary>
    ''' Finds the child category marked "mireMexOrgNews" and lists up to 7 of its newest items in
    ''' DataList1. If several children carry the marker, the last one read wins, and subCatID stays
    ''' 0 when none does.
    ''' </summary>
    Public Sub Bindl1()
        Dim dttemp As DataTable
        Dim dvtemp As DataView
        Dim clsopen As New ZaltaTro.ClTo_O.Cls_OpenCategory
        Dim subCatID As Integer
        Dim tempcn As SqlConnection = tempDBcon
        clsopen.OperationUid = clpub.Gca.OperationUid
        clsopen.Password = clpub.Gca.Password
        clsopen.CID = cid
        dttemp = clsopen.OpenCategory(tempcn)
        Dim dr As DataRow
        If Not dttemp Is Nothing AndAlso dttemp.Rows.Count > 0 Then
            For Each dr In dttemp.Rows
                ' The DBNull check must come first, because converting DBNull to String with CType
                ' throws.
                If Not IsDBNull(dr("GDBH")) Then
                    If CType(dr("GDBH"), String) = "mireMexOrgNews" Then
                        subCatID = CType(dr("ID"), Integer)
                        categoryN1 = CType(dr("Subject"), String)
                    End If
                End If
            Next
        End If

        ' With no matching child, "more" is shown as grey text without a link, and DataList1 is
        ' left unbound.
        If subCatID = 0 Then
            Gmore1 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><font color=""#808080"">更多</font>"
        Else
            Gmore1 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><a href='../Blog/MyArticle.aspx?CID=" + cid.ToString + "' target='_self'><font color=""#808080"">更多</font></a>"
            Dim Psize As New PagedDataSource
            Dim clsopen1 As New ZaltaTro.ClTo_O.Cls_OpenCategory
            clsopen1.CID = subCatID
            clsopen1.OperationUid = clpub.Gca.OperationUid
            clsopen1.Password = clpub.Gca.Password
            dttemp = clsopen1.OpenCategory(tempcn)
            If Not dttemp Is Nothing AndAlso dttemp.Rows.Count > 0 Then
                ' Rows whose suffix starts with "#" are excluded, and the rest are sorted by
                ' descending ID. Gcount1 counts every remaining row, while the pager shows only
                ' the first 7.
                dvtemp = New DataView(dttemp, "suffix NOT LIKE '#%'", "ID DESC", DataViewRowState.CurrentRows)
                Gcount1 = dvtemp.Count
                Psize.DataSource = dvtemp
                Psize.AllowPaging = True
                Psize.PageSize = 7
                Psize.CurrentPageIndex = 0
                Me.DataList1.DataSource = Psize
                DataList1.DataBind()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Mirrors Bindl1 for the "mireMexOrgComm" child. It fills categoryN2, Gcount2, Gmore2 (linking
    ''' ExchangeZone) and DataList3.
    ''' </summary>
    Public Sub Bindl3()
        Dim dttemp As DataTable
        Dim dvtemp As DataView
        Dim clsopen As New ZaltaTro.ClTo_O.Cls_OpenCategory
        Dim subCatID As Integer
        Dim tempcn As SqlConnection = tempDBcon
        clsopen.OperationUid = clpub.Gca.OperationUid
        clsopen.Password = clpub.Gca.Password
        clsopen.CID = cid
        dttemp = clsopen.OpenCategory(tempcn)
        Dim dr As DataRow
        If Not dttemp Is Nothing AndAlso dttemp.Rows.Count > 0 Then
            For Each dr In dttemp.Rows
                If Not IsDBNull(dr("GDBH")) Then
                    If CType(dr("GDBH"), String) = "mireMexOrgComm" Then
                        subCatID = CType(dr("ID"), Integer)
                        categoryN2 = CType(dr("Subject"), String)
                    End If
                End If
            Next
        End If

        If subCatID = 0 Then
            Gmore2 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><font color=""#808080"">更多</font>"
        Else
            Gmore2 = "<img border=""0"" src=""images/indexbbs_18.jpg"" width=""16"" height=""16""><a href='../Blog/ExchangeZone.aspx?CID=" + cid.ToString + "' target='_self'><font color=""#808080"">更多</font></a>"
            Dim Psize As New PagedDataSource
            Dim clsopen1 As New ZaltaTro.ClTo_O.Cls_OpenCategory
            clsopen1.CID = subCatID
            clsopen1.OperationUid = clpub.Gca.OperationUid
            clsopen1.Password = clpub.Gca.Password
            dttemp = clsopen1.OpenCategory(tempcn)
            If Not dttemp Is Nothing AndAlso dttemp.Rows.Count > 0 Then
                dvtemp = New DataView(dttemp, "suffix NOT LIKE '#%'", "ID DESC", DataViewRowState.CurrentRows)
                Gcount2 = dvtemp.Count
                Psize.DataSource = dvtemp
                Psize.AllowPaging = True
                Psize.PageSize = 7
                Psize.CurrentPageIndex = 0
                DataList3.DataSource = Psize
                DataList3.DataBind()
                ' tempcn is the same object as tempDBcon, so this closes the page's shared
                ' connection before getTitle runs.
                tempcn.Close()
            End If

        End If


    End Sub
    ''' <summary>
    ''' Binds the category's rights list to DataList2, five rows per page. It also builds the edit
    ''' link only when the current user holds a nonzero right code on the category.
    ''' </summary>
    Public Sub Bindl2()
        Dim clsgetF As New ZaltaTro.ClTo_G.Cls_GetCategoryRight
        Dim dttemp As DataTable
        Dim dvtemp As DataView
        clsgetF.OperationUid = ClsPub.OperationUid
        ' 2 ^ 11 is a Double and concatenates as "2048", so the value sent is the password
        ' followed by ",###2048".
        clsgetF.Password = ClsPub.Password & ",###" & 2 ^ 11
        clsgetF.ID = cid
        dttemp = clsgetF.GetCategoryRight(tempDBcon)
        If Not dttemp Is Nothing AndAlso dttemp.Rows.Count > 0 Then
            Dim myrows As DataRow
            Dim RID As Integer
            Dim UserName As String
            For Each myrows In dttemp.Rows
                RID = dttemp.Rows(0).Item("RID")
                UserName = dttemp.Rows(0).Item("UserName")
                If (RID And 0) Then
                    dttemp.Rows.Remove(myrows)
                    dttemp.AcceptChanges()
                End If
            Next
        End If
        Dim clsGetRight As New ZaltaTro.ClTo_G.Cls_GetRight
        clsGetRight.OperationUid = uid
        clsGetRight.Password = psw
        clsGetRight.ID = cid
        clsGetRight.GetRight(tempDBcon)
        ' A right code of 0 leaves linK as Nothing, so no edit link is rendered.
        Dim RI As Integer = clsGetRight.RightCode
        If RI <> 0 Then
            ' Math.random makes each dialog URL distinct, so the browser cannot serve a cached
            ' edit page.
            linK = "<a href=""#"" onclick=""callDialog1('HtmlFile.aspx?Title=组织简介编辑&cid=" & cid & "&'+Math.random(),540,435)"" style='cursor:hand'>编辑</a>"
        End If
        Dim ds As New DataView
        Dim Psov As PagedDataSource
        ' With no rights rows, DataList2 is left unbound and renders empty.
        If Not dttemp Is Nothing AndAlso dttemp.Rows.Count > 0 Then
            ds = New DataView(dttemp)
            Psov = New PagedDataSource
            Psov.PageSize = 5
            Psov.DataSource = ds
            Psov.AllowPaging = True
            Psov.CurrentPageIndex = 0
            DataList2.DataSource = Psov
            DataList2.DataBind()

        End If
    End Sub

    ''' <summary>
    ''' The expired marker replaces the new icon. An item dated yesterday with ProcSta "11" shows
    ''' only the red "已过期" text.
    ''' </summary>
    Public Function ItemState(ByVal Mydate As Date, ByVal ProcSta As String) As String
        Dim ss As String = ""
        If Mydate.AddDays(1).CompareTo(Date.Now) > 0 Then
            ss = "<img border='0' src='images/new.gif'>"
        End If
        If ProcSta = "11" Then
            ss = "<font color='#FF0000'>已过期</font>"
        End If
        ItemState = ss
    End Function


    ''' <summary>
    ''' Selecting an item in DataList3 runs no code.
    ''' </summary>
    Protected Sub DataList3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataList3.SelectedIndexChanged

    End Sub
End Class
