' Runs a search dialog that drives the window that opened it. On load it sets the scope radios
' from the CID and type query values, shows the catalog path and wires preset links that fill the
' search box in the browser. On the search postback, CheckKey normalizes the key, the scope and
' date range are gathered, and a script written into Js points the opener's right window at
' FileList.aspx. GoToOrg then may replace that script, and any exception replaces it with an
' alert.
Imports GARRAVEXLibrary
Imports GARRAVEX.Catalog

Public Class File_Find_eFind
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DB As New GARRAVEX_File
        Dim CatalogId As Integer
        ' An empty or "0" CID disables Radio2 and forces Radio1; this also runs on postbacks, so
        ' the radios are reset every time.
        If Request.QueryString("CID") = "" Or Request.QueryString("CID") = "0" Then
            CatalogId = 0
            Radio2.Disabled = True
            Radio2.Checked = False
            Radio1.Checked = True
        Else
            ' Converted implicitly, so a nonnumeric CID throws here.
            CatalogId = Request.QueryString("CID")
            If Request.QueryString("type") = "db" Then
                Radio2.Checked = False
                Radio1.Checked = True
            Else
                Radio2.Checked = True
                Radio1.Checked = False
            End If
        End If
        Path.Text = DB.P_GetPath(CatalogId)
        BS.Attributes.Add("OnClick", "document.getElementById('searchKey').value='BS:1-';")

        ' The NO preset embeds the current year: year Y gives NO:Y000001-.
        NO.Attributes.Add("OnClick", "document.getElementById('searchKey').value='NO:" + Now.Year.ToString() + "000001-';")
        BLOG.Attributes.Add("OnClick", "document.getElementById('searchKey').value='Customer:%%';")
        BLOGO.Attributes.Add("OnClick", "document.getElementById('searchKey').value='BLOGO:%%';")
        BLOGU.Attributes.Add("OnClick", "document.getElementById('searchKey').value='BLOGU:%%';")
        Searchhy.Attributes.Add("OnClick", "document.getElementById('searchKey').value='SEARCH:%%';")
    End Sub
    Public Sub GoToOrg()
        ' ToUpper makes the match case-insensitive; any key containing BLOG matches, including the
        ' BLOGO and BLOGU presets, while the Customer preset does not.
        If searchKey.Value.ToUpper.IndexOf("BLOG") <> -1 Or searchKey.Value.ToUpper.IndexOf("BLOGU") <> -1 Then
            ' Overwrites the script Search_ServerClick just wrote, so this must run after that
            ' assignment.
            Js.Text = "<script>opener.top.right.location.href='../FileList_Org.aspx?Type=Search';</script>"
        End If
    End Sub
    ''' <summary>
    ''' Turns a BS or NO key with no dash into a range from itself to itself: BS:5 becomes BS:5-5,
    ''' the bound being everything after the third character. Prefixes are case-sensitive, and
    ''' dashed keys such as the presets pass through unchanged.
    ''' </summary>
    Public Function CheckKey(ByVal Key As String) As String
        If Key.IndexOf("BS") <> -1 Or Key.IndexOf("NO") <> -1 Then
            '如果BS存在
            If Key.Substring(0, 2) = "BS" Or Key.Substring(0, 2) = "NO" Then
                If Key.IndexOf("-") = -1 Then
                    ' A key of exactly BS or NO has no index 3, so Substring throws and the
                    ' caller's Catch shows the alert.
                    Key = Key & "-" & Key.Substring(3)
                End If
            End If
        End If
        Return Key
    End Function
    '查询档案
    Protected Sub Search_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.ServerClick
        Try
            searchKey.Value = CheckKey(searchKey.Value)
            '使用当前目录或指定目录查询
            Dim CatalogId As Long = 0
            ' Reads the posted radio value directly, not Radio1/Radio2. Value 1 keeps catalog 0;
            ' otherwise an empty or nonnumeric CID throws into the Catch.
            If Request("RadioGroup") <> 1 Then
                CatalogId = Request.QueryString("CID")
            End If
            Dim DB As New GARRAVEX_File
            Dim Recep As New GARRAVEX.Catalog.SearchValue
            Recep.CID = CatalogId
            Recep.SearKey = searchKey.Value
            Recep.OnlyArchive = onlyArchive.Checked
            Recep.OnlyNOArchive = onlyNOArchive.Checked
            Recep.CateGory = category.Checked
            Recep.Entry = entry.Checked
            Recep.FullText = fulltext.Checked
            Recep.OtherField = AnxAtr.Checked
            If Text2.Value <> "" Then
                Recep.T1 = Text2.Value
                Recep.T2 = Text3.Value
            Else
                ' With no start date, the range is the last SearchYear years: 3 gives now minus
                ' three years to now.
                Recep.T1 = Now.AddYears(-CInt(SearchYear.Value))
                Recep.T2 = Now
            End If
            ' CID is URL-encoded, then escaped for a JavaScript string literal so it stays inside
            ' the quoted href.
            Js.Text = "<script>opener.GetRightWindow().location.href='../../Filelist/FileList.aspx?SV=" & DB.SerSVName & "&DB=" & DB.SerDBName & "&Type=Search&CID=" & System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(Request.QueryString("CID"))) & "';</script>"
            GoToOrg()
        Catch ex As Exception
            Js.Text = "<script>alert('你的检索条件非法,请重新输入!');</script>"
        End Try
    End Sub

    Protected WithEvents Path As System.Web.UI.WebControls.Label
    Protected WithEvents Radio1 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents searchKey As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents BS As System.Web.UI.WebControls.HyperLink
    Protected WithEvents NO As System.Web.UI.WebControls.HyperLink
    Protected WithEvents BLOG As System.Web.UI.WebControls.HyperLink
    Protected WithEvents BLOGO As System.Web.UI.WebControls.HyperLink
    Protected WithEvents BLOGU As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Searchhy As System.Web.UI.WebControls.HyperLink
    Protected WithEvents SearchYear As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents AnxAtr As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents fulltext As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents category As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents entry As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents onlyArchive As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents onlyNOArchive As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Search As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Receives a script tag that either redirects the opener or shows the alert.
    ''' </summary>
    Protected WithEvents Js As System.Web.UI.WebControls.Label
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
End Class
