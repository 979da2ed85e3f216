Imports System.IO
Imports Ajax
Imports System.Drawing.Imaging
Imports System.Web.UI

Public Class File_Find_mFind
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Path As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Radio1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents Radio2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents searchKey As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents AnxAtr As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents fulltext As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents SearchYear As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text2 As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents category As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents entry As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents Select4 As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Select1 As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Select2 As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents Select3 As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents TEXTAREA1 As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Button1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Js As Global.System.Web.UI.WebControls.Label
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Handles the search button: it reads the form into a search value, then writes a deferred
    ''' script into Js that sends the opener window's top "right" frame to the file list in Search
    ''' mode. Any exception on the way, such as a non-numeric year, date or CID, replaces that
    ''' script with an alert asking for new conditions.
    ''' </summary>
    Protected Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        Try
            Dim CID As Int64 = 0
            ' A RadioGroup value of 1 leaves CID at 0; any other numeric value takes CID from the
            ' query string.
            If CDbl(Request("RadioGroup")) <> 1 Then
                CID = CType(Request.QueryString("CID"), Int64)
            End If
            Dim Img_IList As New GARRAVEXLibrary.GARRAVEX_File
            Dim str1 As String = String.Empty
            ' With AnxAtr checked, field "Title" and key "abc" give "###Title,#$# Value like
            ' '%abc%'". Unchecked, they give "%abc%###Title".
            If AnxAtr.Checked = True Then
                ''附属表中的字段字符串不允许带逗号
                str1 = "###" & Request("TEXTAREA1") & ",#$# Value like '%" & searchKey.Value & "%'"
            Else
                str1 = "%" & searchKey.Value & "%###" & Request("TEXTAREA1")
            End If
            ' An empty TEXTAREA1 discards both formats above and uses the bare key, e.g. "abc".
            If Request("TEXTAREA1") = "" Then
                str1 = searchKey.Value
            End If
            Dim SearValue As New GARRAVEX.Catalog.SearchValue
            SearValue.OrderBy = ""
            SearValue.CID = CID
            SearValue.SearKey = str1
            SearValue.OnlyArchive = False
            SearValue.OnlyNOArchive = False
            SearValue.CateGory = category.Checked
            SearValue.Entry = entry.Checked
            SearValue.FullText = fulltext.Checked
            SearValue.OtherField = AnxAtr.Checked
            ' With a start date, an empty end date becomes today's short date. Without one, the
            ' range runs back SearchYear years, e.g. "3" gives three years before now up to now.
            ' An empty SearchYear makes CInt throw and shows the alert.
            If Text2.Value <> "" Then
                If Text3.Value = "" Then
                    Text3.Value = Now.ToShortDateString
                End If
                SearValue.T1 = Text2.Value
                SearValue.T2 = Text3.Value
            Else
                SearValue.T1 = Now.AddYears(0 - CInt(SearchYear.Value))
                SearValue.T2 = Now
            End If
            ' Replaces the empty OrderBy set above, e.g. Select4 value "Title" gives "Title ASC".
            SearValue.OrderBy = Select4.Value & " ASC"
            ' Appending "" turns a missing CID into an empty string. Apostrophes become %27 so the
            ' URL cannot end the single-quoted JavaScript string early.
            Js.Text = "<script defer >window.opener.top.right.location.href='../../Filelist/FileList.aspx?SV=" & Img_IList.SerSVName & "&DB=" & Img_IList.SerDBName & "&Type=Search&CID=" & System.Web.HttpUtility.UrlEncode(Request.QueryString("CID") & "").Replace("'", "%27") & "';</script>"
        Catch ex As Exception
            Js.Text = "<script>alert('你的检索条件非法,请重新输入!');</script>"
        End Try
    End Sub
    ''' <summary>
    ''' Callable from client script through the type registered in Page_Load. The "间于" symbol
    ''' returns two identical secret-level lists joined by "至"; any other symbol returns one list.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> Public Function GetMj(ByVal Symbol As String) As String
        Dim MiJi As New GARRAVEX.MisTable.Mj
        Dim Mj_dt As DataTable = MiJi.MiJi_Get
        Dim strWrite As New System.IO.StringWriter()
        Dim htmlWrite As New HtmlTextWriter(strWrite)
        If Symbol = "间于" Then
            Return " <SELECT>" & GetPO(Mj_dt, "Name", "MjID") & "</SELECT>至<SELECT>" & GetPO(Mj_dt, "Name", "MjID") & "</SELECT>"
        Else
            Return " <SELECT>" & GetPO(Mj_dt, "Name", "MjID") & "</SELECT>"
        End If
    End Function
    ''' <summary>
    ''' Works like GetMj but on the BGQX table, using the BGQX column as text and ID as value.
    ''' </summary>
    <AjaxMethod(HttpSessionStateRequirement.ReadWrite)> Public Function GetBGQX(ByVal Symbol As String) As String
        Dim BGQX As New GARRAVEX.MisTable.BGQX
        Dim BGQX_Dt As DataTable = BGQX.BGXQ_Get
        Dim strWrite As New System.IO.StringWriter()
        Dim htmlWrite As New HtmlTextWriter(strWrite)
        If Symbol = "间于" Then
            Return " <SELECT>" & GetPO(BGQX_Dt, "BGQX", "ID") & "</SELECT>至<SELECT>" & GetPO(BGQX_Dt, "BGQX", "ID") & "</SELECT>"
        Else
            Return " <SELECT>" & GetPO(BGQX_Dt, "BGQX", "ID") & "</SELECT>"
        End If
    End Function
    ''' <summary>
    ''' Builds one OPTION per row, with the Value column as its value and the Text column as its
    ''' label. An empty table gives an empty string, so the select has no options.
    ''' </summary>
    Public Function GetPO(ByVal Dt As DataTable, ByVal Text As String, ByVal Value As String) As String
        Dim Str As String = String.Empty
        For Each DR As DataRow In Dt.Rows
            Str += "<OPTION value='" & DR(Value) & "'>" & DR(Text) & "</OPTION>"
        Next
        Return Str
    End Function
    ''对照表绑定
    Public Sub SelectBing()
        ' With no CID there is nothing to relabel, so Select1 keeps its markup labels.
        If Request.QueryString("CID") = "" Then

        Else
            ' Implicit conversion of the query string; a non-numeric CID throws here.
            Dim Cid As Int64 = Request.QueryString("CID")
            Dim CatBase As New GARRAVEX.Catalog.CatalogBase
            Dim CbDt As DataTable = CatBase.GetCatalog(Cid)
            ' Assumes GetCatalog returned at least one row; an empty table throws on Rows(0).
            Dim SJkind As Int16 = CbDt.Rows(0).Item("Kind")
            Dim DBCon As New GARRAVEX.UserConn.UserConn
            Using conn As SqlClient.SqlConnection = DBCon.GetSqlDBconn
            ' ParaVal is 2 only when both Cid and the catalog kind are 0, otherwise 1.
            Dim ParaVal As Int16 = IIf(Cid = 0 And SJkind = 0, 2, 1)
            Dim RName As New ZaltaTro.ClToMod.Cls_ProName
            Call RName.reshName(SJkind, Cid, conn, ParaVal) ''SJkind 数据库种类 Cid 目录号 ParaVal 1从对照表  0对照表
            ' Every Select1 option except MjID gets its label from RName, keyed by the option
            ' value. The Using block disposes the connection once all labels are set.
            For Each li As System.Web.UI.WebControls.ListItem In Select1.Items
                If li.Value <> "MjID" Then
                    li.Text = RName.GetTName(li.Value, 2)
                End If

            Next
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included, so the Ajax registration and the Select1
    ''' relabeling are repeated each time.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Utility.RegisterTypeForAjax(GetType(File_Find_mFind))
        Dim Img_IList As New GARRAVEXLibrary.GARRAVEX_File
        Dim CID As Int32
        ' An empty or "0" CID means no catalog, so it is treated as 0 and Radio2 is disabled.
        If Request.QueryString("CID") = "" Or Request.QueryString("CID") = "0" Then
            CID = 0
            Me.Radio2.Disabled = True
        Else
            ' A non-numeric CID throws here.
            CID = CInt(Request.QueryString("CID"))
        End If
        Path.Text = Img_IList.P_GetPath(CID)
        Call SelectBing() ''对照表绑定
    End Sub
End Class
