Imports GARRAVEXLibrary
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClToMod.ClPub
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Partial Public Class Forum_Subject
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Dim clpub As New ClsPub
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs before Page_Load, so the login check based on the SV and DB query values happens before
    ''' any data is read.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用
        InitializeComponent()
        Dim sl As New LoginAnyone
        sl.CheckLogin(Request.QueryString("SV"), Request.QueryString("DB"))
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        ajax.Utility.RegisterTypeForAjax(GetType(Forum_Subject))
        ' The client click runs AttachSubmit first, then posts back as a Click on Submit1, then
        ' disables the button and changes its caption so a second click cannot post the same entry
        ' again.
        Submit1.Attributes.Add("onclick", "AttachSubmit();" & ClientScript.GetPostBackEventReference(Submit1, "Click") & ";this.disabled=true; this.value='提交中...';")

        ' Stores the full requested path with its query string in session on every request,
        ' postbacks included.
        Session("url") = Request.RawUrl
        If Page.IsPostBack = False Then
        End If
        ' Called on every load, postback or not; Submit1_ServerClick calls it again after saving
        ' so the newly added entry appears in the list.
        Call GetForumData()
    End Sub
    ''' <summary>
    ''' Binds the catalog entry for the query-string CID to DataList_main, then pages the daybook
    ''' rows for the same CID five at a time into DataList_Att and writes the pager markup and the
    ''' page/row summary.
    ''' </summary>
    Public Sub GetForumData()
        Dim garravex As New GARRAVEX_UserConn
        Dim conn As SqlConnection = garravex.U_GetSqlDBconn
        Try
        '取目录
        Dim ClsC As New Cls_GetCatalog
        ' CLng throws when CID is missing or not numeric; with no Catch the error propagates after
        ' Finally closes the connection.
        ClsC.CID = CLng(Request.QueryString("CID"))
        DataList_main.DataSource = ClsC.GetCatalog(conn)
        DataList_main.DataBind()
        '显示附件
        Dim clsdaybook As New Cls_GetDaybook
        Dim Pages As Int32
        clsdaybook.CID = CLng(Request.QueryString("CID"))
        Dim pds As New PagedDataSource
        pds.DataSource = clsdaybook.GetDayBook(conn).DefaultView
        pds.AllowPaging = True
        pds.PageSize = 5
        Pages = 0
        ' PageNo is zero-based; when it is absent the first page is shown, and a non-numeric value
        ' makes CInt throw.
        If Request.QueryString("PageNo") <> "" Then
            Pages = CInt(Request.QueryString("PageNo"))
        Else
            Pages = 0
        End If
        ' The lower clamp runs first and the upper clamp second, so for 12 rows (PageCount 3)
        ' PageNo=7 becomes 2 and PageNo=-1 becomes 0.
        If Pages < 0 Then Pages = 0
        If Pages > pds.PageCount - 1 Then Pages = pds.PageCount - 1
        pds.CurrentPageIndex = Pages
        DataList_Att.DataSource = pds
        DataList_Att.DataBind()
        conn.Close()

        Dim CS As New PageCh.AllowCoustomPaging
        PageText.Text = CS.SetAllowCustomPaging(pds.PageCount, pds.CurrentPageIndex, "")
        ' DataSourceCount is the total row count across all pages, not only the rows on the
        ' current page.
        Me.PageMeg.Text = "共" & pds.PageCount & "页/" & pds.DataSourceCount & "条评论"
        Finally
            conn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Loads the whole lookup table on each call and returns the Name of the first row whose MjID
    ''' matches, for example a filter of "MjID=3" when Mjj is 3. When no row matches, it keeps the
    ''' default label set below.
    ''' </summary>
    Public Function GetMJ(ByVal Mjj As Integer) As String
        Dim dt As DataTable
        Dim rr() As DataRow
        GetMJ = "平件"

        Dim garravex As New GARRAVEX_UserConn
        Dim conn As SqlConnection = garravex.U_GetSqlDBconn
        Dim clsMj As New Cls_GetMj()
        dt = clsMj.GetMj(conn)
        rr = dt.Select("MjID=" & Mjj)
        If rr.Length > 0 Then
            GetMJ = rr(0)("Name")
        End If
        conn.Close()
        Return GetMJ
    End Function
    Public Function GetfileDate(ByVal filedate As DateTime)
        Dim garravex As New GARRAVEX_UserConn
        Dim conn As SqlConnection = garravex.U_GetSqlDBconn

        ' ToLocalTime treats an Unspecified or Utc value as UTC and converts it to server local
        ' time. ToString then formats it with the current culture.
        GetfileDate = filedate.ToLocalTime.ToString

        conn.Close()
        Return GetfileDate
    End Function
    ''' <summary>
    ''' Reads the file row for a daybook ID and decodes its third column as GB2312 text. It returns
    ''' an empty string when there is no row or that column is DBNull.
    ''' </summary>
    Public Function Cstring(ByVal reID As Long) As String
        Dim garravex As New GARRAVEX_UserConn
        Dim conn As SqlConnection = garravex.U_GetSqlDBconn
        Dim ClsD As New Cls_GetDayBookFile()
        Dim bytes As Byte()
        Dim encoding As System.Text.Encoding
        Dim dt As Data.DataTable
        ClsD.DayBookID = reID
        dt = ClsD.GetDayBookFile(conn)
        conn.Close()
        If dt.Rows.Count > 0 Then
            If IsDBNull(dt.Rows(0).Item(2)) = True Then
                Cstring = ""
            Else
                bytes = dt.Rows(0).Item(2)
                encoding = System.Text.Encoding.GetEncoding("gb2312")
                Cstring = encoding.GetString(bytes)
            End If
        Else
            Cstring = ""
        End If

    End Function
    ''' <summary>
    ''' Exposed to client script with read/write session access; the links built in GetAtt call it
    ''' through AJAXmainconternt.
    ''' </summary>
    <ajax.AjaxMethod(ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function mainconternt(ByVal CID As Int64, ByVal suffix As String, ByVal Sequence As Integer) As String
        ' Only .htm attachments return content; every other suffix yields an empty string before
        ' any database work is done.
        If suffix <> ".htm" Then
            mainconternt = "" : Exit Function
        End If
        Dim clpub As New ClsPub
        Dim garravex As New GARRAVEX_UserConn
        Dim conn As SqlConnection = garravex.U_GetSqlDBconn
        Dim str As String = ""

        Dim [MyClass] As New Cls_GetFileContent
        [MyClass].CID = CID

        ' Sequence 0 selects the main file table; any other value reads the extension table and
        ' uses Sequence as the row ID.
        If Sequence = 0 Then
            [MyClass].TableName = "FIles"
        Else
            [MyClass].TableName = "Files_Ext"
            [MyClass].ID = Sequence
        End If
        Dim dt As System.Data.DataTable
        Try
            dt = [MyClass].GetFileContent(conn)

            If dt Is Nothing = False Then
                If IsDBNull(dt.Rows(0).Item("Content")) = False Then
                    Dim encoding As System.Text.Encoding
                    Dim bytes As Byte() = dt.Rows(0).Item("Content")
                    Dim s As String
                    encoding = System.Text.Encoding.GetEncoding("gb2312")
                    str = encoding.GetString(bytes)
                    ' The search for "SCRIPT" ignores case, so content containing "<Script>" is
                    ' not returned. Instead the caller receives a notice and a link that opens
                    ' ReadFile.aspx for the same CID and Sequence in a new window.
                    s = str.IndexOf("SCRIPT", System.StringComparison.OrdinalIgnoreCase)
                    If s >= 0 Then
                        str = "<font color='#990000'>附件&nbsp;[" & dt.Rows(0).Item("subject") & "]&nbsp;内容包含JavaScript!</font><br><br><a href='../file/ReadFile.aspx?CID=" & CID & "&Sequence=" & Sequence & "' target='_blank'>点击打开一个新窗口查看!</a>"
                    End If
                End If
            End If
        Catch MySqlError As Exception
            conn.Close()
            Return ""
        End Try
        conn.Close()
        mainconternt = str

    End Function
    ''' <summary>
    ''' The file list is looked up by the query-string CID, while the CID argument is what gets
    ''' written into each row's link.
    ''' </summary>
    Public Function GetAtt(ByVal CID As Int64) As String
        Dim garravex As New GARRAVEX_UserConn
        Dim conn As SqlConnection = garravex.U_GetSqlDBconn
        Dim dt As System.Data.DataTable

        '显示附件
        Dim clsdaybook As New Cls_GetFileList
        clsdaybook.CID = CLng(Request.QueryString("CID"))
        dt = clsdaybook.GetFileList(conn)
        Dim t As String

        Dim suffix, Sequence, subject As Object
        t = "<table width='600' border='0' align='center' cellpadding='0' cellspacing='0' bgcolor='#FFFFFF'"
        t += "							style='font-size:12px;border: 1px solid #E4EBF9; '>"
        t += "							<tr style='font-weight:bold; color:#E4EBF9;'>"
        t += "								<td width='8%' height='20' align='center' bgcolor='#FBFBFB' style='border-bottom: 1px solid #E4EBF9; border-right: 1px solid #E4EBF9;'>序号</td>"
        t += "								<td width='66%' align='center' bgcolor='#FBFBFB' style='border-bottom: 1px solid #E4EBF9; border-right: 1px solid #E4EBF9;'>文件名</td>"
        t += "							</tr>"
        ' The number shown in the first column is the zero-based row index.
        For i As Integer = 0 To dt.Rows.Count - 1
            subject = dt.Rows(i)("subject")
            Sequence = dt.Rows(i)("Sequence")
            suffix = dt.Rows(i)("suffix")
            Dim objGetCreat As New GARRAVEX_GetCreat
            Dim ImgPath As String = objGetCreat.GetSufImgPath(suffix, 0, 0, 0, "", "16", False)


            t += "							<tr>"
            t += "								<td height='18' align='center' bgcolor='#FFFFFF' style='border-bottom: 1px " & _
             "dashed #E4EBF9; '>" & i.ToString & "</td>"
            ' The icon path and the subject are HTML-encoded, and the suffix goes through JsArg
            ' because it sits inside a quoted script argument within an href. CID and Sequence are
            ' numeric values inserted as they are.
            t += "								<td bgcolor='#FFFFFF' style='border-bottom: 1px dashed #E4EBF9; '><img src=""" & Server.HtmlEncode(ImgPath) & """ width='16' height='16'><a href=""" & _
                                    "Javascript:AJAXmainconternt(" & CID & ",'" & JsArg(suffix) & "'," & Sequence & ");"">" & _
                                    Server.HtmlEncode(Convert.ToString(subject)) & "</a></td>"
            t += "							</tr>"

        Next
        t += "							<tr>"
        t += "								<td height='2' align='center' bgcolor='#FFFFFF'></td>"
        t += "								<td bgcolor='#FFFFFF'></td>"

        t += "							</tr>"
        t += "						</table>"

        conn.Close()
        GetAtt = t
    End Function
    ''' <summary>
    ''' Backslashes are escaped first so the backslashes added for quotes and line breaks are not
    ''' doubled again; for example, a\b becomes a\\b. The result is then HTML-encoded because it is
    ''' placed inside an attribute.
    ''' </summary>
    Private Function JsArg(ByVal v As Object) As String
        Return Server.HtmlEncode(Convert.ToString(v).Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n"))
    End Function
    ''' <summary>
    ''' Each call opens its own connection and reloads the rights for the CID, so Exchange and dell
    ''' query once for each row they render.
    ''' </summary>
    Public Function GetR() As Boolean
        Dim [MyClass] As New ZaltaTro.ClTo_G.Cls_GetRight
        Dim garravex As New GARRAVEX_UserConn
        Dim conn As SqlConnection = garravex.U_GetSqlDBconn
        [MyClass].ID = Request.QueryString("CID")
        [MyClass].GetRight(conn)
        conn.Close()
        GetR = [MyClass].CanWrite
    End Function
    Public Function Exchange(ByVal Sequence As Integer) As String
        If GetR() Then
            ' Opens ExchangeZW in a 355 by 200 window for the extension-table item, carrying the
            ' session's SV and DB values.
            Exchange = "<a href='#' onclick=""fGhzw('../file/ExchangeZW.aspx?SV=" & ClsPub.SV & "&DB=" & ClsPub.DB & "&TypeX=Files_Ext&ItemID=" & _
                Request.QueryString("CID") & "&BatchX=" & 0 & "&SequenceX=" & Sequence & "',355,200);"">更换</a>"
        Else
            Exchange = "-"
        End If
    End Function
    Public Function dell(ByVal Sequence As Integer) As String
        ' VB's And does not short-circuit, so GetR still runs when Sequence is 0. The main file,
        ' Sequence 0, never gets a delete link.
        If Sequence <> 0 And GetR() Then
            dell = "<a href='../dele.aspx?SV=" & ClsPub.SV & "&DB=" & ClsPub.DB & "&deltype=DelAtt&BatchID=" & 0 & "&Sequence=" & Sequence & "&itemID=" & Request.QueryString("CID") & "' >删除</a>"
        Else
            dell = "-"
        End If
    End Function
    Public Function GetRe() As String
        GetRe = " <a href='Forum_Attend.aspx?CID=" + Request.QueryString("CID") + "'><img src='images/Forum_Re.gif'  border='0'></a>"
    End Function
    ''' <summary>
    ''' Saves a new comment for the CID; when Checkbox1 is checked the author name is replaced by a
    ''' fixed label. SendToName is set only when Text1 is non-empty.
    ''' </summary>
    Private Sub Submit1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Submit1.ServerClick
        Dim AddDayBook As New AddDayBook
        Dim garravex As New GARRAVEX_UserConn
        AddDayBook.CID = CLng(Request.QueryString("CID"))
        AddDayBook.Address = Request.UserHostAddress
        If Checkbox1.Checked = True Then
            AddDayBook.Author = "身份已隐藏"
        Else
            AddDayBook.Author = garravex.UserCName
        End If
        If Text1.Value <> String.Empty Then
            AddDayBook.SendToName = Text1.Value
        End If

        Dim DayBookID As Long
        ' addb has to run first because the new DayBookID it returns is passed to the editor when
        ' extracting the HTML and images to store.
        DayBookID = AddDayBook.addb
        AddDayBook.WriteFile(DayBookID, EditControl1.GetInnerHTML_hasImg(DayBookID))
        Call GetForumData()
    End Sub
End Class
