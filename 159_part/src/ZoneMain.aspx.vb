Imports GARRAVEXLibrary
Imports System
Imports System.Data.SqlClient

Partial Public Class blog_ZoneMain
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The postback call follows AttachSubmit so the client script runs first; the button is
        ' then disabled and relabelled to discourage repeat clicks.
        Button1.Attributes.Add("onclick", "AttachSubmit();" + Page.ClientScript.GetPostBackEventReference(Button1, "Click") + ";this.disabled=true; this.value='提交中...';")
        ' Binding runs only on the first request so that postbacks do not rebind before their
        ' handlers; Button1_ServerClick rebinds itself after saving.
        If Me.Page.IsPostBack = False Then
            BindDataList_Att()
        End If
        ' Set on every request, including postbacks; only the catalog name is HTML-encoded, not
        ' the img markup beside it.
        ReToBlog.Text = "<img border='0' src='images/indexbbs_19a.jpg'>返回" & Server.HtmlEncode(GetName())

    End Sub
    ''' <summary>
    ''' Looks up the current catalog from the CID in the query string, then its parent through PID,
    ''' and returns the parent's Subject; if a lookup yields no row, Rows(0) throws.
    ''' </summary>
    Function GetName() As String
        Dim ClP As New GARRAVEX_Public
        Dim tabF As DataTable = ClP.P_GetCatalog(Request.QueryString("CID"))
        Dim tab As DataTable = ClP.P_GetCatalog(tabF.Rows(0)("PID"))
        Dim CatName As String = tab.Rows(0)("Subject")
        Return (CatName)
    End Function

    ''' <summary>
    ''' Only entries whose Suffix is exactly ".htm" are read; any other suffix returns four
    ''' non-breaking spaces as a placeholder body.
    ''' </summary>
    Function GetFileText(ByVal CID As Long) As String
        Dim pub As New ClsPub
        Dim cnS As SqlConnection = pub.cnQuatatix
        Dim StrTextIn As String = ""
        Dim ClP As New GARRAVEX_Public
        Dim tab As DataTable = ClP.P_GetCatalog(CID)
        Dim IsTextF As Integer
        If tab.Rows(0)("Suffix").ToString <> ".htm" Then
            StrTextIn = "&nbsp;&nbsp;&nbsp;&nbsp;"

            Return (StrTextIn)
        End If

        Dim cls As New ZaltaTro.ClTo_G.Cls_GetFileContent

        cls.CID = CID
        cls.TableName = "FIles"
        Dim tabContent As DataTable
        Try
            tabContent = cls.GetFileContent(cnS)

            If Not tabContent Is Nothing Then
                If Not IsDBNull(tabContent.Rows(0)("Content")) Then
                    ' Content holds raw bytes decoded as GB2312; a null column leaves the result
                    ' empty.
                    Dim TextB() As Byte = tabContent.Rows(0)("Content")
                    Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
                    StrTextIn = Enc.GetString(TextB)
                End If
            End If
            IsTextF = StrTextIn.ToUpper.IndexOf("SCRIPT")

            ' The body is blanked if it contains "script" in any case, or a tag with an on-event
            ' attribute after whitespace, a slash or a quote, e.g. "<div onclick = x>".
            If IsTextF >= 0 OrElse System.Text.RegularExpressions.Regex.IsMatch(StrTextIn, "<[^>]*[\s/""']on[a-z]+\s*=", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                StrTextIn = ""
            End If
        Catch ex As Exception
            cnS.Close()
            StrTextIn = ""
            Return (StrTextIn)
        End Try
        cnS.Close()
        Return (StrTextIn)
    End Function

    Sub BindDataList_Att()
        Dim cp As New GARRAVEX_File
        Dim tab1 As DataTable = cp.P_GetCatalog(Request.QueryString("CID"))
        Subject.Text = Server.HtmlEncode(tab1.Rows(0)("Subject").ToString())
        Dim fd As Date = tab1.Rows(0)("FileDate")
        FileDate.Text = fd.ToShortDateString

        ' GetFileText and GetAtt each open and close their own connection, separate from dbconS.
        Cat_Text.Text = GetFileText(Request.QueryString("CID")) & "<br><br>" & GetAtt(Request.QueryString("CID"))

        Dim dbconS As SqlConnection = cp.U_GetSqlDBconn
        Try
        '-以下藉用数据权限检查-
        Dim cls As New ZaltaTro.ClTo_G.Cls_GetDaybook
        cls.CID = Request.QueryString("CID")

        Dim PageDs As New System.Web.UI.WebControls.PagedDataSource

        PageDs.DataSource = cls.GetDayBook(dbconS).DefaultView

        PageDs.AllowPaging = True
        ' The Page query value is 1-based while CurrentPageIndex is 0-based; e.g. Page=3 gives
        ' index 2, showing rows 11–15, with links to Page=2 and, unless page 3 is last, Page=4.
        PageDs.PageSize = 5
        Dim ActivePage As Integer = 0

        ' A missing Page parameter comes back as Nothing, which VB treats as equal to "", so page
        ' 1 is shown.
        If Request.QueryString("Page") = "" Then
            ActivePage = 1
        Else
            ActivePage = Request.QueryString("Page")
        End If
        PageDs.CurrentPageIndex = ActivePage - 1
        PageID.Text = ActivePage

        ' Prev and next URLs are set only when a neighbouring page exists.
        If Not PageDs.IsFirstPage Then
            LnkPrev.NavigateUrl = Request.CurrentExecutionFilePath() & "?CID=" & Request.QueryString("CID") & "&Page=" & ActivePage - 1
        End If
        If Not PageDs.IsLastPage Then
            LnkNext.NavigateUrl = Request.CurrentExecutionFilePath() & "?CID=" & Request.QueryString("CID") & "&Page=" & ActivePage + 1
        End If

        DataList_Att.DataSource = PageDs
        DataList_Att.DataBind()

        Finally
            ' Closes the connection whether binding succeeds or throws.
            dbconS.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the body of one reply by decoding column index 2 of the first row as GB2312; no row
    ''' or a null column gives "", and every path closes the connection first.
    ''' </summary>
    Function Cstring(ByVal reID As Long) As String
        Dim cp As New GARRAVEX_UserConn
        Dim dbconS As SqlConnection = cp.U_GetSqlDBconn
        Dim cls As New ZaltaTro.ClTo_G.Cls_GetDayBookFile
        cls.DayBookID = reID
        Dim tab As DataTable = cls.GetDayBookFile(dbconS)

        If tab.Rows.Count > 0 Then
            If Not IsDBNull(tab.Rows(0)(2)) Then
                Dim TextB() As Byte = tab.Rows(0)(2)
                Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
                Dim strText As String = Enc.GetString(TextB)
                dbconS.Close()
                Return (strText)
            Else
                dbconS.Close()
                Return ("")
            End If
        Else
            dbconS.Close()
            Return ("")
        End If
    End Function
    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Dim newDayBook As New AddDayBook

        newDayBook.CID = Request.QueryString("CID")
        newDayBook.Address = Request.UserHostAddress
        If Checkbox1.Checked = True Then
            ' When Checkbox1 is checked, a fixed hidden-identity label replaces the user's name.
            newDayBook.Author = "用户身份已隐藏"
        Else
            newDayBook.Author = ClsPub.curCName
        End If
        ' addb returns the new reply's ID, which must exist before the body is written because
        ' both WriteFile and the editor's image handling are keyed by it.
        Dim ReId As Long = newDayBook.addb

        '以下写内容文件
        newDayBook.WriteFile(ReId, EditControl1.GetInnerHTML_hasImg(ReId))
        ' Page_Load skips binding on postback, so the list is rebound here to show the new reply.
        BindDataList_Att()
    End Sub
    Function GetAtt(ByVal CID As Long) As String

        Dim pub As New ClsPub
        Dim cnS As SqlConnection = pub.cnQuatatix
        Dim StrHtmlIn As String = ""
        '-以下藉用数据权限检查-
        Dim clas As New ZaltaTro.ClTo_G.Cls_GetFileList
        clas.CID = Request.QueryString("CID")
        Dim tabHadFile As DataTable = clas.GetFileList(cnS)
        Dim FileName As String = ""
        Dim Sequence1 As String = ""
        Dim sufx As String = ""
        For i As Integer = 0 To tabHadFile.Rows.Count - 1
            FileName = tabHadFile.Rows(i)("subject")
            Sequence1 = tabHadFile.Rows(i)("Sequence")
            sufx = tabHadFile.Rows(i)("suffix")
            Dim CID1 As Long = tabHadFile.Rows(i)("CID")
            StrHtmlIn = StrHtmlIn & "<b>文件:</b><br>"

            Dim be As New GARRAVEX_GetCreat
            Dim Imgfilename As String = be.GetSufImgPath(sufx, 0, 0, 0, "", "16", False)
            ' The name sits both inside a single-quoted title attribute and in the link text, so
            ' quotes are encoded too; Sequence is URL-encoded for the query string.
            Dim FileNameHtml As String = Server.HtmlEncode(FileName).Replace("'", "&#39;")
            StrHtmlIn = StrHtmlIn & "&nbsp;&nbsp;&nbsp;&nbsp;<img src='" & Imgfilename & "' width='16' height='16'><a href='../File/ReadFile.aspx?CID=" & CID1.ToString & "&Sequence=" & Server.UrlEncode(Sequence1.ToString) & "&nIdx=null' " & " target='blank' title='" & FileNameHtml & "'>" & FileNameHtml & "</a>"
        Next
        cnS.Close()
        Return (StrHtmlIn)
    End Function

    ''' <summary>
    ''' Redirects to the grandparent catalog, e.g. CID 30 with PID 20, whose PID is 10, goes to
    ''' ExchangeZone.aspx?CID=10.
    ''' </summary>
    Private Sub ReToBlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReToBlog.Click
        Dim cp As New GARRAVEX_Public
        Dim tabF As DataTable = cp.P_GetCatalog(Request.QueryString("CID"))
        Dim tab As DataTable = cp.P_GetCatalog(tabF.Rows(0)("PID"))
        Response.Redirect("ExchangeZone.aspx?CID=" & tab.Rows(0)("PID").ToString)
    End Sub
End Class
