Imports Microsoft.VisualBasic
Imports System.Resources
Imports Ajax

Partial Public Class Search_Mfind
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Server-side handles for controls declared in the page markup. The AJAX methods below take
    ''' their values as arguments instead of reading these fields.
    ''' </summary>
    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents onlyArchive As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents onlyNOArchive As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents category As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents entry As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents searchKey As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents AnxAtr As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents fulltext As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Select2 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Select1 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Select3 As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents TEXTAREA1 As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Js As System.Web.UI.WebControls.Label
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Returns markup built from the rows of Mj.MiJi_Get, with MjID as each option value and Name
    ''' as its text. When Symbol is "间于", it returns two identical lists joined by "至". Otherwise it
    ''' returns a single list with id valuetext.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetMj(ByVal Symbol As String) As String
        Dim Mj As GARRAVEX.MisTable.Mj = New GARRAVEX.MisTable.Mj
        Dim Dt As DataTable = Mj.MiJi_Get()
        Dim sw As System.IO.StringWriter = New System.IO.StringWriter
        Dim hw As System.Web.UI.HtmlTextWriter = New System.Web.UI.HtmlTextWriter(sw)
        If Symbol = "间于" Then
            ' The two lists in this range form carry no id, so only the single-list form can be
            ' found by the valuetext id.
            Return " <SELECT>" & GetPO(Dt, "Name", "MjID") & "</SELECT>至<SELECT>" & GetPO(Dt, "Name", "MjID") & "</SELECT>"
        Else
            Return " <SELECT id='valuetext' style='width:135px;'>" & GetPO(Dt, "Name", "MjID") & "</SELECT>"
        End If
    End Function

    ''' <summary>
    ''' Same shape as GetMj, but the rows come from BGQX.BGXQ_Get, with ID as the option value and
    ''' BGQX as the option text.
    ''' </summary>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetBGQX(ByVal Symbol As String) As String
        Dim BGQX As GARRAVEX.MisTable.BGQX = New GARRAVEX.MisTable.BGQX
        Dim Dt As DataTable = BGQX.BGXQ_Get()
        Dim sw As System.IO.StringWriter = New System.IO.StringWriter
        Dim hw As System.Web.UI.HtmlTextWriter = New System.Web.UI.HtmlTextWriter(sw)
        If Symbol = "间于" Then
            Return " <SELECT>" & GetPO(Dt, "BGQX", "ID") & "</SELECT>至<SELECT>" & GetPO(Dt, "BGQX", "ID") & "</SELECT>"
        Else
            Return " <SELECT id='valuetext' style='width:135px;'>" & GetPO(Dt, "BGQX", "ID") & "</SELECT>"
        End If
    End Function
    ''' <summary>
    ''' Emits one OPTION per row, in table order, pairing the Value column with the Text column. An
    ''' empty table yields an empty string, so the surrounding SELECT has no options.
    ''' </summary>
    Public Function GetPO(ByVal Dt As DataTable, ByVal Text As String, ByVal Value As String) As String
        Dim Str As String = String.Empty
        For Each Ro As DataRow In Dt.Rows
            Str += "<OPTION value='" & Ro(Value) & "'>" & Ro(Text) & "</OPTION>"
        Next
        Return Str
    End Function

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registration runs on every request, postbacks included, so the AjaxMethod members stay
        ' callable from the client.
        Utility.RegisterTypeForAjax(GetType(Search_Mfind))
        If Page.IsPostBack = False Then
            ' Defaults are set only on the first load, so values a user posts back are not
            ' overwritten. The range starts two years before today and ends today.
            Me.Text2.Value = Now.AddYears(-2).ToShortDateString
            Me.Text3.Value = Now.ToShortDateString
            SelectBing()
        End If
    End Sub

    Public Sub SelectBing()
        Dim CID As Int64
        ' A missing or non-numeric CID leaves Select1 with the labels from the markup.
        If Request.QueryString("CID") = "" Then Exit Sub
        If Not Long.TryParse(Request.QueryString("CID"), CID) Then Exit Sub
        Dim CaTalogBase As GARRAVEX.Catalog.CatalogBase = New GARRAVEX.Catalog.CatalogBase
        Dim Ca As DataTable = CaTalogBase.GetCatalog(CID)
        If Ca.Rows.Count = 0 Then Exit Sub
        ' Kind is read from the first catalog row only.
        Dim Kind As Short = Ca.Rows(0)("Kind")
        Dim UserConn As GARRAVEX.UserConn.UserConn = New GARRAVEX.UserConn.UserConn
        Dim DBconn As SqlClient.SqlConnection = UserConn.GetSqlDBconn
        ' DbType is 2 only when both CID and Kind are 0. For example, CID 5 with Kind 0 gives 1.
        Dim DbType As Short = IIf(CID = 0 And Kind = 0, 2, 1)
        Dim Mb As ZaltaTro.ClToMod.Cls_ProName = New ZaltaTro.ClToMod.Cls_ProName
        Mb.reshName(Kind, CType(CID, Integer), DBconn, DbType)
        ' Every option except the one valued MjID gets its text from Mb.GetTName, using the option
        ' value as the key.
        For Each Item As System.Web.UI.WebControls.ListItem In Me.Select1.Items
            If Item.Value <> "MjID" Then
                Item.Text = Mb.GetTName(Item.Value, 2)
            End If
        Next
        DBconn.Close()
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub AJAXFind(ByVal TEXTAREA1Value As String, ByVal searchKeyValue As String, _
                        ByVal AnxAtrChecked As Boolean, ByVal fulltextChecked As Boolean, _
                        ByVal onlyArchiveChecked As Boolean, ByVal onlyNOArchiveChecked As Boolean, _
                        ByVal categoryChecked As Boolean, ByVal entryChecked As Boolean, ByVal Text2Value As String, ByVal Text3Value As String)
        Try
            ' Rewrites each [ as [[], the SQL Server LIKE form that matches a literal bracket.
            TEXTAREA1Value = TEXTAREA1Value.Replace("[", "[[]")
            Dim GARRAVEX_File As GARRAVEXLibrary.GARRAVEX_File = New GARRAVEXLibrary.GARRAVEX_File
            Dim SS As String = String.Empty
            ' Fragments are joined with commas after a ### prefix. For example, textarea "x" with
            ' key "k" and full text checked gives "###x,#FTS#%k%#FTE#".
            SS = SS & "###" & TEXTAREA1Value
            If fulltextChecked = True Then SS = SS & ",#FTS#%" & searchKeyValue & "%#FTE#"
            If AnxAtrChecked = True Then SS = SS & ",#$# Value like '%" & searchKeyValue & "%'"
            Dim SearchValue As GARRAVEX.Catalog.SearchValue
            ' An empty textarea replaces the whole string with the bare key, dropping any
            ' full-text or attribute fragment added above.
            If TEXTAREA1Value = "" Then SS = searchKeyValue
            With SearchValue
                .FullText = fulltextChecked            '全文检索
                ' The catalog id is fixed at 0 and no ordering is given.
                .CID = 0
                .OrderBy = ""
                .SearKey = SS                '检索关键字
                .OnlyArchive = onlyArchiveChecked     '是否已归档
                .OnlyNOArchive = onlyNOArchiveChecked
                .CateGory = categoryChecked           '是否分类
                .Entry = entryChecked                  '是否条目
                .OtherField = AnxAtrChecked            '附加属性
                ' Only the end date gets a default, which is today. The start date passes through
                ' unchanged, even when empty.
                If Text3Value = "" Then Text3Value = Date.Now.ToShortDateString
                .T1 = Text2Value                       '时间
                .T2 = Text3Value
            End With
        Catch ex As Exception

        End Try
    End Sub

End Class
