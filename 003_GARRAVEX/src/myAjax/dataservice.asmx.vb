Imports System.Web
Imports System.Data
Imports Ajax
Namespace myAjax
''' <summary>
''' dataservice 的摘要说明
''' </summary>
Public Class AjaxPreview
    <AjaxMethod(60)> _
    Public Function GetNewCids() As Long()
        Dim CId As Long = IXRERENSession.gAID()
        Dim oCatalog As New GARRAVEX.Catalog.CatalogBase
        Dim dt As DataTable = oCatalog.OpenCategory(CId, -888)
        Dim top As Short = IIf(dt.Rows.Count > 5, 5, dt.Rows.Count)
        Dim arr_cid(top - 1) As Long
        For i As Short = 0 To top - 1
            arr_cid(i) = dt.Rows(i).Item("ID")
        Next
        Return arr_cid
    End Function
    <AjaxMethod(60)> _
    Public Function GetNew(ByVal TopNum As Integer) As DataTable
        Dim CID As Long = IXRERENSession.gAID()
        Return GetTopCatalogList(CID, TopNum)
    End Function

    <AjaxMethod(60)> _
    Public Function GetNewFile_allOrg(ByVal TopNum As Integer) As DataTable
        Dim CID As Long = IXRERENSession.OrgCatId()
        Return GetTopCatalogList(CID, TopNum)
    End Function

    <AjaxMethod(60)> _
    Public Function GetTopCatalogList(ByVal CID As Long, ByVal TopNum As Integer) As DataTable
        Dim oCatalog As New ZaltaTro.ClTo_G.Cls_GetCatalogList
        oCatalog.CID = CID
        oCatalog.TopNum = TopNum
        oCatalog.XML = 111
        Dim ordb As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = ordb.GetSqlDBconn()
        oCatalog.OperationUid = ordb.UserUID()
        oCatalog.Password = ordb.UserPsw()
        Dim dt As DataTable = oCatalog.GetCatalogList(conn)
        conn.Close()
        Return dt
    End Function

    <AjaxMethod(60)> _
    Public Function GetCatlog(ByVal Cids As String) As DataTable
        Dim oCatalog As New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID
        Dim ordb As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = ordb.GetSqlDBconn()
        oCatalog.CIDs = Cids
        oCatalog.OperationUid = ordb.UserUID()
        oCatalog.Password = ordb.UserPsw()
        Dim dt As DataTable = oCatalog.GetCatalogFromCID(conn)
        conn.Close()
        Return dt
    End Function
    <AjaxMethod(60)> _
    Public Function GetFileList(ByVal Id As Long) As DataTable
        Dim oFileSystem As New GARRAVEX.Catalog.CatalogBase
        Return oFileSystem.GetFile_List(Id)
    End Function

    <AjaxMethod(60)> _
    Public Function GetFileContent(ByVal Id As Long) As String
        Dim oGetFileContent As New ZaltaTro.ClTo_G.Cls_GetFileContent
        Dim ordb As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = ordb.GetSqlDBconn()
        oGetFileContent.OperationUid = ordb.UserUID()
        oGetFileContent.Password = ordb.UserPsw()
        oGetFileContent.CID = Id
        oGetFileContent.TableName = "FIles"
        Dim dt As DataTable = oGetFileContent.GetFileContent(conn)
        conn.Close()
        Dim strFileContent As String = String.Empty
        If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("Content")) Then
            Dim Bytcontent() As Byte = dt.Rows(0)("Content")
            Dim ByteEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
            strFileContent = ByteEncoding.GetString(Bytcontent)
        End If
        Return strFileContent
    End Function


    'UserMange
    ''' <summary>
    ''' 个人空间   获取个人空间的GCID
    ''' </summary>
    ''' <param name="Uid">User's Uid</param>
    ''' <returns>Long </returns>
    Public Shared Function UserCatId(ByVal Uid As Integer) As Long
        Dim conn As SqlClient.SqlConnection
        Dim ordb As New GARRAVEX.UserConn.UserConn
        conn = ordb.GetSqlDBconn
        Dim clsGOC As New ZaltaTro.ClTo_G.Cls_GetOrgCategory
        clsGOC.OperationUid = ordb.UserUID
        clsGOC.Password = ordb.UserPsw
        Dim dtCat As DataTable = clsGOC.GetOrgCategory(conn)
        conn.Close()
        Dim drs() As DataRow = dtCat.Select("GDBH='mireMexUser'")
        Return drs(0)("Id")
    End Function
    Function checkStr(ByVal html As String) As String
        Dim regex1 As New System.Text.RegularExpressions.Regex("<script[\s\S]+</script *>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex2 As New System.Text.RegularExpressions.Regex(" href *= *[\s\S]*script *:", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex3 As New System.Text.RegularExpressions.Regex("(?<=[\s/""'])on\w+\s*=", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex4 As New System.Text.RegularExpressions.Regex("<iframe[\s\S]+</iframe *>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex5 As New System.Text.RegularExpressions.Regex("<frameset[\s\S]+</frameset *>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex6 As New System.Text.RegularExpressions.Regex("\<img[^\>]+\>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex61 As New System.Text.RegularExpressions.Regex("</p>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex7 As New System.Text.RegularExpressions.Regex("<p>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim regex8 As New System.Text.RegularExpressions.Regex("<[^>]*>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        html = regex1.Replace(html, "")
        html = regex2.Replace(html, "")
        html = regex3.Replace(html, "_disibledevent=")
        html = regex4.Replace(html, "")
        html = regex5.Replace(html, "")
        html = regex6.Replace(html, "")
        html = regex61.Replace(html, "")
        html = regex7.Replace(html, "")
        html = regex8.Replace(html, "")
        html = html.Replace(" ", "")
        html = html.Replace("</strong>", "")
        html = html.Replace("<strong>", "")

        Return html
    End Function
    <AjaxMethod(60)> _
    Public Function GetCatalogList(ByVal CID As Long, ByVal TopNum As Integer) As DataTable
        Dim oCatalog As New ZaltaTro.ClTo_G.Cls_GetCatalogList
        Dim ordb As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = ordb.GetSqlDBconn()
        oCatalog.CID = CID
        oCatalog.XML = 111
        oCatalog.TopNum = TopNum
        oCatalog.OperationUid = ordb.UserUID()
        oCatalog.Password = ordb.UserPsw()
        Dim dt As DataTable = oCatalog.GetCatalogList(conn)
        conn.Close()
        Return dt
    End Function
    <AjaxMethod(60)> _
    Public Function GetICOImg(ByVal Suffix As String, ByVal Size As String) As String
        Dim ge As New GARRAVEX.ICO.GetCreat
        Return ge.GetSufImgPath(Suffix, Nothing, Nothing, Nothing, "", Size)
    End Function

    <AjaxMethod(60)> _
    Public Function SearchFile(ByVal SearchText As String) As DataTable
        Dim oSearch As New GARRAVEX.Catalog.Search_Super
        Dim SearchClass As GARRAVEX.Catalog.SearchValue
        Dim SPath As String = ""

        SearchClass.CID = IXRERENSession.OrgCatId()
        SearchClass.SearKey = SearchText
        SearchClass.CateGory = False
        SearchClass.Entry = True
        SearchClass.FullText = False
        SearchClass.OnlyArchive = False
        SearchClass.OnlyNOArchive = False
        SearchClass.OtherField = False
        SearchClass.T1 = Now().AddYears(-100).ToShortDateString
        SearchClass.T2 = Now.ToShortDateString
        Return oSearch.SuperSearch(SearchClass.CID, SearchClass.SearKey, SearchClass.OnlyArchive, SearchClass.OnlyNOArchive, SearchClass.OnlyArchive, SearchClass.CateGory, SearchClass.Entry, SearchClass.FullText, SearchClass.T1, SearchClass.T2, SPath)
    End Function

End Class
End Namespace
