' Lists one catalog's article entries eight per page, builds a numbered pager, and shows the
' new-file button only when the user has a specific right. Page_Load reads the CID query value,
' and GetMyArtId maps it to the child category whose GDBH marks it as an article list. That id
' drives GetPageData, SetAllowCustomPaging and GetR. The pager links carry PageNo, CID, SV, DB and
' Type back to this page, so each page change runs Page_Load again.
Imports GARRAVEXLibrary
Imports System.Web.UI.WebControls
Imports ZaltaTro.ClTo_G

Partial Class blog_MyArticle_NoText
    Inherits System.Web.UI.Page
    '----------------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The dialog's ID is the mapped article-category id, not the raw CID. GetMyArtId runs a
        ' fresh category query on each of its three calls in Page_Load.
        NewFile.Attributes.Add("onclick", "callDialog1('../file/mireMexHtmlNewFile.aspx?ID=" & GetMyArtId(Request.QueryString("CID")) & "',640,600)")
        Dim GarravexPublic As New GARRAVEX_File
        Dim Mytable As DataTable = GarravexPublic.P_GetCatalog(Request.QueryString("CID"))
        ' Rows(0) throws if the raw CID has no catalog row, so the page needs a valid CID.
        NameText.Text = Mytable.Rows(0)("Subject")
        Dim CID As Long = GetMyArtId(Request.QueryString("CID"))
        Dim PageNo As Int16 = 0
        If Request.QueryString("PageNo") <> "" Then
            PageNo = CInt(Request.QueryString("PageNo"))
        End If
        ' A CID with no article child maps to 0, so no list or pager is built, though the title
        ' and the rights check still run.
        If Not CID = 0 Then
            Cat_Name.Text = GarravexPublic.P_GetCatalog(CID).Rows(0)("Subject").ToString
            Dim mydatatable As PagedDataSource = GetPageData(CID, PageNo)
            DataListArt.DataSource = mydatatable
            DataListArt.DataBind()
            ' Both pagers get the same markup, which has the same links above and below the list.
            PageNo_Text_1.Text = SetAllowCustomPaging(mydatatable.PageCount, mydatatable.CurrentPageIndex)
            PageNo_Text_2.Text = SetAllowCustomPaging(mydatatable.PageCount, mydatatable.CurrentPageIndex)
        End If
        '------------------------------------------
        If GetR(GetMyArtId(Request.QueryString("CID"))) Then

        Else
            NewFile.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Scans every child row and keeps the ID of the last one tagged mireMexMyArt or
    ''' mireMexOrgNews. It returns 0 when none match. A null GDBH is skipped before CStr can fail on
    ''' it.
    ''' </summary>
    Function GetMyArtId(ByVal CatId As Long) As Integer
        Dim MyId As Integer = 0
        Dim GarravexFiles As New GARRAVEX_File
        Dim dt As DataTable = GarravexFiles.F_OpenCategory(CatId)
        For Each dr As DataRow In dt.Rows
            If Not IsDBNull(dr("GDBH")) AndAlso (CStr(dr("GDBH")) = "mireMexMyArt" Or CStr(dr("GDBH")) = "mireMexOrgNews") Then
                MyId = Convert.ToInt64(dr("ID"))
            End If
        Next
        Return MyId
    End Function

    Function GetPageData(ByVal MyArtId As Long, ByVal PageNo As Integer) As PagedDataSource
        Dim MyPageData As New PagedDataSource
        Dim MyGarravexFile As New GARRAVEX_File
        Dim Mytable As DataTable = MyGarravexFile.F_OpenCateGory_htm(MyArtId)
        MyPageData.DataSource = Mytable.DefaultView
        MyPageData.AllowPaging = True
        ' With 20 rows and size 8, PageCount is 3 and the last page holds 4 rows.
        MyPageData.PageSize = 8
        MyPageData.CurrentPageIndex = PageNo
        Return MyPageData
    End Function

    Function SetAllowCustomPaging(ByVal PageCount As Int32, ByVal CurrentPageIndex As Int32) As String
        Dim strReturnLeft As String
        Dim strReturnMid As String
        Dim strReturnRight As String

        ' Keeps the raw URL up to the '?' and throws if there is none. Page_Load already needs a
        ' CID value in the query string.
        Dim FileUrl As String = AttrEncode(Request.RawUrl.Substring(0, Request.RawUrl.IndexOf("?")))
        Dim CatId As String = System.Web.HttpUtility.UrlEncode(Request.QueryString("CID"))
        Dim conn As New GARRAVEX_UserConn()
        Dim i As Int16

        Dim Param As String = "&SV=" & conn.SerSVName & "&DB=" & conn.SerDBName & "&Type=" & System.Web.HttpUtility.UrlEncode(Request.QueryString("Type"))

        '计算左右范围
        strReturnLeft = String.Empty
        strReturnMid = String.Empty
        strReturnRight = String.Empty

        strReturnLeft = "<a href='" & FileUrl & "?PageNo=0&CID=" & CatId & Param & "'><img src='Images/first.gif'  border='0' title='回到首页'></a> "
        ' Shows at most seven page numbers, with the current page bold and not linked. Near the
        ' start, indices 0–6 are shown, clipped to PageCount.
        If CurrentPageIndex <= 3 Then
            '左边
            For i = 0 To 6 '7页
                If i <= PageCount - 1 And i >= 0 Then
                    If i = CurrentPageIndex Then
                        strReturnMid += "<b>" + (CurrentPageIndex + 1).ToString() + "</b> "
                    Else
                        strReturnMid += "<a href='" & FileUrl & "?PageNo=" & i & "&CID=" & CatId & Param & "'>[" & (i + 1).ToString & "]</a> "
                    End If
                End If
            Next
        ElseIf CurrentPageIndex + 3 >= PageCount - 1 Then
            For i = 0 To 6
                If PageCount - 7 + i <= PageCount - 1 And PageCount - 7 + i >= 0 Then
                    If PageCount - 7 + i = CurrentPageIndex Then
                        strReturnMid += "<b>" + (CurrentPageIndex + 1).ToString() + "</b> "
                    Else
                        strReturnMid += "<a href='" & FileUrl & "?PageNo=" & PageCount - 7 + i & "&CID=" & CatId & Param & "'>[" & (PageCount - 6 + i).ToString & "]</a> "
                    End If
                End If
            Next
        Else
            ' In the middle, the window is centred: current 5 of 20 gives indices 2–8.
            For i = CurrentPageIndex - 3 To CurrentPageIndex + 3
                If i = CurrentPageIndex Then
                    strReturnMid += "<b>" + (CurrentPageIndex + 1).ToString() + "</b> "
                Else
                    strReturnMid += "<a href='" & FileUrl & "?PageNo=" & i & "&CID=" & CatId & Param & "'>[" & (i + 1).ToString & "]</a> "
                End If
            Next
        End If
        ' The arithmetic binds tighter than &, so PageNo receives the number PageCount - 1 and not
        ' a string. The same holds for PageCount - 7 + i above.
        strReturnRight += "<a href='" & FileUrl & "?PageNo=" & PageCount - 1 & "&CID=" & CatId & Param & "'><img src='Images/last.gif'  border='0' title='转到尾页'></a> "

        Return strReturnLeft & strReturnMid & strReturnRight
    End Function

    Private Function AttrEncode(ByVal value As String) As String
        ' The href values are wrapped in single quotes, so apostrophes are also escaped.
        ' HtmlAttributeEncode alone does not do that.
        Return System.Web.HttpUtility.HtmlAttributeEncode(value).Replace("'", "&#39;")
    End Function

    Function GetR(ByVal CID As Long) As Boolean
        Dim ClassPub As New ClsPub
        Dim cn As SqlClient.SqlConnection = ClassPub.cnQuatatix
        Dim aMyArt As New Cls_GetRight
        Try
            aMyArt.ID = CID
            aMyArt.GetRight(cn)
        Finally
            ' The page closes the connection it got from ClsPub once the rights lookup ends.
            cn.Close()
        End Try
        ' Tests the 16 bit of RightCode. For example, 20 gives True and 15 gives False. The
        ' Finally block has already closed the connection by this point, even if GetRight threw.
        Dim Rv As Boolean = 16 And aMyArt.RightCode
        Return Rv
    End Function

    '----------------------------------------------------------------------------
    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Response.Redirect("MyArticle.aspx?CID=" & Request.QueryString("CID"))
    End Sub
    Private Sub Button2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        Response.Redirect("MyArticle_NoText.aspx?CID=" & Request.QueryString("CID"))
    End Sub
    '-------------------------------------------------------------------------------------------------
    Private Sub ReToBlog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReToBlog.Click
        Dim GarravexPublic As New GARRAVEXLibrary.GARRAVEX_Public
        Dim dt As DataTable = GarravexPublic.P_GetCatalog(Request.QueryString("CID"))

        ' When GDBH is null, no redirect happens and the page posts back as it is.
        If Not IsDBNull(dt.Rows(0)("GDBH")) Then
            If dt.Rows(0)("GDBH").ToString = "mireMexOrg" Then
                Response.Redirect("../MisFrame/organization.aspx?CID=" & Request.QueryString("CID"))
            Else
                Response.Redirect("../MisFrame/personal_Out.aspx?CID=" & Request.QueryString("CID"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passes CID straight to the library and returns its link string unchanged.
    ''' </summary>
    Function GetExtLink(ByVal CID As Long) As String
        Dim FileGARRAVEX As New GARRAVEX_File
        Return FileGARRAVEX.F_Get_File_Ext_LinkString(CID)
    End Function

End Class
