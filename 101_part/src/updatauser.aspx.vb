' An ASP.NET page that lists users to pick from, with a department drop-down and an Ajax search.
' On first load it fills cmdBuMen with the distinct SZBM values from gUsr.GetUsers. It adds a
' blank entry at the end and wires the drop-down's change event to client script. GetUser searches
' by name through SearchUserList, adds a row for all users, filters by SZBM and DRZW, and returns
' an HTML table for the client. Both paths get a connection from clpub.cnQuatatix and close it
' after the query.
Imports System.Data.SqlClient
Imports ZaltaTro.Base_db
Imports ZaltaTro.ClTo_G

Public Class UserManager_UserFind2
  Inherits System.Web.UI.Page
  Dim clpub As New ClsPub

  Dim gUsr As New ZaltaTro.ClTo_G.Cls_GetUsers
  ''' <summary>
  ''' Shared by Page_Load and SearchUserList; each one assigns a new connection before using it.
  ''' </summary>
  Dim cnn As SqlConnection
  Protected WithEvents cmdBuMen As System.Web.UI.WebControls.DropDownList
  Protected WithEvents FrmUMger As System.Web.UI.HtmlControls.HtmlForm


  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Ajax.Utility.RegisterTypeForAjax(GetType(UserManager_UserFind2))

    ' 在此处放置使用代码以初始化页面
    If Not Me.Page.IsPostBack Then
      cnn = clpub.cnQuatatix
      gUsr.Mode = 2
      gUsr.Name = ""
      Dim myDataTable As DataTable = gUsr.GetUsers(cnn)
      With cmdBuMen
        Dim i As Int16
        Dim Str As String
        .Items.Clear()
        For i = 0 To myDataTable.Rows.Count - 1
          Str = IIf(IsDBNull(myDataTable.Rows(i).Item("SZBM")), "", myDataTable.Rows(i).Item("SZBM"))
          ' Blank department names and repeated ones are skipped, so each department appears only
          ' once in the list.
          If (Str.Trim <> "") And (.Items.FindByText(Str) Is Nothing) Then
            .Items.Add(myDataTable.Rows(i).Item("SZBM"))
          End If
        Next

        ' The blank item goes last and is selected, so the list starts with no department chosen.
        ' GetUser adds no SZBM condition when keyBm is empty.
        .Items.Add("")
        .SelectedIndex = .Items.Count - 1
        .Attributes.Add("onchange", "javascript:cmdChange()")
      End With

      myDataTable.Dispose()
      cnn.Close()
    End If
  End Sub

  Function SearchUserList(ByVal Key As String) As DataTable
    cnn = clpub.cnQuatatix
    Try
      ' An empty key uses mode 2 with no name. Any other key uses mode 0 with a wildcard pattern;
      ' for example, "li" becomes "%li%". The Finally block closes cnn even if GetUsers throws.
      gUsr.Mode = IIf(Key = "", 2, 0)
      gUsr.Name = IIf(Key = "", "", "%" & Key & "%")
      Dim myDataTable As DataTable = gUsr.GetUsers(cnn)
      Return myDataTable
    Finally
      cnn.Close()
    End Try
  End Function


  <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> Function GetUser(ByVal Key As String, ByVal keyBm As String,
                                       ByVal keyZm As String) As String
    Dim strFilter As String = ""
    If keyBm <> "" Then
      ' Doubling each quote keeps the DataTable.Select literal intact; for example, O'Neil becomes
      ' 'O''Neil'. Both conditions are joined with "and" when both keys are given.
      strFilter = "SZBM='" & keyBm.Replace("'", "''") & "'"
    End If
    If keyZm <> "" Then
      If strFilter <> "" Then
        strFilter = strFilter & " and DRZW='" & keyZm.Replace("'", "''") & "'"
      Else
        strFilter = "DRZW='" & keyZm.Replace("'", "''") & "'"
      End If
    End If

    Dim myDataTable As DataTable = SearchUserList(Key)
    ' The added row has Uid 0 and its SZBM is "用户组". It still goes through strFilter, so a
    ' department filter with another value drops it.
    Dim myDataRow As DataRow = myDataTable.NewRow
    myDataRow("IsMember") = 1
    myDataRow("Uid") = 0
    myDataRow("CName") = "全体用户"
    myDataRow("SZBM") = "用户组"
    myDataRow("DRZW") = "方便授权与协作"
    myDataTable.Rows.Add(myDataRow)
    Dim DRS As DataRow()
    DRS = myDataTable.Select(strFilter, "SZBM,CName Asc")

    Dim strHTML As New System.Text.StringBuilder("<table " _
    & " border='0' " _
    & "cellspacing='0' " _
    & "cellpadding='0' " _
    & "width='100%' style='font-size:12px'>")

    Dim i As Integer
    Dim Cname, strBm, strStyle As String
    Dim ImgHTML, strPhone As String
    Dim IsMember As Integer
    Dim Uid As Integer
    ' The range is the smaller of 50 and the row count, minus 1. An empty result gives 0 To -1, so
    ' the loop does not run.
    For i = 0 To IIf(DRS.Length > 50, 49, DRS.Length - 1)
      ' Only Uid values above 10000 and the added Uid 0 row are rendered. Skipped rows still count
      ' toward the first 50.
      If CType(DRS(i)("Uid"), Integer) > 10000 Or CType(DRS(i)("Uid"), Integer) = 0 Then

        IsMember = CType(DRS(i)("IsMember"), Integer)
        Uid = CType(DRS(i)("Uid"), Integer)
        Cname = CType(DRS(i)("CName"), String)
        strBm = clpub.TrimNullEmpty(DRS(i)("SZBM"), "")
        strPhone = clpub.TrimNullEmpty(DRS(i)("YDDH"), "")
        ' Rows with a nonzero IsMember get blue text and the second icon.
        strStyle = IIf(IsMember = 0, "", "color:#0066CC;")
        ImgHTML = IIf(IsMember = 0, "<img src='images/Author_OK.gif'/>&nbsp;", _
                      "<img src='images/Author_OK2.gif'/>&nbsp;")
        strHTML.Append("<tr onmouseover='MVItem(this);'")
        strHTML.Append("onmouseout='MOItem(this);'")
        strHTML.Append("onclick='HLItem(this);'")
        strHTML.Append("IsMember='" & IsMember.ToString & "' ")
        strHTML.Append("Uid='" & Uid.ToString & "' ")
        strHTML.Append("CName='" & HtmlText(Cname) & "' ")
        strHTML.Append("BM='" & HtmlText(strBm) & "' ")
        strHTML.Append("ZW='" & HtmlText(clpub.TrimNullEmpty(DRS(i)("DRZW"), "")) & "' ")
        strHTML.Append("Phone='" & HtmlText(strPhone) & "' >")

        strHTML.Append("<td width=50%>")
        strHTML.Append("<div style='margin-bottom:2px; margin-top:2px;margin-left:2px'>")
        strHTML.Append(ImgHTML)
        strHTML.Append("<span style='" & strStyle & "'>")
        strHTML.Append(HtmlText(Cname))
        strHTML.Append("</span>")
        strHTML.Append("</div>")
        strHTML.Append("</td>")

        strHTML.Append("<td width=50%>")
        strHTML.Append("<div style='margin-bottom:2px; margin-top:2px;color:#808080;'>")
        strHTML.Append(HtmlText(strBm))
        strHTML.Append("<br>" & HtmlText(clpub.TrimNullEmpty(DRS(i)("DRZW"), "")))
        strHTML.Append("</div></td></tr>")

        ' A separator image row follows each user row.
        strHTML.Append("<tr><td colspan='2' hight='1' align='center'><img src='images/indexin_33.jpg' ></img></td></tr>")
      End If
    Next
    strHTML.Append("</table>")
    Return strHTML.ToString
  End Function

  ''' <summary>
  ''' Returns "" for Nothing. Apostrophes become &amp;#39; because every attribute written above is
  ''' quoted with single quotes.
  ''' </summary>
  Private Shared Function HtmlText(ByVal value As String) As String
    If value Is Nothing Then
      Return ""
    End If
    Return System.Web.HttpUtility.HtmlEncode(value).Replace("'", "&#39;")
  End Function

End Class
