' Lists address book entries in a data list, lets a search box narrow them by subject, and answers
' phone-number lookups from client script through Ajax. On first load DataListBind picks the
' public book or the user's own book from the query string, reads its entries through getCategory
' and shows the first 12. Button1_Click repeats that lookup, filters the entries by the typed text
' and shows every match. getUsrPhoneNum turns a name into a phone number, or, for a group, into
' its members' numbers joined by commas.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports GARRAVEXLibrary
Imports Ajax
Imports ZaltaTro
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_I

Public Class UserManager_usrList5
    Inherits System.Web.UI.Page

    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList

    Dim users As New ClTo_I.Cls_IsUserName
    ''' <summary>
    ''' Query objects kept by the page and filled in by getUsrPhoneNum just before each call, such
    ''' as Name before GetUsers.
    ''' </summary>
    Dim gUsr As New ClTo_G.Cls_GetUsers
    Dim gGrpM As New ClTo_G.Cls_GetGroupMembers
    Dim uid As Integer
    Dim psw As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        Utility.RegisterTypeForAjax(GetType(UserManager_usrList5))
        If Not Page.IsPostBack Then
            DataListBind()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cs As New ClsPub
        Dim cnUser As New GARRAVEX_UserConn
        Dim cn As SqlConnection = cnUser.U_GetSqlDBconn
        ' The book shown is searched: with Type=Public the public one, as DataListBind chooses.
        Dim MyTXLUID As String = ClsPub.getSysP(cn, IIf(Request.QueryString("Type") = "Public", "PublicAddressbook", "gMyTXL" & cnUser.UserUID))

        ' An empty or missing setting gives book 0. Otherwise CInt checks the value: "15" stays
        ' "15", and non-numeric text throws.
        If MyTXLUID = "" Or MyTXLUID Is Nothing Then
            MyTXLUID = 0
        Else
            MyTXLUID = CInt(MyTXLUID)
        End If
        Dim dt As DataTable = cs.getCategory(cn, cnUser.UserUID, cnUser.UserPsw, MyTXLUID, 0)
        ' The DataTable stays usable after the connection is closed, so the connection is released
        ' before filtering and binding.
        cn.Close()

        If Not dt Is Nothing Then
            Dim dv As DataView
            ' Single quotes are doubled so the search text stays inside the filter's string
            ' literal; a bracket or wildcard is bracketed, so it is matched as typed.
            Dim st As String = "Subject like '%" & System.Text.RegularExpressions.Regex.Replace(Replace(Me.Text1.Value, "'", "''"), "[\[\]*%]", "[$0]") & "%' or Subject like '%" & System.Text.RegularExpressions.Regex.Replace(Replace(Me.Text1.Value, "'", "''"), "[\[\]*%]", "[$0]") & "*'"
            dv = New DataView(dt, st, "", DataViewRowState.CurrentRows)
            Dim objPds As New PagedDataSource
            objPds.DataSource = dv
            objPds.AllowPaging = True
            ' The page size equals the number of matches, so all hits land on page 0, while
            ' DataListBind shows 12 per page.
            objPds.PageSize = dv.Count
            objPds.CurrentPageIndex = 0
            Me.DataList1.DataSource = objPds
            DataList1.DataBind()
        End If

    End Sub

    <AjaxMethod(HttpSessionStateRequirement.Read)> _
    Public Function getUsrPhoneNum(ByVal UsrCName As String) As String
        Dim t As DataTable
        Dim s As String = ""
        Dim cs As New ClsPub
        Dim cn As SqlConnection = cs.cnQuatatix
        gUsr.Name = UsrCName
        t = gUsr.GetUsers(cn)
        Dim vs As String = ""
        If Not t Is Nothing Then
            Dim dv As New DataView(t)
            If dv.Count > 0 Then

                ' IsMember = 1 marks the name as a group. Its UID becomes the GroupUid, the cs.Gca
                ' credentials are used, and each member's tel is gathered. For example, members
                ' with 111 and 222 build "111,222,", which TrimEnd turns into "111,222".
                If dv(0)("IsMember") = 1 Then

                    gGrpM.OperationUid = cs.Gca.OperationUid
                    gGrpM.Password = cs.Gca.Password
                    gGrpM.GroupUid = dv(0)("UID")
                    t = gGrpM.GetGroupMembers(cn)
                    If (Not t Is Nothing) Then
                        If t.Rows.Count > 0 Then
                            For Each dr As DataRow In t.Rows
                                vs += dr("tel") + ","
                            Next
                        End If
                    End If
                    s = vs.TrimEnd(",")
                Else
                    ' A single user gives its own tel, and a name with no match leaves s as "".
                    s = dv(0)("tel")
                End If

            End If
        End If
        ' GetUsers and GetGroupMembers share cn, so it is closed only after both have run.
        cn.Close()
        Return s
    End Function


    Private Sub DataListBind()
        Dim cs As New ClsPub
        Dim cnUser As New GARRAVEX_UserConn
        Dim cn As SqlConnection = cnUser.U_GetSqlDBconn
        Dim MyTXLUID As String
        Dim mUserFilter As String = Request.QueryString("Type")

        ' The comparison is case-sensitive, and any other Type value, or none, shows the user's own book.
        If mUserFilter = "Public" Then
            MyTXLUID = ClsPub.getSysP(cn, "PublicAddressbook")
            If MyTXLUID = "" Or MyTXLUID Is Nothing Then
                MyTXLUID = 0
            Else
                MyTXLUID = CInt(MyTXLUID)
            End If
        Else
            MyTXLUID = ClsPub.getSysP(cn, "gMyTXL" & cnUser.UserUID)
            If MyTXLUID = "" Or MyTXLUID Is Nothing Then
                MyTXLUID = 0
            Else
                MyTXLUID = CInt(MyTXLUID)
            End If
        End If

        Dim dt As DataTable = cs.getCategory(cn, cnUser.UserUID, cnUser.UserPsw, MyTXLUID, 0)
        cn.Close()

        If Not dt Is Nothing Then
            Dim dv As New DataView(dt, "", "", DataViewRowState.CurrentRows)
            Dim objPds As New PagedDataSource
            objPds.DataSource = dv
            objPds.AllowPaging = True
            ' No page index is read from the request, so only the first 12 entries are shown.
            objPds.PageSize = 12
            objPds.CurrentPageIndex = 0
            Me.DataList1.DataSource = objPds
            DataList1.DataBind()
        End If
    End Sub


    ''' <summary>
    ''' Formats an optional field for display. Empty text or DBNull gives "", and anything else is
    ''' put in brackets, so "Sales" becomes "(Sales)".
    ''' </summary>
    Public Function TrimNullEmpty(ByVal ob1 As Object) As String
        If ob1.ToString = String.Empty Then
            Return String.Empty
        End If
        If IsDBNull(ob1) Then Return String.Empty
        Return "(" & ob1 & ")"
    End Function

End Class
