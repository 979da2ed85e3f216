Imports GARRAVEXLibrary
Imports BaseV30.Menu
Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClToMod

''' <summary>
''' Page that lists catalog entries five per page in DataListArt, turning each row's subject into
''' ready-made HTML, and writes the same page-number bar into two labels. The remaining functions
''' render a single catalog entry as either decoded file text or an HTML contact card, chosen by the
''' row's GDBH value.
''' </summary>
Public Class Filelist_Org
    Inherits System.Web.UI.Page

    Protected WithEvents Cat_Name As System.Web.UI.WebControls.Label
    Protected WithEvents PageNo_Text_1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataListArt As System.Web.UI.WebControls.DataList
    Protected WithEvents PageNo_Text_2 As System.Web.UI.WebControls.Label
    Protected WithEvents Span1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ' ************************************直接页面主体加载

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dbfile As New GARRAVEX_File
        Dim PageData As PagedDataSource
        Dim PageNo As Int16
        ' With no PageNo in the query string, or an empty one, the first page (index 0) is shown.
        ' Otherwise the value is converted with CInt and stored in an Int16.
        PageNo = 0
        If Request.QueryString("PageNo") <> "" Then
            PageNo = CInt(Request.QueryString("PageNo"))
        End If
        ' GetPageData must run before binding and before the bar is built, because both read the
        ' same PagedDataSource and its CurrentPageIndex.
        PageData = GetPageData(PageNo)

        '上面部分
        DataListArt.DataSource = PageData
        DataListArt.DataBind()
        ' Both labels get identical markup, since each call builds the bar from the same
        ' PagedDataSource and the same request URL and CID.
        PageNo_Text_1.Text = SetAllowCustomPaging(PageData)
        PageNo_Text_2.Text = SetAllowCustomPaging(PageData)

    End Sub

    ''' <summary>
    ''' Loads the whole result of F_Get_PageDate on every request and lets PagedDataSource select
    ''' the page in memory. No database paging is done here.
    ''' </summary>
    Function GetPageData(ByVal PageNo As Integer) As PagedDataSource

        Dim Pdate As New PageDate
        Dim dbfile As New GARRAVEX_File
        '逻辑
        Pdate = dbfile.F_Get_PageDate(-1, "", 999, 0)
        Dim bindtable As System.Data.DataTable
        Dim ArticlePageData As New PagedDataSource
        bindtable = Pdate.Date_Table.Table
        ' Html_Subject is appended as an extra string column so the DataList can bind directly to
        ' prepared HTML. The fetched table itself is modified.
        bindtable.Columns.Add(New Data.DataColumn("Html_Subject", Type.GetType("System.String")))
        Dim j As Integer
        For j = 0 To bindtable.Rows.Count - 1


            ' GDBH chooses the rendering. "mireMexOrg" links to organization.aspx and
            ' "mireMexUser" links to personal_Out.aspx, both with the row ID as CID. Any other
            ' value gives plain encoded text. A null value gives an empty anchor. For example,
            ' GDBH "mireMexUser" with ID 12 becomes a link to personal_Out.aspx?CID=12.
            If IsDBNull(bindtable.Rows(j).Item("GDBH")) = False Then

                If bindtable.Rows(j).Item("GDBH").ToString = "mireMexOrg" Then
                    ' Subject is HtmlEncoded before it is embedded. ID is concatenated as it
                    ' stands.
                    bindtable.Rows(j).Item("Html_Subject") = "<a href='organization.aspx?CID=" + bindtable.Rows(j).Item("ID").ToString + "' title='点击阅读'>" + Server.HtmlEncode(bindtable.Rows(j).Item("Subject").ToString) + "</a>"
                ElseIf bindtable.Rows(j).Item("GDBH").ToString = "mireMexUser" Then
                    bindtable.Rows(j).Item("Html_Subject") = "<a href='personal_Out.aspx?CID=" + bindtable.Rows(j).Item("ID").ToString + "' title='点击阅读'>" + Server.HtmlEncode(bindtable.Rows(j).Item("Subject").ToString) + "</a>"
                Else
                    bindtable.Rows(j).Item("Html_Subject") = Server.HtmlEncode(bindtable.Rows(j).Item("Subject").ToString)
                End If

            Else
                bindtable.Rows(j).Item("Html_Subject") = "<a href='' title='点击打开'></a>"

            End If

        Next
        ' PageSize 5 means page index n shows rows 5n to 5n+4. For example, 23 rows give PageCount
        ' 5, and index 4 shows rows 20 to 22.
        ArticlePageData.DataSource = bindtable.DefaultView
        ArticlePageData.AllowPaging = True
        ArticlePageData.PageSize = 5
        ArticlePageData.CurrentPageIndex = PageNo
        Return ArticlePageData
    End Function

    '******************************************************************************************************************************
    '过程名：         SetAllowCustomPaging
    '功能：           设置显示分页的链接
    '输入：           传入pagedata对象（GetPageData）
    '输出：           HTML字符串 
    '全局变量：       Request.RawUrl     获取客户端请求的原始url地址
    '******************************************************************************************************************************
    Function SetAllowCustomPaging(ByVal PageData As PagedDataSource) As String

        ' The query string is dropped so that every link rebuilds only PageNo and CID. Apostrophes
        ' become %27 because the links sit inside single-quoted href attributes.
        Dim url As String = Request.RawUrl
        If url.IndexOf("?") >= 0 Then url = url.Substring(0, url.IndexOf("?"))
        url = url.Replace("'", "%27")
        Dim cidParam As String = GetCidParam()

        Dim PageLink As String = "<a href='" & url & "?PageNo=0&CID=" & cidParam & "'><img src='Images/first.gif'  border='0' title='回到首页'></a> "
        '如果当前页数小于等于三
        If PageData.CurrentPageIndex <= 3 Then

            ' Near the start, indices 0 to 6 are used, clipped to PageCount-1. For example,
            ' PageCount 4 with current index 2 gives links [1][2][4] and a bold [3].
            For i As Int16 = 0 To 6

                If i <= PageData.PageCount - 1 And i >= 0 Then

                    If i = PageData.CurrentPageIndex Then

                        PageLink &= "[<b>" & PageData.CurrentPageIndex + 1 & "</b>] "

                    Else
                        PageLink &= "<a href='" & url & "?PageNo=" & i & "&CID=" & cidParam & "'>[" & (i + 1).ToString & "]</a> "
                    End If

                End If

            Next

        ElseIf PageData.CurrentPageIndex + 3 >= PageData.PageCount - 1 Then '如果当前页数加三大于等于 总页数减1 即是最后四页

            ' Near the end, the window is indices PageCount-7 to PageCount-1, and negative indices
            ' are skipped. For example, PageCount 10 with current index 7 covers indices 3 to 9,
            ' labelled 4 to 10.
            For i As Int16 = 0 To 6

                If PageData.PageCount - 7 + i <= PageData.PageCount - 1 And PageData.PageCount - 7 + i >= 0 Then

                    If PageData.PageCount - 7 + i = PageData.CurrentPageIndex Then

                        PageLink &= "[<b>" & PageData.CurrentPageIndex + 1 & "</b>] "

                    Else
                        ' Because & binds more loosely than + and -, PageCount-7+i is computed
                        ' before it is concatenated. The label PageCount-6+i equals that index
                        ' plus one.
                        PageLink &= "<a href='" & url & "?PageNo=" & PageData.PageCount - 7 + i & "&CID=" & cidParam & "'>[" & (PageData.PageCount - 6 + i).ToString & "]</a> "
                    End If

                End If

            Next

        Else

            ' The middle case is reached only when the current index is at least 4 and current+3
            ' is below PageCount-1. It centres the window with three pages on each side. For
            ' example, PageCount 20 with current index 8 shows indices 5 to 11, labelled 6 to 12.
            For i As Int16 = 0 To 6

                If PageData.CurrentPageIndex - 3 + i <= PageData.PageCount - 1 And PageData.CurrentPageIndex - 3 + i >= 0 Then

                    If PageData.CurrentPageIndex - 3 + i = PageData.CurrentPageIndex Then

                        PageLink &= "[<b>" & PageData.CurrentPageIndex + 1 & "</b>] "

                    Else
                        PageLink &= "<a href='" & url & "?PageNo=" & PageData.CurrentPageIndex - 3 + i & "&CID=" & cidParam & "'>[" & (PageData.CurrentPageIndex - 3 + i + 1).ToString & "]</a> "
                    End If

                End If

            Next

        End If

        ' The last-page link targets index PageCount-1, computed before concatenation for the same
        ' operator-precedence reason as above.
        PageLink &= "<a href='" & url & "?PageNo=" & PageData.PageCount - 1 & "&CID=" & cidParam & "'><img src='Images/last.gif'  border='0' title='转到尾页'></a> "

        Return (PageLink)

    End Function

    Private Function GetCidParam() As String
        ' Appending "" turns a missing CID into an empty string before encoding. Apostrophes are
        ' then replaced because the value is placed inside single-quoted hrefs.
        Return Server.UrlEncode(Request.QueryString("CID") & "").Replace("'", "%27")
    End Function

    '**********************************************************************************************
    ' 过程名：GetFileText
    ' 功能：上面所用 callback 结果集数据map连接的方法
    '**********************************************************************************************
    Function GetFileText(ByVal CID As Integer, ByVal Subject As String) As String
        ' Looks up the catalog row for CID and reads only its first row. Organisation entries
        ' return the decoded file content from GEtStr, and user entries return the card from
        ' GetUserINfo for the owner column. Any other or null GDBH returns an empty string.
        Dim oapub As New ClsPub
        ' The helpers called below get their own connections. This one is only closed before
        ' returning.
        Dim cnnComm As SqlConnection = oapub.cnQuatatix
        Dim FText As String = ""
        Dim mydbpublic As New GARRAVEX_Public
        Dim mydt As DataTable = mydbpublic.P_GetCatalog(CID)
        If IsDBNull(mydt.Rows(0).Item("GDBH")) = False Then
            If mydt.Rows(0).Item("GDBH").ToString = "mireMexOrg" Then
                FText = GEtStr(CID)

            ElseIf mydt.Rows(0).Item("GDBH").ToString = "mireMexUser" Then
                FText = GetUserINfo(mydt.Rows(0).Item("owner"))

            End If

        End If

        cnnComm.Close()
        Return FText

    End Function

    ''' <summary>
    ''' Fetches the Content column from the Files table for Tid and decodes its bytes as GB2312
    ''' text. If no table comes back or Content is null, the result stays empty. Any exception also
    ''' yields an empty string, and the connection is closed on both paths.
    ''' </summary>
    Function GEtStr(ByVal Tid As Integer) As String
        Dim strContent As String = ""
        Dim oapub As New ClsPub
        Dim cnnComm As SqlConnection = oapub.cnQuatatix
        Dim oMD As New Cls_GetFileContent
        oMD.CID = Tid
        oMD.TableName = "Files"
        Try
            Dim dt As DataTable = oMD.GetFileContent(cnnComm)
            If dt IsNot Nothing Then

                If IsDBNull(dt.Rows(0)("Content")) = False Then '防止出现空对象
                    Dim furInfo() As Byte
                    furInfo = dt.Rows(0)("Content")
                    Dim Encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
                    strContent = Encode.GetString(furInfo)
                End If

            End If
            cnnComm.Close()
        Catch ex As Exception
            cnnComm.Close()
            strContent = ""
        End Try
        Return strContent
    End Function
    ''' <summary>
    ''' Loads the registration record for UID through Cls_GetRegUser, passing the operator UID and
    ''' password from GARRAVEX_UserConn. It then builds a fixed-width HTML card from the fields.
    ''' Null columns become empty strings. If no row comes back, every field stays empty, cId stays
    ''' 0, and the card is still rendered.
    ''' </summary>
    Function GetUserINfo(ByVal UID As Integer) As String
        Dim oapub As New ClsPub
        Dim dbUser As New GARRAVEX_UserConn
        Dim cnnComm As SqlConnection = oapub.cnQuatatix
        Dim Mcontact As String = ""
        Dim DWDz As String = ""
        Dim XingBie As String = ""
        Dim gzdw As String = ""
        Dim szbm As String = ""
        Dim ZhiW As String = ""
        Dim uname As String = ""
        Dim cId As Integer
        Dim regUser As New Cls_GetRegUser
        Dim str As String = ""
        regUser.OperationUid = dbUser.UserUID
        regUser.UID = UID
        regUser.Password = dbUser.UserPsw
        Dim dt As DataTable = regUser.GetRegUser(cnnComm)
        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                uname = dt.Rows(0)("UserCName").ToString
                Mcontact = IIf(IsDBNull(dt.Rows(0)("YDDH")) = True, "", dt.Rows(0)("YDDH").ToString)
                DWDz = IIf(IsDBNull(dt.Rows(0)("DWDZ")) = True, "", dt.Rows(0)("DWDZ").ToString)
                XingBie = IIf(IsDBNull(dt.Rows(0)("xingbie")) = True, "", dt.Rows(0)("xingbie").ToString)
                gzdw = IIf(IsDBNull(dt.Rows(0)("GZDW")) = True, "", dt.Rows(0)("GZDW").ToString)
                szbm = IIf(IsDBNull(dt.Rows(0)("SZBM")) = True, "", dt.Rows(0)("SZBM").ToString)
                ZhiW = IIf(IsDBNull(dt.Rows(0)("DRZW")) = True, "", dt.Rows(0)("DRZW").ToString)
                ' cId is later passed to GetPic to decide the photo cell.
                cId = dt.Rows(0)("CId")
            End If
        End If

        cnnComm.Close()
        ' An outer table of image slices draws a framed border. An inner table holds one
        ' label/value row per field, and each value is HtmlEncoded.
        str = str & "   <table border='0' cellpadding='0' cellspacing='0' bgcolor='#f1f1f1' width='500px' align='center'>"
        str = str & " <tr>"
        str = str & "  <td width='22' height='7' valign='top'><img src='images/fuwutd_35.jpg' width='22' height='7'></td>"
        str = str & "  <td width='308' background='images/fuwutd_36.jpg'><img src='images/spacer.gif' width='1' height='1'></td>"
        str = str & "  <td width='144' background='images/fuwutd_36.jpg'><img src='images/spacer.gif' width='1' height='1'><img src='images/fuwutd_36.jpg' width='1' height='7'></td>"
        str = str & "  <td width='22' align='right' valign='top'><img src='images/fuwutd_39.jpg' width='22' height='7'></td>"
        str = str & "  </tr>"
        str = str & "  <tr>"
        str = str & "  <td background='images/fuwutd_40.jpg' width='22'>&nbsp;</td>"
        str = str & " <td colspan='2' valign='top'><table border='0' cellpadding='0' cellspacing='1' width='100%' height='73'>"
        str = str & "  <tr>"
        str = str & "   <td width='25%' bgcolor='#ffffff' align='left' height='17'>&nbsp;姓名</td>"
        str = str & "  <td width='53%' bgcolor='#ffffff' height='17'>" & Server.HtmlEncode(uname) & "</td>"
        ' The photo cell spans seven rows, matching the seven field rows of the inner table.
        str = str & "  <td width='22%' bgcolor='#ffffff' height='1' rowspan='7' valign='top'>" & GetPic(cId) & "</td>"
        str = str & "  </tr>"
        str = str & " <tr>"
        str = str & "  <td width='25%' bgcolor='#ffffff' align='left' height='17'>&nbsp;性别</td>"
        str = str & "  <td width='53%' bgcolor='#ffffff' height='17'>" & Server.HtmlEncode(XingBie) & "</td>"
        str = str & " </tr>"
        str = str & " <tr>"
        str = str & "  <td width='25%' bgcolor='#ffffff' align='left' height='17'>&nbsp;担任职务</td>"
        str = str & "  <td width='53%' bgcolor='#ffffff' height='17'>" & Server.HtmlEncode(ZhiW) & "</td>"
        str = str & " </tr>"
        str = str & " <tr>"
        str = str & "   <td width='25%' bgcolor='#ffffff' align='left' height='17'>&nbsp;所在部门</td>"
        str = str & "  <td width='53%' bgcolor='#ffffff' height='17'>" & Server.HtmlEncode(szbm) & "</td>"
        str = str & "  </tr>"
        str = str & " <tr>"
        str = str & "  <td width='25%' bgcolor='#ffffff' align='left' height='17'>&nbsp;工作单位</td>"
        str = str & "  <td width='53%' bgcolor='#ffffff' height='17'>" & Server.HtmlEncode(gzdw) & "</td>"
        str = str & "  </tr>"
        str = str & "  <tr>"
        str = str & "  <td width='25%' bgcolor='#ffffff' align='left' height='17'>&nbsp;联系电话</td>"
        str = str & "  <td width='53%' bgcolor='#ffffff' height='17'>" & Server.HtmlEncode(Mcontact) & "</td>"
        str = str & "  </tr>"
        str = str & " <tr>"
        str = str & "   <td width='25%' bgcolor='#ffffff' align='left' height='1'>&nbsp;联系地址</td>"
        str = str & "   <td width='53%' bgcolor='#ffffff' height='1'>" & Server.HtmlEncode(DWDz) & "</td>"
        str = str & " </tr>"
        str = str & "  </table></td>"
        str = str & "   <td valign='top' background='images/fuwutd_41.jpg' width='22'>&nbsp;</td>"
        str = str & "  </tr>"
        str = str & "  <tr>"
        str = str & "  <td height='7' valign='bottom' width='22'><img src='images/fuwutd_45.jpg' width='22' height='7'></td>"

        str = str & "  <td width='308'><img src='images/spacer.gif' width='1' height='1'></td>"
        str = str & " <td height='7' width='144'><img src='images/fuwutd_47.jpg' width='1' height='7'></td>"
        str = str & "  <td height='7' align='right' valign='bottom' width='22'><img src='images/fuwutd_46.jpg' width='22' height='7'></td>"
        str = str & "  </tr>"
        str = str & " </table>"
        Return str
    End Function

    ''' <summary>
    ''' Asks for the Files_Ext entry with ID 1 under ClassID, using the connection and credentials
    ''' from GARRAVEX_UserConn. If any row exists, it returns an img tag so the browser fetches the
    ''' picture from ReadFile.aspx with Sequence=1. Otherwise it returns an empty string and the
    ''' cell stays blank.
    ''' </summary>
    Function GetPic(ByVal ClassID As Integer) As String
        Dim dbUser As New GARRAVEX_UserConn
        Dim cnnComm As SqlConnection = dbUser.U_GetSqlDBconn()

        Dim oMD As New Cls_GetFileContent
        oMD.CID = ClassID
        oMD.ID = 1
        oMD.OperationUid = dbUser.UserUID
        oMD.Password = dbUser.UserPsw
        oMD.TableName = "Files_Ext"
        Dim picstr As String = ""
        Dim dt As DataTable = oMD.GetFileContent(cnnComm)

        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then '防止出现空对象
                picstr = "<IMG src='ReadFile.aspx?CID=" & ClassID & "&Sequence=1'  width='100' height='150'>"
            End If
        End If
        cnnComm.Close()
        Return picstr
    End Function
    '**********************************************************************************************
    ' 过程名：GetPath
    ' 功能：传入ID得到path标签
    '**********************************************************************************************
    Function GetPath(ByVal ID As Integer) As String
        ' Returns the path markup for ID exactly as P_GetPath produces it.
        Dim mydbpublic As New GARRAVEX_Public

        Return mydbpublic.P_GetPath(ID)

    End Function


End Class
