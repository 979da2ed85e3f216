''' <summary>
''' The catalog tree (Control/MisTree/MisTreeView.ascx), written from the pages that declare it
''' (144, 163, 224, 246, 284, 319, 362; 055 in C#) and 003's CMTreeView Ajax methods.
''' Node Ids as RightPage.aspx routes them: -2 the network, -1 a server, 0 a database, above 0 a
''' category (a catalog entry whose Suffix starts with #). Each node is a link to RightPage.aspx in the
''' frame "right" (the default click); with JavaScript set, a click runs it instead, with el the node.
''' </summary>
Partial Public Class Control_MisTree_MisTreeView
    Inherits System.Web.UI.UserControl

    Public InitSV As String = ""
    Public InitDB As String = ""
    ''' <summary>The node whose children the tree lists; ShowHead other than 0 shows that node itself above them.</summary>
    Public TopId As Long = 0
    Public ShowHead As Integer = 0
    Public OrgNum As Integer = 0
    ''' <summary>Client code run on a click, el the clicked node (el.id its Id); empty: the node's link opens RightPage.aspx.</summary>
    Public JavaScript As String = ""
    Public JavaScript_oncontextmenu As String = ""
    Public DefaultClick As CMTreeView.CatClickArg = 0
    ''' <summary>The categories listed, as a DataView RowFilter takes it (e.g. "mode=50 or mode=51").</summary>
    Public _NotShowLi As String = ""
    ''' <summary>The same, for the categories below the first level under TopId.</summary>
    Public _NotShowChild As String = ""
    ''' <summary>The category shown selected, with the lists down to it and its own open.</summary>
    Public _ShowCat As String = ""

    Private Pub As New ClsPub
    Private Cn As System.Data.SqlClient.SqlConnection
    Private Uid As Integer
    Private Psw As String

    ''' <summary>The tree's list items (ul li a), read from the catalog of InitSV/InitDB (by default the session's).</summary>
    Protected Function Tree() As String
        Dim User As New GARRAVEX.UserConn.UserConn
        If InitSV = "" Then InitSV = User.SerSVName
        If InitDB = "" Then InitDB = User.SerDBName
        Uid = User.Get_UID(InitSV, InitDB)
        Psw = User.UserPsw
        Cn = User.GetSqlDBconn(InitSV, InitDB)
        Dim Open As Boolean
        Dim Html As String
        If ShowHead = 0 Then
            Html = Items(TopId, InitDB, Open)
        Else
            Html = Li(TopId, InitDB, HeadText(), Open)
        End If
        Cn.Close()
        Return Html
    End Function

    Private Function HeadText() As String
        Select Case TopId
            Case -2
                Dim Net As String = ClsPub.getSysP(Cn, "gAllNet")
                Return IIf(Net = "", "整个网络", Net)
            Case -1
                Return InitSV
            Case 0
                Return InitDB
        End Select
        Pub.Gca.OperationUid = Uid
        Pub.Gca.Password = Psw
        Pub.Gca.CID = TopId
        Return Pub.Gca.GetCatalog(Cn).Rows(0)("Subject").ToString()
    End Function

    ''' <summary>The list items of the nodes under node Id of database DB; Open comes back True when _ShowCat is among them or below them.</summary>
    Private Function Items(ByVal Id As Long, ByVal DB As String, ByRef Open As Boolean) As String
        Dim Html As String = ""
        Select Case Id
            Case -2
                Html = Li(-1, DB, InitSV, Open)
            Case -1
                For Each Row As DataRow In Pub.getDatabases(Cn, Uid, Psw, InitSV, "").Rows
                    Html &= Li(0, Row("DataBaseName").ToString(), Pub.TrimNullEmpty(Row("Description"), Row("DataBaseName")).ToString(), Open)
                Next
            Case Else
                If Not String.Equals(DB, InitDB, StringComparison.OrdinalIgnoreCase) Then Return ""
                Dim Filter As String = "Suffix like '#*' and Suffix<>'#OTHERFIELDTEMPLATE'"
                If _NotShowLi <> "" Then Filter &= " and (" & _NotShowLi & ")"
                If _NotShowChild <> "" AndAlso Id <> TopId Then Filter &= " and (" & _NotShowChild & ")"
                For Each Row As DataRowView In New DataView(Pub.getCategory(Cn, Uid, Psw, Id, 0), Filter, "", DataViewRowState.CurrentRows)
                    Html &= Li(CLng(Row("ID")), DB, Row("Subject").ToString(), Open)
                Next
        End Select
        Return Html
    End Function

    ''' <summary>A node's list item: its link and the list of the nodes under it (closed for a category, unless _ShowCat is it or lies below it).</summary>
    Private Function Li(ByVal Id As Long, ByVal DB As String, ByVal Text As String, ByRef Open As Boolean) As String
        Dim Enc As Func(Of String, String) = AddressOf HttpUtility.HtmlAttributeEncode
        Dim Shown As Boolean = (_ShowCat = Id.ToString())
        Dim Children As String = Items(Id, DB, Shown)
        Open = Open Or Shown
        Dim Html As String = "<li><a id=""" & Id & """ sv=""" & Enc(InitSV) & """ db=""" & Enc(DB) & """" &
            IIf(_ShowCat = Id.ToString(), " class=""sel""", "") & " target=""right"" href=""" &
            Enc(ResolveUrl("~/MisFrame/RightPage.aspx") & "?Id=" & Id & "&SV=" & HttpUtility.UrlEncode(InitSV) & "&DB=" & HttpUtility.UrlEncode(DB)) &
            """ onclick=""MisTree_Click(this);" & IIf(JavaScript <> "", "return " & ClientID & "_Click(this);", "") & """" &
            IIf(JavaScript_oncontextmenu <> "", " oncontextmenu=""return " & ClientID & "_Menu(this);""", "") & ">" &
            HttpUtility.HtmlEncode(Text) & "</a>"
        If Children <> "" Then Html &= "<ul" & IIf(Id <= 0 OrElse Id = TopId OrElse Shown, "", " style=""display:none""") & ">" & Children & "</ul>"
        Return Html & "</li>"
    End Function
End Class
