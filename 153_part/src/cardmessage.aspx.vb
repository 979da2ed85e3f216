' Shows files in DataGrid1, either the contents of the catalog named by the CID query value or
' search results for a key from the query string or the search box. Page_Load picks the path only
' on the first request, and later searches come through Seach_Click. Both paths append client
' script to the java control. OpCat toggles two buttons in the parent page, and Search caps the
' grid at 20 rows and then calls ChickFirst. DataGrid1_ItemDataBound renames header columns for
' the CID catalog and gives each data row click and hover script.
Option Strict Off
Option Explicit On
Imports ZaltaTro
Imports ZaltaTroWeb
Imports System.Data.SqlClient


Partial Public Class BankCard_CardMessage
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Not IsPostBack Then
            ' CID wins over SearKey, which wins over Key; Request("Key") also looks beyond the
            ' query string, and CLng throws if CID is not numeric.
            If Request.QueryString("CID") <> "" Then
                OpCat(CLng(Request.QueryString("CID")))
            ElseIf Request.QueryString("SearKey") <> "" Then
                Search(Request.QueryString("SearKey"))
            ElseIf Request("Key") <> "" Then
                Search(Request("Key"))
            End If
        End If
    End Sub



    Public Sub OpCat(ByVal Id As Long)
        ' An Id of -1 returns before any script or binding, leaving the grid unbound.
        If Id = -1 Then
            Return
        End If
        Dim DBCFI As New GARRAVEXLibrary.GARRAVEX_File
        Dim DBCFD As GARRAVEXLibrary.GARRAVEX_Public = DBCFI
        Dim myCat As DataTable = DBCFD.P_GetCatalog(Id)
        ' Rows(0) expects the catalog to exist; an "#Archive" suffix enables Addfile and disables
        ' ADDF in the parent page, and any other suffix does the reverse.
        If myCat.Rows(0).Item("Suffix") = "#Archive" Then
            java.Text += "<script>parent.document.getElementById('ADDF').disabled=true;" & _
            "parent.document.getElementById('Addfile').disabled=false;</script>"
        Else
            java.Text += "<script>parent.document.getElementById('ADDF').disabled=false;parent.document.getElementById('Addfile').disabled=true;</script>"
        End If
        Dim mytbl As DataTable = DBCFI.F_OpenCategory(Id)
        Dim v As DataView
        ' The LIKE filter keeps only rows whose Suffix begins with a dot.
        v = New DataView(mytbl, "Suffix like '.*'", "", DataViewRowState.CurrentRows)
        DataGrid1.DataSource = v
        ' Column 4 is hidden only in the catalog view; search results leave it as declared.
        DataGrid1.Columns(4).Visible = False
        DataGrid1.DataBind()
    End Sub

    Public Sub Search(ByVal Key As String)
        Dim DBCFI As New GARRAVEXLibrary.GARRAVEX_File
        Dim mytbl As DataTable = DBCFI.F_SuperSearch(0, Key, True, False, False, False, True, False, 100, "", 0)
        ' For example, 35 matches shows an alert, deletes rows 20 to 34, and binds the first 20.
        If mytbl.Rows.Count <= 20 Then
            DataGrid1.DataSource = mytbl
            DataGrid1.DataBind()
        Else
            java.Text += "<script>alert('检索到的数目超过了显示范围,现在只显示20条结果!');</script>"
            Dim i As Integer
            For i = 20 To mytbl.Rows.Count - 1
                mytbl.Rows(i).Delete()
            Next
            mytbl.AcceptChanges()
            DataGrid1.DataSource = mytbl
            DataGrid1.DataBind()
        End If
        ' This runs after both branches, even when nothing matched.
        java.Text += "<script>ChickFirst();</script>"
    End Sub


    Private Sub Seach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Seach.Click
        Search(SeachKey.Value)
    End Sub


    Private Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        If e.Item.ItemType = ListItemType.Header Then
            If Request.QueryString("CID") <> "" Then
                Dim CID As Long = CLng(Request.QueryString("CID"))
                Dim DBCCI As New GARRAVEX.Catalog.CatalogBase

                Dim Type As Short
                Dim myCTAD As DataTable = DBCCI.GetCatalog(CID)

                Type = myCTAD.Rows(0).Item("Kind")

                Dim DCU As New GARRAVEX.UserConn.UserConn
                Dim DCN As SqlConnection = DCU.GetSqlDBconn
                ' SPL is 2 only when both CID and Kind are 0, otherwise 1.
                Dim SPL As Short = IIf(CID = 0 And Type = 0, 2, 1)
                Dim DCP As New ZaltaTro.ClToMod.Cls_ProName
                DCP.reshName(Type, CInt(CID), DCN, SPL)

                e.Item.Cells(3).Text = DCP.GetTName("Tag", ZaltaTro.ClToMod.ProName_FType.EachOther)
                e.Item.Cells(2).Text = DCP.GetTName("Subject", ZaltaTro.ClToMod.ProName_FType.EachOther)
                DCN.Close()
            End If
        End If
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then

            ' The first cell's text is placed unquoted as the second argument of ChickTd.
            e.Item.Attributes.Add("onclick", "ChickTd(this," & e.Item.Cells(0).Text & ");")
            e.Item.Attributes.Add("style", "CURSOR: hand;")
            ' currentcolor keeps the row's old background so onmouseout can restore it.
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#f4f4f4'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub


End Class
