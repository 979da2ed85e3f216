' Serves a dialog page that adds a catalog node beneath the node named by the PID query value. On
' the first load, SetValue fills the path label and calls GetPr, which disables radio options
' based on the parent's Mode, its '#'-suffixed rows and its GDBH tag. SetValue then applies the
' suf preset and a saved-search lock on top of that. Submitting copies several fields from the
' parent row, takes author, date, mode, relation, subject, suffix and tag from the form, inserts
' the node, and then updates Category_No or GDBH on the new ID. When the archive number already
' exists, SubMit_B_ServerClick asks the user to confirm and then clicks LinkButton1, whose handler
' runs the same insert without the duplicate check.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRAVEX
Imports ZaltaTro
Imports GARRAVEXLibrary
Imports System.Data.SqlClient

Public Class File_mireMexAddCategory
    Inherits Page

    Protected WithEvents Text_H As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Path As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Radio1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio3 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio4 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio5 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio6 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio7 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Org As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents InfoBox As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents HSearch As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    ''' <summary>
    ''' Holds the user name typed for an info box. The submit handlers resolve it twice: to a name
    ''' for the tag, and to an ID for the ownership read-back.
    ''' </summary>
    Protected WithEvents Text1 As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Radio8 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio10 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio11 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio12 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio13 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio9 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Subject As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtCategory_No As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents RVal_CaNo As Global.System.Web.UI.WebControls.RangeValidator
    Protected WithEvents ArchiveNO As Global.System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' This table row is shown only when suf is Archive. Page_Load sets its visibility again on
    ''' every request, postbacks included.
    ''' </summary>
    Protected WithEvents Axn As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SubMit_B As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Receives the confirm script for a duplicate archive number. A Label writes its text into the
    ''' page as markup, so the script runs when the response renders.
    ''' </summary>
    Protected WithEvents Js As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    ''' <summary>
    ''' Disables options the parent node does not allow. It reads the parent row for Mode and GDBH,
    ''' and the parent's category table for Rela prefixes. SetValue calls it first, so SetValue's
    ''' later settings take precedence.
    ''' </summary>
    Public Sub GetPr()
        Dim DT0 As DataTable
        Dim i As Integer
        Dim v As String
        Dim DBCF As GARRAVEXLibrary.GARRAVEX_File
        ' An empty or zero PID takes the Else branch, which only disables InfoBox.
        If Request.QueryString("PID") <> 0 And Request.QueryString("PID") <> "" Then
            Dim DBCP As New GARRAVEXLibrary.GARRAVEX_Public
            DT0 = DBCP.P_GetCatalog(CType(Request.QueryString("PID"), Long))
            ' Row 0 is read without a count check, so PID must name an existing catalog row. Mode
            ' 50 checks Radio9 and disables Radio8, Radio10 to Radio13, Org and InfoBox.
            If DT0.Rows(0).Item("Mode") = 50 Then
                Radio8.Disabled = True
                Radio10.Disabled = True
                Radio11.Disabled = True
                Radio12.Disabled = True
                Radio13.Disabled = True
                Radio9.Checked = True
                Org.Disabled = True
                InfoBox.Disabled = True
            End If
            DBCF = New GARRAVEX_File
            Dim dt As DataTable = DBCF.F_OpenCategory(CLng(Request.QueryString("PID")))
            ' Keeps only rows whose Suffix starts with '#'. For each row with a Rela value, the
            ' first character decides: "1|x" disables Radio5, "2|y" disables Radio6, and any other
            ' character changes nothing. Rows are checked in turn, so both radios can end up
            ' disabled.
            Dim DV2 As DataView = New DataView(dt, "Suffix like '#%'", "", DataViewRowState.CurrentRows)
            For i = 0 To DV2.Count - 1
                If Not IsDBNull(DV2(i).Item("Rela")) Then
                    v = Left(CType(DV2(i).Item("Rela"), String), 1)
                    If v = "1" Then
                        Radio5.Disabled = True
                    ElseIf v = "2" Then
                        Radio6.Disabled = True
                    End If
                End If
            Next
            ' This runs after the Mode 50 block, so a parent tagged "mireMexOrg" enables InfoBox
            ' even in Mode 50.
            InfoBox.Disabled = True
            If Not IsDBNull(DT0.Rows(0).Item("GDBH")) Then
                If DT0.Rows(0).Item("GDBH").ToString = "mireMexOrg" Then
                    InfoBox.Disabled = False
                End If
            End If
        Else
            InfoBox.Disabled = True
        End If
    End Sub


    ''' <summary>
    ''' SetValue runs only on the first request, not on postbacks. Axn visibility and the no-cache
    ''' headers are applied again every time.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            SetValue()
        End If
        If Request.QueryString("suf") = "Archive" Then
            Axn.Visible = True
        Else
            Axn.Visible = False
        End If
        SetPageNoCache()
    End Sub

    ''' <summary>
    ''' Builds the initial form state in order: path label, GetPr's restrictions, the suf-specific
    ''' preset, then the saved-search lock. Later steps override earlier ones; for suf=Archive,
    ''' InfoBox ends up disabled even when GetPr enabled it.
    ''' </summary>
    Public Sub SetValue()
        Dim DBCC As New GARRAVEX_AddCategory
        Dim DBCT As New GARRAVEX_Table
        Dim DT As DataTable = DBCT.T_MiJi_Get()
        Dim DT0 As DataTable
        ' PID is converted straight to Long, so a non-numeric PID throws here, before GetPr runs.
        Path.Text = DBCC.P_GetPath(CType(Request.QueryString("PID"), Long))
        GetPr()
        Dim Suf As String = Request.QueryString("suf")
        ArchiveNO.Visible = False


        ' Each known suf value checks and enables its own radio. An unrecognised or missing suf
        ' leaves the radios as GetPr set them. Archive also shows the archive number box and
        ' disables Radio5, Radio6, Org and InfoBox.
        Select Case Suf
            Case "OrgCategory"
                Radio1.Checked = True
                Radio1.Disabled = False
            Case "Category"
                Radio2.Checked = True
                Radio2.Disabled = False
            Case "Folder"
                Radio3.Checked = True
                Radio3.Disabled = False
            Case "Archive"
                Text_H.Text = "档案定义"
                Radio4.Checked = True
                Radio4.Disabled = False
                ArchiveNO.Visible = True
                Radio5.Disabled = True
                Radio6.Disabled = True
                Org.Disabled = True
                InfoBox.Disabled = True
        End Select

        ' A parent tagged "mireMexSearch" locks the new child to the search kind: HSearch is
        ' checked, and Radio5 to Radio7, Org and InfoBox are disabled.
        If Convert.ToInt64(Request.QueryString("PID")) > 0 Then
            DT0 = DBCC.P_GetCatalog(CType(Request.QueryString("PID"), Long))
            If Not IsDBNull(DT0.Rows(0).Item("GDBH")) Then
                If DT0.Rows(0).Item("GDBH") = "mireMexSearch" Then
                    Radio5.Disabled = True
                    Radio6.Disabled = True
                    Radio7.Disabled = True
                    Org.Disabled = True
                    InfoBox.Disabled = True
                    HSearch.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the main submit in a fixed order: validate, check for a duplicate archive number,
    ''' build AddCategory from the parent row and the form, insert, update fields on the new ID
    ''' through cn, close cn, then write the closing script.
    ''' </summary>
    Protected Sub SubMit_B_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubMit_B.ServerClick
        Dim DBCP As New GARRAVEXLibrary.GARRAVEX_Public
        Dim Mypub As New ClsPub
        Dim cn As SqlConnection = Mypub.cnQuatatix
        Dim NewID As Long
        ' An archive needs a trimmed, non-empty archive number. The alert is written straight into
        ' the response, and nothing is inserted.
        If Request.QueryString("suf") = "Archive" And ArchiveNO.Value.Trim = "" Then
            Response.Write("<script>alert('档号不能为空!!')</script>")
            Return
        End If
        If Request.QueryString("suf") = "Archive" Then
            Dim ArchiveFund As New ZaltaTro.ClTo_A.Cls_ArchiveNoFound
            ArchiveFund.ArchiveNO = ArchiveNO.Value.Trim
            ' A result of 1 from ArchiveNoFound stops here and puts a confirm script into Js.
            ' Choosing OK clicks LinkButton1, which posts back to LinkButton1_Click; that handler
            ' inserts without repeating this check.
            If ArchiveFund.ArchiveNoFound(cn) = 1 Then
                Js.Text = "<script>if(confirm(""档号重复，是否继续？"")){document.getElementById(""LinkButton1"").click();}</script>"
                Return
            End If
        End If
        Dim DBCA As New GARRAVEXLibrary.GARRAVEX_Public
        ' Parent fields are copied only when present. A DBNull column leaves that AddCategory
        ' property at its default, and a missing parent row skips the copy entirely.
        Dim DT As DataTable = DBCA.P_GetCatalog(Request.QueryString("PID"))
        Dim AddCaTegory As New GARRAVEX.Catalog.AddCategory
        If DT.Rows.Count > 0 Then
            If Not IsDBNull(DT.Rows(0).Item("QZH")) Then
                AddCaTegory.AC_QZH = DT.Rows(0).Item("QZH")
            End If
            If Not IsDBNull(DT.Rows(0).Item("GeogID")) Then
                AddCaTegory.AC_GeogID = DT.Rows(0).Item("GeogID")
            End If
            If Not IsDBNull(DT.Rows(0).Item("ZTC")) Then
                AddCaTegory.AC_ZTC = DT.Rows(0).Item("ZTC")
            End If
            If Not IsDBNull(DT.Rows(0).Item("FLH")) Then
                AddCaTegory.AC_FLH = DT.Rows(0).Item("FLH")
            End If
            If Not IsDBNull(DT.Rows(0).Item("Description")) Then
                AddCaTegory.AC_Description = DT.Rows(0).Item("Description")
            End If
            If Not IsDBNull(DT.Rows(0).Item("MjID")) Then
                AddCaTegory.AC_MJID = DT.Rows(0).Item("MjID")
            End If
            If Not IsDBNull(DT.Rows(0).Item("BGQX")) Then
                AddCaTegory.AC_BGQX = DT.Rows(0).Item("BGQX")
            End If
        End If
        AddCaTegory.AC_ArchiveNo = ArchiveNO.Value
        AddCaTegory.AC_Author = AddCaTegory.UserCName
        AddCaTegory.AC_Date = Now()
        AddCaTegory.AC_Mode = Request("Mode")


        ' This overwrites any QZH copied from the parent, so the new node is always inserted with
        ' an empty QZH.
        AddCaTegory.AC_QZH = ""

        ' Request looks in the query string before the form, so Rela, Mode and Suffix come from
        ' the posted form unless the URL also carries them. The three special kinds share one
        ' fixed Rela value; any other value is stored as given.
        If Request("Rela") = "Org" Or Request("Rela") = "InfoBox" Or Request("Rela") = "HSearch" Then
            AddCaTegory.AC_Rela = " | # * "
        Else
            AddCaTegory.AC_Rela = Request("Rela")
        End If
        AddCaTegory.AC_Subject = Subject.Value




        AddCaTegory.AC_Suffix = Request("Suffix")
        ' An info box needs a user the name lookup can resolve. An empty result stops before
        ' anything is inserted. The tag becomes "mireMexUser," followed by the resolved name.
        If InfoBox.Checked Then
            Dim Tuser As String = DBCP.P_CTo_EName(Text1.Value)
            If Tuser = "" Then
                Response.Write("<script>alert('你输入的用户无效!')</script>")
                Return
            Else
                Tuser = "mireMexUser," & Tuser
            End If
            AddCaTegory.AC_Tag = Tuser
        Else
            AddCaTegory.AC_Tag = ""
        End If
        ' Org is tested after the InfoBox branch, so if both were checked the tag would be
        ' "mireMexOrg".
        If Org.Checked Then
            AddCaTegory.AC_Tag = "mireMexOrg"
        End If
        ' The parent PID becomes the node the new category is added under.
        AddCaTegory.AC_ToID = CType(Request.QueryString("PID"), Long)

        ' The node is inserted here, and later steps update it by the returned ID. From this point
        ' an early exit leaves the node in place. An empty or non-numeric txtCategory_No skips the
        ' Category_No update.
        NewID = AddCaTegory.AC_AddCategory()
        Dim CaNo As Integer
        ' Zero and negative numbers are skipped as well. The raw text is written, not the parsed
        ' number: "007" parses to 7, passes the check, and "007" is sent as Category_No.
        If Integer.TryParse(txtCategory_No.Value, CaNo) AndAlso CaNo > 0 Then
            Dim ReFieldValue As New ZaltaTro.ClTo_R.Cls_ReFieldValue
            ReFieldValue.ID = NewID
            ReFieldValue.FieldName = "Category_No"
            ReFieldValue.FieldValue = txtCategory_No.Value
            ReFieldValue.ReFieldValue(cn)
        End If
        ' Both branches give itemid the parent PID. The cards page receives it as PID, while
        ' ItemID carries NewID.
        Dim itemid As String = String.Empty
        If Request("Suffix") = "#OrgCategory" Then
            itemid = Request.QueryString("PID")
        Else
            itemid = Request.QueryString("PID")
        End If

        If InfoBox.Checked Then
            ' Reads the new row back. The box counts as created only if GDBH is "mireMexUser" and
            ' Owner equals the chosen user's ID. Otherwise only an alert is shown, and the node
            ' stays.
            If AddCaTegory.GetCatalog(NewID).Rows(0).Item("GDBH").ToString <> "mireMexUser" Or AddCaTegory.GetCatalog(NewID).Rows(0).Item("Owner") <> DBCP.P_CTo_UID(Text1.Value) Then
                Response.Write("<script>alert('建立信息保管箱失败,可能你所选择的用户已经有自己的保管箱了!')</script>")
            End If
        ElseIf HSearch.Checked Then
            ' Setting GDBH to "mireMexSearch" marks the node as a saved search. SetValue uses this
            ' mark to lock the options for its children.
            Dim hs As New ZaltaTro.ClTo_R.Cls_ReFieldValue
            hs.ID = NewID
            hs.FieldName = "GDBH"
            hs.FieldValue = "mireMexSearch"
            hs.ReFieldValue(cn)
        End If
        ' ActionKey is a Shared member of ClsPub, so this value is visible to any code that reads
        ' it later in the same application, not only to this page.
        ClsPub.ActionKey = "AddCategory"
        ' cn is closed after its last use by the ReFieldValue calls; the later GetOrgCatalog call
        ' does not take it.
        cn.Close()
        Dim OrgCount As String = AddCaTegory.GetOrgCatalog().Select("Tier_Sequence=1").Length.ToString
        ' With returnVar=True, the dialog reports success through window.returnValue and closes.
        ' Otherwise the script opens the cards page for the new node before closing.
        If Request.QueryString("returnVar") = "True" Then
            Response.Write("<script>" + vbCrLf)
            Response.Write("window.returnValue='True';")
            Response.Write("window.close();</script>")
        Else
            Response.Write("<script>" & vbCrLf)
            Response.Write("  function NextPage(url)" & vbCrLf)
            Response.Write("{" & vbCrLf)
            Response.Write(" var Pwin;" & vbCrLf)
            Response.Write(" var IsTv=""false"";" & vbCrLf)
            ' The opener is window.dialogArguments. If its top window has a left frame set, the
            ' cards page opens from that set's first frame with ISTV=true; otherwise it opens from
            ' the opener itself with ISTV=false.
            Response.Write(" if(window.dialogArguments.top.left.frames!=null){Pwin=window.dialogArguments.top.left.frames[0];IsTv=""true"";}" & vbCrLf)
            Response.Write("  else if(window.dialogArguments!=null){Pwin=window.dialogArguments;IsTv=""false"";}" & vbCrLf)
            Response.Write(" if(Pwin==null){return ;}" & vbCrLf)
            Response.Write(" url+=""&ISTV=""+IsTv " & vbCrLf)
            Response.Write("  var hh=580;" & vbCrLf)
            Response.Write("  var wh=640;" & vbCrLf)
            Response.Write("Pwin.window.open(url);" & vbCrLf)
            Response.Write("}" & vbCrLf)
            ' Example: PID=12 and NewID=345 give
            ' ../PropertyTest/mireMexCards.aspx?&IsTL=3&PID=12&ItemID=345&Sv=...&Db=..., and
            ' NextPage then appends &ISTV=true or &ISTV=false.
            Response.Write("NextPage(""../PropertyTest/mireMexCards.aspx?&IsTL=3&PID=" & itemid & "&ItemID=" & NewID.ToString & "&Sv=" & AddCaTegory.SerSVName & "&Db=" & AddCaTegory.SerDBName & """)" & vbCrLf)
            Response.Write(vbCrLf & "window.close();</script>")

        End If

    End Sub

    ''' <summary>
    ''' Runs when the confirm script clicks this link after a duplicate archive number is found. It
    ''' repeats SubMit_B_ServerClick step for step except the ArchiveNoFound check, so any change to
    ''' the insert logic must be made in both handlers.
    ''' </summary>
    Protected Sub LinkButton1_Click(sender As Object, e As EventArgs) Handles LinkButton1.Click
        Dim DBCP As New GARRAVEXLibrary.GARRAVEX_Public
        Dim Mypub As New ClsPub
        Dim cn As SqlConnection = Mypub.cnQuatatix
        Dim NewID As Long
        ' The empty check is repeated because this handler runs on its own postback and does not
        ' pass through SubMit_B_ServerClick.
        If Request.QueryString("suf") = "Archive" And ArchiveNO.Value.Trim = "" Then
            Response.Write("<script>alert('档号不能为空!!')</script>")
            Return
        End If
        Dim DBCA As New GARRAVEXLibrary.GARRAVEX_Public
        Dim DT As DataTable = DBCA.P_GetCatalog(Request.QueryString("PID"))
        Dim AddCaTegory As New GARRAVEX.Catalog.AddCategory
        If DT.Rows.Count > 0 Then
            If Not IsDBNull(DT.Rows(0).Item("QZH")) Then
                AddCaTegory.AC_QZH = DT.Rows(0).Item("QZH")
            End If
            If Not IsDBNull(DT.Rows(0).Item("GeogID")) Then
                AddCaTegory.AC_GeogID = DT.Rows(0).Item("GeogID")
            End If
            If Not IsDBNull(DT.Rows(0).Item("ZTC")) Then
                AddCaTegory.AC_ZTC = DT.Rows(0).Item("ZTC")
            End If
            If Not IsDBNull(DT.Rows(0).Item("FLH")) Then
                AddCaTegory.AC_FLH = DT.Rows(0).Item("FLH")
            End If
            If Not IsDBNull(DT.Rows(0).Item("Description")) Then
                AddCaTegory.AC_Description = DT.Rows(0).Item("Description")
            End If
            If Not IsDBNull(DT.Rows(0).Item("MjID")) Then
                AddCaTegory.AC_MJID = DT.Rows(0).Item("MjID")
            End If
            If Not IsDBNull(DT.Rows(0).Item("BGQX")) Then
                AddCaTegory.AC_BGQX = DT.Rows(0).Item("BGQX")
            End If
        End If
        AddCaTegory.AC_ArchiveNo = ArchiveNO.Value
        AddCaTegory.AC_Author = AddCaTegory.UserCName
        AddCaTegory.AC_Date = Now()
        AddCaTegory.AC_Mode = Request("Mode")


        AddCaTegory.AC_QZH = ""

        If Request("Rela") = "Org" Or Request("Rela") = "InfoBox" Or Request("Rela") = "HSearch" Then
            AddCaTegory.AC_Rela = " | # * "
        Else
            AddCaTegory.AC_Rela = Request("Rela")
        End If
        AddCaTegory.AC_Subject = Subject.Value




        AddCaTegory.AC_Suffix = Request("Suffix")
        ' As in the main handler, an unresolved user stops before the insert, so this case leaves
        ' no node behind.
        If InfoBox.Checked Then
            Dim Tuser As String = DBCP.P_CTo_EName(Text1.Value)
            If Tuser = "" Then
                Response.Write("<script>alert('你输入的用户无效!')</script>")
                Return
            Else
                Tuser = "mireMexUser," & Tuser
            End If
            AddCaTegory.AC_Tag = Tuser
        Else
            AddCaTegory.AC_Tag = ""
        End If
        If Org.Checked Then
            AddCaTegory.AC_Tag = "mireMexOrg"
        End If
        AddCaTegory.AC_ToID = CType(Request.QueryString("PID"), Long)

        ' Reaching this insert after the confirm is how a duplicate archive number gets stored;
        ' nothing here checks it again.
        NewID = AddCaTegory.AC_AddCategory()
        Dim CaNo As Integer
        If Integer.TryParse(txtCategory_No.Value, CaNo) AndAlso CaNo > 0 Then
            Dim ReFieldValue As New ZaltaTro.ClTo_R.Cls_ReFieldValue
            ReFieldValue.ID = NewID
            ReFieldValue.FieldName = "Category_No"
            ReFieldValue.FieldValue = txtCategory_No.Value
            ReFieldValue.ReFieldValue(cn)
        End If
        Dim itemid As String = String.Empty
        If Request("Suffix") = "#OrgCategory" Then
            itemid = Request.QueryString("PID")
        Else
            itemid = Request.QueryString("PID")
        End If

        If InfoBox.Checked Then
            If AddCaTegory.GetCatalog(NewID).Rows(0).Item("GDBH").ToString <> "mireMexUser" Or AddCaTegory.GetCatalog(NewID).Rows(0).Item("Owner") <> DBCP.P_CTo_UID(Text1.Value) Then
                Response.Write("<script>alert('建立信息保管箱失败,可能你所选择的用户已经有自己的保管箱了!')</script>")
            End If
        ElseIf HSearch.Checked Then
            Dim hs As New ZaltaTro.ClTo_R.Cls_ReFieldValue
            hs.ID = NewID
            hs.FieldName = "GDBH"
            hs.FieldValue = "mireMexSearch"
            hs.ReFieldValue(cn)
        End If
        ClsPub.ActionKey = "AddCategory"
        cn.Close()
        Dim OrgCount As String = AddCaTegory.GetOrgCatalog().Select("Tier_Sequence=1").Length.ToString
        If Request.QueryString("returnVar") = "True" Then
            Response.Write("<script>" + vbCrLf)
            Response.Write("window.returnValue='True';")
            Response.Write("window.close();</script>")
        Else
            Response.Write("<script>" & vbCrLf)
            Response.Write("  function NextPage(url)" & vbCrLf)
            Response.Write("{" & vbCrLf)
            Response.Write(" var Pwin;" & vbCrLf)
            Response.Write(" var IsTv=""false"";" & vbCrLf)
            Response.Write(" if(window.dialogArguments.top.left.frames!=null){Pwin=window.dialogArguments.top.left.frames[0];IsTv=""true"";}" & vbCrLf)
            Response.Write("  else if(window.dialogArguments!=null){Pwin=window.dialogArguments;IsTv=""false"";}" & vbCrLf)
            Response.Write(" if(Pwin==null){return ;}" & vbCrLf)
            Response.Write(" url+=""&ISTV=""+IsTv " & vbCrLf)
            Response.Write("  var hh=580;" & vbCrLf)
            Response.Write("  var wh=640;" & vbCrLf)
            Response.Write("Pwin.window.open(url);" & vbCrLf)
            Response.Write("}" & vbCrLf)
            Response.Write("NextPage(""../PropertyTest/mireMexCards.aspx?&IsTL=3&PID=" & itemid & "&ItemID=" & NewID.ToString & "&Sv=" & AddCaTegory.SerSVName & "&Db=" & AddCaTegory.SerDBName & """)" & vbCrLf)
            Response.Write(vbCrLf & "window.close();</script>")

        End If
    End Sub
End Class
