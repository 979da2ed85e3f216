Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ProcessMail_InterNetMail_UserList
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Receives the whole HTML table that GetUser builds on each page load.
    ''' </summary>
    Protected WithEvents UserList As Global.System.Web.UI.WebControls.Label

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Gives typed access to the current request's profile; the cast fails if the context profile
    ''' is not a DefaultProfile.
    ''' </summary>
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

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim gs As New GARRAVEX.System.GetQuatatix_Sys
        ' The system parameter key joins a fixed prefix to the current user's UID, so each user
        ' can have a different category. CInt throws if the stored value is empty or not numeric.
        Dim Static_User_CID As String = gs.GetSysPara("gMyTXL" & gs.UserUID)
        UserList.Text = GetUser(CInt(Static_User_CID))
    End Sub
#Region " 获取联系人信息  "

    ''' <summary>
    ''' The Ajax attribute lets client script call this method with read-write session access, in
    ''' addition to the call from Page_Load.
    ''' </summary>
    <Ajax.AjaxMethodAttribute(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetUser(ByVal CID As Integer) As String

        Dim catalog As New GARRAVEX.Catalog.CatalogBase
        Dim dt As DataTable
        dt = catalog.OpenCategory(CID, 0, "")
        ' Wraps the table in a view of current rows only, so rows marked deleted are not rendered.
        Dim dv As New DataView(dt, "", "", DataViewRowState.CurrentRows)
        Dim Small_Html As String = "<table  border='0' cellspacing='0' cellpadding='0' width='100%'>"

        ' If the view has more than 9999 rows, only indices 0 to 49 (50 rows) are rendered;
        ' otherwise every row is. For example, 12 rows gives 0 to 11, and an empty view gives 0 to
        ' -1, so the loop body never runs.
        For i As Integer = 0 To CInt(IIf(dv.Count > 9999, 49, dv.Count - 1))
            Dim IsMember As Integer = 0
            Dim uid As Integer = CInt(dv(i)("Id"))
            ' GetStr turns DBNull into an empty string, and HtmlText then escapes the value so it
            ' can go inside single-quoted attributes and cell text.
            Dim Cname As String = HtmlText(GetStr(dv(i)("Subject")))
            Dim BM As String = HtmlText(GetStr(dv(i)("Author")))
            Dim ZW As String = HtmlText(GetStr(dv(i)("ZTC")))
            Dim EMail As String = ""
            ' The email column is optional; without it, the Phone attribute and the second line of
            ' the name cell are left empty.
            If dt.Columns.Contains("EMail地址") Then
                EMail = HtmlText(GetStr(dv(i)("EMail地址")))
            End If
            Dim colstr As String = IIf(IsMember = 0, "", "color:#0066CC;")
            Dim imgstr As String = IIf(IsMember = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;")
            ' Each row carries its fields as custom attributes so that client-side AddUser(this)
            ' can read them from the clicked row. The mouse handlers save the background colour in
            ' a page-global variable and restore it on mouseout.
            Small_Html = Small_Html & "<tr "
            Small_Html = Small_Html & "onmouseover=currentcolcr=this.style.backgroundColor;this.style.backgroundColor='#F7F7F7';this.style.cursor='hand'; "
            Small_Html = Small_Html & "onmouseout=this.style.backgroundColor=currentcolcr "
            Small_Html = Small_Html & "onClick='" & "AddUser(this);" & "'"
            Small_Html = Small_Html & "IsMember='" & IsMember.ToString() & "' "
            Small_Html = Small_Html & "Uid='" & uid.ToString() & "' "
            Small_Html = Small_Html & "CName='" & Cname & "' "
            Small_Html = Small_Html & "BM='" & BM & "' "
            Small_Html = Small_Html & "ZW='" & ZW & "' "
            Small_Html = Small_Html & "Phone='" & EMail & "' >"
            Small_Html += "<td >"
            Small_Html += "<div style='margin-bottom:2px; margin-top:2px;'>"
            Small_Html = Small_Html & imgstr
            Small_Html = Small_Html & "<span style='" & colstr & "'>"
            Small_Html = Small_Html & Cname
            Small_Html = Small_Html & "</span>"
            Small_Html += "<br>" & EMail.ToString & ""

            Small_Html = Small_Html & "</div>"
            Small_Html = Small_Html & "</td>"

            Small_Html = Small_Html & "<td >"
            Small_Html = Small_Html & "<div style='margin-bottom:2px; margin-top:2px;color:#808080;'>"
            Small_Html = Small_Html & BM
            Small_Html += "<br>" & ZW & ""
            Small_Html = Small_Html & "</div>"
            Small_Html = Small_Html & "</td>"
            Small_Html = Small_Html & "</tr>"
            ' A separator row spanning both columns follows each contact row.
            Small_Html = Small_Html & "<tr><td colspan='2' hight='1'  align='center'><img src='images/indexin_33.jpg' ></img></td></tr>"
        Next

        Small_Html = Small_Html & "</table>"

        Return Small_Html
    End Function
    ''' <summary>
    ''' DBNull becomes an empty string; any other value is returned through its ToString.
    ''' </summary>
    Public Function GetStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        End If
        Return Value.ToString()
    End Function

    Private Function HtmlText(ByVal Value As String) As String
        If Value Is Nothing Then
            Return ""
        End If
        ' The Replace makes sure apostrophes become &#39;, since the generated attributes are
        ' quoted with single quotes. For example, O'Neil becomes O&#39;Neil.
        Return System.Web.HttpUtility.HtmlEncode(Value).Replace("'", "&#39;")
    End Function
#End Region

End Class
