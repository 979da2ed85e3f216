Imports System.Web.UI.WebControls

Partial Public Class File_RptLink
    Inherits System.Web.UI.Page
    Public path As String = ""
    ''' <summary>
    ''' Holds the table that BingDG2 loaded most recently. It is not kept across postbacks, so
    ''' getvalue works only after BingDG2 has run in the same request.
    ''' </summary>
    Dim Rptdt As DataTable = Nothing
    Protected WithEvents DataGrid3 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DataGrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text4 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the catalog id that client script writes before posting: mklink links call add(), and
    ''' DataGrid3 double-clicks call del(). Button4 and Button2 then read it.
    ''' </summary>
    Protected WithEvents RtpID As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Filled by a single click on a DataGrid3 row; Button1 updates the link with this id, and an
    ''' empty value means no row was picked.
    ''' </summary>
    Protected WithEvents RtpID2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button2 As System.Web.UI.WebControls.Button
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button4 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The category whose contents DataGrid2 lists. It is posted back with the form, so a value set
    ''' by client script is already in place when Page_Load binds the grid.
    ''' </summary>
    Protected WithEvents CID As System.Web.UI.HtmlControls.HtmlInputHidden

#Region "   Web   窗体设计器生成的代码   "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

    ''' <summary>
    ''' There is no IsPostBack check, so both grids are bound before any event handler runs.
    ''' Handlers that change data bind again afterwards.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Getpath()
        BingDG()
        BingDG2()
    End Sub

    ''' <summary>
    ''' An empty CID falls back to the ID in the first row returned for "#RptTpls". The category's
    ''' rows are then narrowed to suffix ".xls" or any suffix starting with "#"; for example, ".xls"
    ''' and "#Folder" are kept and ".doc" is dropped.
    ''' </summary>
    Public Sub BingDG()
        Dim ff As New GARRAVEXLibrary.GARRAVEX_File
        Dim conn As SqlClient.SqlConnection
        conn = ff.U_GetSqlDBconn()
        If CID.Value = "" Then
            Dim tt As New ZaltaTro.ClTo_E.Cls_ExecFunc
            tt.XType = "#RptTpls"
            Dim tb5 As DataTable = tt.ExecFunc(conn)
            CID.Value = tb5.Rows(0)("ID")
        End If
        If CID.Value = "" Then
            Response.Write("<script>alert('没有可显示的文件');</script>")
        Else
            Dim dts As DataTable = ff.F_OpenCategory(CLng(Me.CID.Value))
            Dim tbs As New DataView(dts, "suffix = '.xls' or suffix like '#*'", "", DataViewRowState.CurrentRows)
            ' The view is kept in the session so DataGrid2 paging can rebind without querying
            ' again.
            Session("tb") = tbs
            DataGrid2.DataSource = tbs
            DataGrid2.DataBind()
            If tbs.Count = 0 Then
                Response.Write("<script>alert('没有可显示的文件');</script>")
            End If
        End If
        conn.Close()

    End Sub
    ''' <summary>
    ''' Reads the report links of the category named by the query string CID, with rptCID 0 and an
    ''' empty Tag.
    ''' </summary>
    Public Sub BingDG2()
        Dim GetRpt As New ZaltaTro.ClTo_G.Cls_GetRpt
        Dim cc As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlClient.SqlConnection
        conn = cc.U_GetSqlDBconn()
        GetRpt.OperationUid = cc.UserUID
        GetRpt.Password = cc.UserPsw
        GetRpt.CID = Request.QueryString("CID")
        GetRpt.rptCID = 0
        GetRpt.Tag = ""
        ' Must be assigned before DataBind, because DataBind raises DataGrid3_ItemDataBound for
        ' each row and that handler reads Rptdt through getvalue.
        Rptdt = GetRpt.GetRpt(conn)
        Me.DataGrid3.DataSource = Rptdt
        Me.DataGrid3.DataBind()

        conn.Close()


    End Sub

    ''' <summary>
    ''' Returns a 16x16 print icon tag followed by RptName as given.
    ''' </summary>
    Public Function Rpt(ByVal RptName As String) As String
        Dim str As String = "<img src='images/Print.ico'  width='16' height='16'>"
        str = str + RptName
        Rpt = str
    End Function

    Public Sub Getpath()
        Dim db As New GARRAVEXLibrary.GARRAVEX_Public
        ' CLng raises an exception when the query string CID is not numeric.
        path = db.P_GetPath(CLng(Request.QueryString("CID")))
    End Sub
    ''' <summary>
    ''' Builds the HTML for one DataGrid2 entry: an icon, a link, emphasis for state, and a marker
    ''' for today's files. The suffix decides what a click does: case 1 opens the item as a
    ''' category, case 2 selects it for linking.
    ''' </summary>
    Public Function mklink(ByVal id As Integer, ByVal Subject As String, ByVal Suffix As String, ByVal Mode As Object, ByVal Children As Object, ByVal FileDate As String, ByVal State As Object) As String

        Dim Retstr As String = ""
        Dim strSubject As String
        Dim strImgPath As String = ""
        Dim intres As Integer

        Dim OldDate As Date
        strSubject = ""
        intres = 0

        ' DBNull is replaced by 0 before the values reach the image lookup and the Mode comparison
        ' below.
        If IsDBNull(Mode) Then
            Mode = 0
        End If
        If IsDBNull(Children) Then
            Children = 0
        End If
        Dim gg As New GARRAVEXLibrary.GARRAVEX_GetCreat
        Retstr = gg.GetSufImgPath(Suffix, Mode, Children, 0, "", "16", False)
        ' UCase makes the match case-insensitive, so "#RptTpls" hits "#RPTTPLS". Both Mode
        ' branches give 1, and every suffix not listed, such as ".xls", falls to 2.
        Select Case UCase(Suffix)
            Case Is = "#ORGCATEGORY"
                If Mode = 50 Or Mode = 51 Then
                    intres = 1
                Else
                    intres = 1
                End If
            Case Is = "#TPLS"
                intres = 2
            Case Is = "#CATEGORYTPLS"
                intres = 1
            Case Is = "#RECYCLEBIN"
                intres = 1
            Case Is = "#CATEGORY"
                intres = 1
            Case Is = "#FOLDER"
                intres = 1
            Case Is = "#RPTTPLS"
                intres = 1
            Case Is = "#FILETPLS"
                intres = 1
            Case Is = "#OTHERFIELDTPLS"
                intres = 1
            Case Is = "#OTHERFIELDTEMPLATE"
                intres = 1
            Case Is = "#ARCHIVE"
                intres = 1
            Case Else
                intres = 2
        End Select
        ' strImgPath starts empty here, so the result begins with a single space.
        strImgPath = strImgPath & " "
        '20060314
        strImgPath = strImgPath & "<img src='" & Retstr & "' hight='16' width='16'>"

        ' In case 1, the link sets CID and clicks Button3 so the list reopens on that category. In
        ' case 2, it sets RtpID and calls the page's add(). Subject is HTML-encoded, while the
        ' integer id is inserted directly.
        Select Case intres
            Case 1
                '类别
                strImgPath = strImgPath & "<a href='#' onclick=document.all('CID').value=" & id & ";document.getElementById('Button3').click();> " & Server.HtmlEncode(Subject)
            Case 2
                strImgPath = strImgPath & "<a href='#' onclick=document.all('RtpID').value=" & id & ";add();> " & Server.HtmlEncode(Subject)
        End Select
        strImgPath = strImgPath & "</a>"

        ' States 1 to 98 are bold. State 91 is then wrapped again in red bold, giving "<b><font
        ' color='Red'><b>...</b></font></b>". States 0 and 99 stay plain.
        If Not IsDBNull(State) Then
            If State > 0 And State < 99 Then
                strImgPath = "<b>" + strImgPath + "</b>"
            End If
            If State = 91 Then
                strImgPath = "<b><font color='Red'>" + strImgPath + "</font></b>"
            End If
        End If

        ' CDate parses FileDate under the current culture, and .Date drops the time. The string on
        ' the right is converted back to a date for the comparison, so a file stamped today at
        ' 15:30 gets the new.gif marker.
        OldDate = CDate(FileDate)
        OldDate = OldDate.Date
        If OldDate = Now.ToShortDateString Then
            strImgPath = strImgPath & "<img border='0' src='images/new.gif'>"
        End If


        mklink = strImgPath

    End Function

    ''' <summary>
    ''' Reached from case 1 links in mklink after CID has been set on the client.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        BingDG()
    End Sub

    Private Sub DataGrid2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid2.PageIndexChanged

        ' Session("tb") is the view saved by the last BingDG in this session, so the pages follow
        ' the category last opened.
        DataGrid2.CurrentPageIndex = e.NewPageIndex
        DataGrid2.DataSource = Session("tb")
        DataGrid2.DataBind()
    End Sub

    Private Sub DataGrid3_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid3.PageIndexChanged

        ' DataGrid3 has no cached source, so paging runs the query again through BingDG2.
        Me.DataGrid3.CurrentPageIndex = e.NewPageIndex
        BingDG2()
    End Sub

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload

    End Sub

    ''' <summary>
    ''' Links the item selected through add() (RtpID) to the query-string category. Its subject is
    ''' taken from the catalog row whose ID matches RtpID.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim upRtp As New ZaltaTro.ClTo_U.Cls_UpdateRpt
        Dim cc As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlClient.SqlConnection
        conn = cc.U_GetSqlDBconn()
        Dim GetCat As New ZaltaTro.ClTo_G.Cls_GetCatalog
        GetCat.CID = RtpID.Value
        GetCat.OperationUid = cc.UserUID
        GetCat.Password = cc.UserPsw
        Dim dt As DataTable = GetCat.GetCatalog(conn)
        Dim dv As New DataView(dt, "ID='" & RtpID.Value & "'", "", DataViewRowState.CurrentRows)
        Dim GetRpt As New ZaltaTro.ClTo_G.Cls_GetRpt
        GetRpt.CID = Request.QueryString("CID")
        GetRpt.OperationUid = cc.UserUID
        GetRpt.Password = cc.UserPsw
        GetRpt.rptCID = 0
        GetRpt.Tag = ""
        Dim db As DataTable = GetRpt.GetRpt(conn)
        upRtp.OperationUid = cc.UserUID
        upRtp.Password = cc.UserPsw
        upRtp.CID = Request.QueryString("CID")
        upRtp.RptCID = RtpID.Value
        upRtp.RptName = dv(0)("subject")
        ' Places the new link after the existing ones: with 3 links already present, Sx becomes 4.
        upRtp.Sx = db.Rows.Count + 1
        upRtp.Tag = ""
        upRtp.UpdateRpt(conn)
        BingDG2()
        conn.Close()
        Response.Write("<script>alert('连接成功!');</script>")
    End Sub

    ''' <summary>
    ''' Filters Rptdt on IDx = i and returns column str of the first match as a string, or "" when
    ''' the value is DBNull.
    ''' </summary>
    Public Function getvalue(ByVal i As String, ByVal str As String) As String
        Dim dd As System.Data.DataView
        dd = New DataView(Rptdt, "IDx='" & i & "'", "", System.Data.DataViewRowState.CurrentRows)
        If Not IsDBNull(dd(0)(str)) Then
            getvalue = dd(0)(str)
        Else
            getvalue = ""
        End If

    End Function
    ''' <summary>
    ''' Hover highlighting for data rows only. The old colour is saved in the page-level script
    ''' variable currentcolcr so onmouseout can restore it.
    ''' </summary>
    Private Sub DataGrid2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid2.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or _
            e.Item.ItemType = ListItemType.AlternatingItem Then

            e.Item.Attributes.Add("onmouseover", _
                                "currentcolcr=this.style.backgroundColor;this.style.backgroundColor='#f7f7f7'")
            e.Item.Attributes.Add("onmouseout", _
                                "this.style.backgroundColor=currentcolcr")


        End If

    End Sub
    Private Sub DataGrid3_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid3.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or _
           e.Item.ItemType = ListItemType.AlternatingItem Then

            e.Item.Attributes.Add("onmouseover", _
                                   "currentcolcr=this.style.backgroundColor;this.style.backgroundColor='#f7f7f7';this.style.cursor='hand';")
            e.Item.Attributes.Add("onmouseout", _
                                  "this.style.backgroundColor=currentcolcr")
            ' Cells(1) holds the row's IDx. A single click on the first cell copies name,
            ' description, tag, order and id into Text1, Text3, Text2, Text4 and RtpID2 for
            ' Button1.
            Dim ColClick As String = "document.getElementById('Text1').value='" & JsString(getvalue(e.Item.Cells(1).Text, "RptName")) & "';"
            ColClick += "document.getElementById('Text3').value='" & JsString(getvalue(e.Item.Cells(1).Text, "Description")) & "';"
            ColClick += "document.getElementById('Text2').value='" & JsString(getvalue(e.Item.Cells(1).Text, "tag")) & "';"
            ColClick += "document.getElementById('Text4').value='" & JsString(getvalue(e.Item.Cells(1).Text, "Sx")) & "';"
            ColClick += "document.getElementById('RtpID2').value='" & JsString(getvalue(e.Item.Cells(1).Text, "IDx")) & "';"
            e.Item.Cells(0).Attributes.Add("onClick", ColClick)
            ' When the link belongs to a category other than the page's CID, both confirm prompts
            ' name the catalog path where the link was created. Both sides are compared as
            ' strings.
            If getvalue(e.Item.Cells(1).Text, "CID") <> Request.QueryString("CID") Then
                Dim cc As New GARRAVEX.Catalog.CatalogBase
                Dim sPath As String = cc.GetPath(getvalue(e.Item.Cells(1).Text, "CID"))
                ' ColClick is replaced rather than appended, so a double-click runs only the
                ' confirm-and-delete script and not the field copying.
                ColClick = "if(confirm('该表格连接在[" & JsString(sPath) & "]建立，你真的要删除吗？')){document.all('RtpID').value=" & e.Item.Cells(1).Text & ";del();}"

                e.Item.Cells(e.Item.Cells.Count - 1).Attributes.Add("onclick", "return confirm('该表格连接在[" & JsString(sPath) & "]建立，你真的要删除吗？');")
            Else
                e.Item.Cells(e.Item.Cells.Count - 1).Attributes.Add("onclick", "return confirm('你真的要删除吗?');")
                ColClick = "document.all('RtpID').value=" + e.Item.Cells(1).Text + ";del();"
            End If
            e.Item.Cells(0).Attributes.Add("onDblClick", ColClick)
        End If

    End Sub

    Private Function JsString(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In value
            If Char.IsLetterOrDigit(ch) OrElse ch = " "c Then
                sb.Append(ch)
            Else
                sb.Append("\u" & AscW(ch).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Deletes the link whose id del() wrote into RtpID.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim cc As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlClient.SqlConnection
        conn = cc.U_GetSqlDBconn()
        Dim GetRpt As New ZaltaTro.ClTo_D.Cls_DelRpt
        GetRpt.OperationUid = cc.UserUID
        GetRpt.Password = cc.UserPsw
        GetRpt.RptCID = RtpID.Value  '设置表格的cid
        GetRpt.CID = 0
        GetRpt.DelRpt(conn)

        ' If the current page is the last page, holds one row and is not the first page, the index
        ' steps back so the rebind does not land on an empty page. For example, PageCount 3, index
        ' 2 and 1 item move to index 1. Items.Count reflects the bind done in Page_Load.
        If Me.DataGrid3.PageCount - Me.DataGrid3.CurrentPageIndex = 1 And Me.DataGrid3.Items.Count = 1 And Me.DataGrid3.CurrentPageIndex > 0 Then
            DataGrid3.CurrentPageIndex -= 1
        End If

        BingDG2()
        conn.Close()
        Response.Write("<script>alert('删除成功!');</script>")
    End Sub

    ''' <summary>
    ''' Saves the edited fields back to the link selected in RtpID2.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RtpID2.Value <> "" Then
            Dim conn As SqlClient.SqlConnection = Nothing
            Try
                Dim cc As New GARRAVEXLibrary.GARRAVEX_UserConn
                Dim GetRpt As New ZaltaTro.ClTo_U.Cls_UpdateRpt
                conn = cc.U_GetSqlDBconn()
                GetRpt.CID = 0
                GetRpt.RptCID = RtpID2.Value
                GetRpt.Description = Text3.Value
                GetRpt.RptName = Text1.Value
                ' A non-numeric order makes CInt throw, which lands in Catch and shows the failure
                ' alert.
                GetRpt.Sx = CInt(Text4.Value)
                GetRpt.Tag = Text2.Value
                GetRpt.OperationUid = cc.UserUID
                GetRpt.Password = cc.UserPsw
                GetRpt.UpdateRpt(conn)
                BingDG2()
                conn.Close()
                Response.Write("<script>alert('修改成功!');</script>")
            Catch ex As Exception
                Response.Write("<script>alert('修改失败!');</script>")
            Finally
                ' Runs on both success and failure. SqlConnection.Close may be called again after
                ' the Close in Try.
                If conn IsNot Nothing Then
                    conn.Close()
                End If
            End Try
        Else
            Response.Write("<script>alert('没选中模板!');</script>")
        End If

    End Sub
    ''' <summary>
    ''' Does the same delete as Button2, but takes the id from the row's second cell instead of
    ''' RtpID.
    ''' </summary>
    Private Sub DataGrid3_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid3.DeleteCommand
        Dim cc As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlClient.SqlConnection
        conn = cc.U_GetSqlDBconn()
        Dim GetRpt As New ZaltaTro.ClTo_D.Cls_DelRpt
        GetRpt.OperationUid = cc.UserUID
        GetRpt.Password = cc.UserPsw
        GetRpt.RptCID = e.Item.Cells(1).Text  '设置表格的cid
        GetRpt.CID = 0
        GetRpt.DelRpt(conn)

        If Me.DataGrid3.PageCount - Me.DataGrid3.CurrentPageIndex = 1 And Me.DataGrid3.Items.Count = 1 And Me.DataGrid3.CurrentPageIndex > 0 Then
            DataGrid3.CurrentPageIndex -= 1
        End If

        BingDG2()
        conn.Close()
        Response.Write("<script>alert('删除成功!');</script>")
    End Sub

    ''' <summary>
    ''' Returns DataGrid2 to the "#RptTpls" root category and resets it to the first page before
    ''' rebinding.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Dim tt As New ZaltaTro.ClTo_E.Cls_ExecFunc
        tt.XType = "#RptTpls"
        Dim cc As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim conn As SqlClient.SqlConnection
        conn = cc.U_GetSqlDBconn()
        Dim tb As DataTable = tt.ExecFunc(conn)
        conn.Close()
        CID.Value = tb.Rows(0)("ID")
        DataGrid2.CurrentPageIndex = 0
        BingDG()

    End Sub

End Class
